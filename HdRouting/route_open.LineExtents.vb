' Provides geometry helpers for route polylines: a bulge from a chord and radius, extreme X values
' or points of two lines, and a width and height for one chosen polyline segment.
' TryGetWidthHeight rebuilds each segment through GETnewSTEN or GETnewSTEN1. At segment f it
' offsets the route into two polylines and compares their arcs. The class field along selects the
' helper and sets h1.
Option Explicit On
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Interop
Imports valrirel.valrirel.HDS_temp

Partial Public Class route_open
    Function GETbul(startPoint As Point3d, endPoint As Point3d, radius As Double, isClockwise As Boolean) As Double
        '取得圓弧半徑的凸度數值
        ' 求兩點之間的向量
        Dim startpoint2D As Point2d = New Point2d(startPoint.X, startPoint.Y)
        Dim endPoint2D As Point2d = New Point2d(endPoint.X, endPoint.Y)
        ' Only X and Y are used for the chord. Asin(chord / 2r) is half the included angle, so
        ' Tan(2*beta/4) is the tangent of a quarter of that angle, the polyline bulge. For a chord
        ' of 10 and a radius of 10, beta is π/6 and the bulge is about 0.268. A chord longer than
        ' 2r makes Asin return NaN.
        Dim vector As Vector2d = endPoint2D - startpoint2D

        ' 根據半徑和長度計算圓弧的傾斜角度
        Dim beta As Double = Asin(vector.Length / (2 * radius))

        ' 根據傾斜角度計算凸度大小
        Dim bulge As Double = Tan(2 * beta / 4)

        ' 根據方向調整凸度方向
        Dim finalBulge As Double
        ' A negative bulge marks a clockwise polyline arc, so the sign alone carries the
        ' direction.
        If isClockwise Then
            finalBulge = -bulge
        Else
            finalBulge = bulge
        End If

        GETbul = finalBulge
    End Function
    ''' <summary>
    ''' Ignores Y and Z and compares only the four endpoint X values.
    ''' </summary>
    Function getmaxlineX(line1 As Line, line2 As Line) As Double
        '取得線段兩端最大值
        ' 比較四個X值，取最大值
        Dim x1 As Double = line1.StartPoint.X
        Dim y1 As Double = line1.EndPoint.X
        Dim x2 As Double = line2.StartPoint.X
        Dim y2 As Double = line2.EndPoint.X

        Return Math.Max(Math.Max(x1, y1), Math.Max(x2, y2))
    End Function
    ''' <summary>
    ''' When one line's two X values are equal, its EndPoint is taken. When the two candidates tie,
    ''' line2's point is returned.
    ''' </summary>
    Function getminlineX(line1 As Line, line2 As Line) As Point3d
        '取得線段兩端最小值點
        ' 比較四個X值，取X值最小的端點
        Dim x1 As Double = line1.StartPoint.X
        Dim y1 As Double = line1.EndPoint.X
        Dim x2 As Double = line2.StartPoint.X
        Dim y2 As Double = line2.EndPoint.X
        Dim pt1 As Point3d
        If x1 < y1 Then
            pt1 = line1.StartPoint
        Else
            pt1 = line1.EndPoint
        End If
        Dim pt2 As Point3d
        If x2 < y2 Then
            pt2 = line2.StartPoint
        Else
            pt2 = line2.EndPoint
        End If
        If pt1.X < pt2.X Then
            getminlineX = pt1
        Else
            getminlineX = pt2
        End If
    End Function
    ''' <summary>
    ''' Returns the midpoint, with Z forced to 0, of the line whose left end lies further left. On a
    ''' tie, line2's midpoint is returned. For example, line1 (2,0)-(6,4) and line2 (3,0)-(1,2) have
    ''' left ends at X 2 and X 1, so the result is (2,1,0).
    ''' </summary>
    Function getcenlineX(line1 As Line, line2 As Line) As Point3d
        ' 比較兩條線段左端點的X值，取左端點較小之線段的中點
        Dim x1 As Double = line1.StartPoint.X
        Dim y1 As Double = line1.EndPoint.X
        Dim x2 As Double = line2.StartPoint.X
        Dim y2 As Double = line2.EndPoint.X

        ' 計算中點座標
        Dim pt1 As Point3d
        pt1 = New Point3d((line1.StartPoint.X + line1.EndPoint.X) / 2, (line1.StartPoint.Y + line1.EndPoint.Y) / 2, 0)
        Dim pt2 As Point3d = New Point3d((line2.StartPoint.X + line2.EndPoint.X) / 2, (line2.StartPoint.Y + line2.EndPoint.Y) / 2, 0)

        ' 取各線段X值較小的端點並比較
        Dim pt3 As Point3d = Nothing
        Dim pt4 As Point3d = Nothing
        If x1 < y1 Then
            pt3 = line1.StartPoint
        Else
            pt3 = line1.EndPoint
        End If
        If x2 < y2 Then
            pt4 = line2.StartPoint
        Else
            pt4 = line2.EndPoint
        End If

        If pt3.X < pt4.X Then
            Return pt1
        Else
            Return pt2
        End If
    End Function
    ''' <summary>
    ''' Returns True only when segment f's two offset arcs have radii within 0.05. In that case H is
    ''' the rebuilt segment's length and w is ed1 from GETCA. Otherwise the result is False, though
    ''' H and w may already have been written at segment f. If f is out of range, or the polyline
    ''' has fewer than two vertices, H and w are left untouched.
    ''' </summary>
    Public Function TryGetWidthHeight(routePT As obmelia.PrileNor.routePT, poly As Polyline, f As Integer, LineList As List(Of Line), CMline As List(Of Line), ByRef w As Double, ByRef H As Double) As Boolean
        Dim h1 As Boolean
        ' along values 1 and 2 set h1. Any other value, including 3, leaves h1 False.
        If along = 1 Then
            h1 = True
        End If
        If along = 2 Then
            h1 = False
        End If
        For i As Integer = 0 To poly.NumberOfVertices - 2
            Dim pt As Point3d = poly.GetPoint3dAt(i)
            Dim pt2 As Point3d = poly.GetPoint3dAt(i + 1)
            Dim A As Double = Math.Round(GETAngle(pt, pt2), 5)
            Dim startPt As Point3d = Nothing
            Dim endPt As Point3d = Nothing
            ' along = 3 selects GETnewSTEN1. Every other value uses GETnewSTEN.
            If along = 3 Then
                GETnewSTEN1(poly, routePT.poly.Poly_white, startPt, endPt, i, A, h1, routePT.poly.Thickness, LineList, CMline)
            Else
                GETnewSTEN(poly, routePT.poly.Poly_white, startPt, endPt, i, A, h1, routePT.poly.Thickness, LineList, CMline)
            End If
            Dim pline1 As New Line(startPt, endPt)
            Dim hdf = New dalbeno.LengthHelpers.ArcCenterHelper
            Dim segLength As Double = hdf.lineL(pline1)
            If i = f Then
                Dim pl1 As New Polyline
                Dim pl4 As New Polyline
                Dim d1 As Double
                Dim o As Double
                GETofcPoly(routePT, poly, startPt, endPt, pl1, pl4, d1, o, A)
                ' Pst indexes the arc segment in both offsets, and Pst and Pen pick the vertices
                ' passed to GETCA.
                Dim arc As CircularArc2d = pl1.GetArcSegment2dAt(routePT.Pst)
                Dim arc2 As CircularArc2d = pl4.GetArcSegment2dAt(routePT.Pst)
                Dim aac1a As Point3d = pl1.GetPoint3dAt(routePT.Pst)
                Dim aac1b As Point3d = pl1.GetPoint3dAt(routePT.Pen)
                Dim aac2a As Point3d = pl4.GetPoint3dAt(routePT.Pst)
                Dim aac2b As Point3d = pl4.GetPoint3dAt(routePT.Pen)
                Dim st1 As Double
                Dim ed1 As Double
                Dim st2 As Double
                Dim ed2 As Double
                Dim a1 As Double
                Dim a2 As Double
                Dim a3 As Double
                Dim a4 As Double
                GETCA(arc, aac1a, aac1b, st1, ed1, a1, a3)
                GETCA(arc2, aac2a, aac2b, st2, ed2, a2, a4)
                H = segLength
                w = ed1
                ' On a match the loop exits, so later segments are never rebuilt.
                If Math.Abs(arc.Radius - arc2.Radius) < 0.05 Then
                    TryGetWidthHeight = True
                    Exit For
                End If
            End If
        Next
    End Function
End Class
