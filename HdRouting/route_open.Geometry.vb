' Geometry helpers that place a cross-section polyline on a route polyline and build offset copies
' of the route. ComputeOffsetDirection finds the route segment that holds a section vertex and
' classifies it as horizontal (DT 1) or vertical (DT 4). It then offsets the route to the section
' box's edges and sets a side flag, Ofc, from the distance signs. The GETofcPoly overloads read
' the same 1/4 codes from routePT.poly.AngleDT and offset routePT.route1 by distances measured
' from the section box's maximum. CheckRouteEnds matches route end points against CMline through
' ptandpt, and all point tests here use X and Y only.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports valrirel.HDCommon
Imports obmelia
Imports System
Public Class route_open

    ''' <summary>
    ''' Read only by the GETofcPoly overload that takes Angle; when True, that overload shifts ST
    ''' and EN by half the profile thickness before measuring offsets.
    ''' </summary>
    Public Link As Boolean

    ''' <summary>
    ''' Sets STre from the two start points and ENre from the two end points. For each turn string,
    ''' only the first CMline line that touches the anchor point is used, because of the Exit For. A
    ''' flag is written only in some cases: with no touching line, or an angle outside both bands,
    ''' the caller's incoming value stays.
    ''' </summary>
    Public Function CheckRouteEnds(ST1 As Point3d, EN1 As Point3d, ST2 As Point3d, EN2 As Point3d,
                                CMline As List(Of Line),
                                Pturn As String, Nturn As String,
                                ByRef STre As Boolean, ByRef ENre As Boolean)
        ' pt1 and pt2 receive the far endpoint of the line that ptandpt matched. Only the anchor's
        ' far endpoint feeds Sheet_Metal.direction.
        Dim pt1, pt2 As New Point3d
        ' The right-turn string anchors on route 1's start; the left-turn block below anchors on
        ' route 2's start instead, mirroring this one.
        If Pturn = "右折" Then
            For Each cmlingo As Line In CMline
                If ptandpt(ST1, cmlingo, pt1) Then
                    ' Both starts lying on the same CMline line count as joined, with no angle
                    ' test.
                    If ptandpt(ST2, cmlingo, pt2) Then
                        STre = True
                    Else
                        Dim Cangle As Double
                        Dim direction As String
                        ' The angle is taken from route 1's end, its start and the far end of the
                        ' matched line; Cangle is whatever Sheet_Metal.direction fills in.
                        Sheet_Metal.direction(EN1, ST1, pt1, Cangle, direction)
                        ' There are two bands: strictly between 88 and 92 clears the flag, and
                        ' below 5 sets it. For example, a Cangle of 45 leaves STre as passed in.
                        If Cangle < 92 And Cangle > 88 Then
                            STre = False
                        End If
                        If Cangle < 5.0 Then
                            STre = True
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
        If Pturn = "左折" Then
            For Each cmlingo As Line In CMline
                If ptandpt(ST2, cmlingo, pt2) Then
                    If ptandpt(ST1, cmlingo, pt1) Then
                        STre = True
                    Else
                        Dim Cangle As Double
                        Dim direction As String
                        Sheet_Metal.direction(EN2, ST2, pt2, Cangle, direction)
                        If Cangle < 92 And Cangle > 88 Then
                            STre = False
                        End If
                        If Cangle < 5.0 Then
                            STre = True
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
        ' The end checks mirror the start checks, with ST and EN swapped in the direction call so
        ' the angle is taken at the end.
        If Nturn = "右折" Then
            For Each cmlingo As Line In CMline
                If ptandpt(EN1, cmlingo, pt1) Then
                    If ptandpt(EN2, cmlingo, pt2) Then
                        ENre = True
                    Else
                        Dim Cangle As Double
                        Dim direction As String
                        Sheet_Metal.direction(ST1, EN1, pt1, Cangle, direction)

                        If Cangle < 92 And Cangle > 88 Then
                            ENre = False
                        End If
                        If Cangle < 5.0 Then
                            ENre = True
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
        If Nturn = "左折" Then
            For Each cmlingo As Line In CMline
                If ptandpt(EN2, cmlingo, pt2) Then
                    If ptandpt(EN1, cmlingo, pt1) Then
                        ENre = True
                    Else
                        Dim Cangle As Double
                        Dim direction As String
                        Sheet_Metal.direction(ST2, EN2, pt2, Cangle, direction)

                        If Cangle < 92 And Cangle > 88 Then
                            ENre = False
                        End If
                        If Cangle < 5.0 Then
                            ENre = True
                        End If
                    End If
                    Exit For
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' The tolerance is 0.05 on X and Y separately, a square rather than a circle, and Z is
    ''' ignored. The start is tested first, so on a line shorter than 0.05 the start wins. INpt gets
    ''' the opposite endpoint and is untouched on False.
    ''' </summary>
    Public Function ptandpt(ByVal pt As Point3d, ByVal line As Line,
                           ByRef INpt As Point3d) As Boolean
        '判断点与另一条线是否重合
        If Math.Abs(pt.X - line.StartPoint.X) < 0.05 And Math.Abs(pt.Y - line.StartPoint.Y) < 0.05 Then
            INpt = line.EndPoint
            Return True
        ElseIf Math.Abs(pt.X - line.EndPoint.X) < 0.05 And Math.Abs(pt.Y - line.EndPoint.Y) < 0.05 Then

            INpt = line.StartPoint
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lengths are straight chords between consecutive vertices, so bulged segments count by chord
    ''' and the closing segment of a closed polyline is skipped. At least two vertices are needed,
    ''' since vertex 1 seeds the minimum. Example: (0,0),(10,0),(10,3) gives 10 then 3, so the
    ''' result is 3.
    ''' </summary>
    Public Function MinSegmentLength(ByVal poly As Polyline) As Double
        Dim ln, ln1 As Double
        Dim firstLine As New Line(poly.GetPoint3dAt(0), poly.GetPoint3dAt(1))
        ln = firstLine.Length
        firstLine.Dispose()
        For i As Integer = 0 To poly.NumberOfVertices - 2
            Dim pt, Ptt As Point3d
            pt = poly.GetPoint3dAt(i)
            Ptt = poly.GetPoint3dAt(i + 1)
            Dim LNN As New Line(pt, Ptt)
            ln1 = LNN.Length
            LNN.Dispose()
            If ln > ln1 Then
                ln = ln1
            End If
        Next
        Return ln
    End Function
    ''' <summary>
    ''' The start and end angles are polar angles about the arc centre, in radians in (-π, π] from
    ''' Atan2. They go with the radius to Sheet_Metal.GETARC1, which fills Cangle and arcL. Example:
    ''' with centre (0,0), ST (5,0) gives 0 and EN (0,5) gives π/2.
    ''' </summary>
    Public Function GETCA(ByVal ARC As CircularArc2d,
                          ByVal ST As Point3d, ByVal EN As Point3d,
                          ByRef Cangle As Double, ByRef arcL As Double,
                          ByRef STAngle As Double, ByRef ENAngle As Double)
        STAngle = Math.Atan2(ST.Y - ARC.Center.Y, ST.X - ARC.Center.X)
        ENAngle = Math.Atan2(EN.Y - ARC.Center.Y, EN.X - ARC.Center.X)
        Sheet_Metal.GETARC1(ARC, STAngle, ENAngle, ARC.Radius, Cangle, arcL)
    End Function

    ''' <summary>
    ''' Returns one offset of route1: the Y distance from PT to the box maximum for AngleDT 1, or
    ''' the X distance for 4. ofc only picks the sign. If AngleDT is neither code, or no curve
    ''' results, the new empty Polyline is returned; if the first curve is not a Polyline, Nothing
    ''' is returned.
    ''' </summary>
    Public Function GETofcPoly(ByVal routePT As obmelia.PrileNor.routePT,
                          ByVal poly As Polyline, ByVal PT As Point3d) As Polyline
        Dim Pmin As New Point3d
        Dim Pmax As New Point3d
        Dim OfcPoly As New Polyline
        GETbox(poly, Pmax, Pmin)
        If routePT.poly.AngleDT = 1 Then
            Dim length As Double
            If routePT.ofc Then
                length = -Math.Abs(Pmax.Y - PT.Y)
            Else
                length = Math.Abs(Pmax.Y - PT.Y)
            End If
            ' Example: with Pmax.Y 20, PT.Y 15 and ofc True, the offset distance is -5.
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(Math.Round(length, 10))
            If c.Count > 0 Then
                OfcPoly = TryCast(c.Item(0), Polyline)
            End If

        End If
        If routePT.poly.AngleDT = 4 Then
            Dim length As Double
            If routePT.ofc Then
                length = -Math.Abs(Pmax.X - PT.X)
            Else
                length = Math.Abs(Pmax.X - PT.X)
            End If
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(Math.Round(length, 10))
            If c.Count > 0 Then
                OfcPoly = TryCast(c.Item(0), Polyline)
            End If
        End If
        Return OfcPoly
    End Function


    ''' <summary>
    ''' Fills poly1 and poly2 with route offsets through ST and EN. Here the distance keeps its own
    ''' sign (Pmax minus the point, reversed when ofc is set), so a point past Pmax flips the offset
    ''' side. If AngleDT is neither 1 nor 4, only the incoming radii change, being made absolute.
    ''' </summary>
    Public Function GETofcPoly(ByVal routePT As obmelia.PrileNor.routePT,
                          ByVal poly As Polyline,
                          ByVal ST As Point3d, ByVal EN As Point3d,
                          ByRef poly1 As Polyline, ByRef poly2 As Polyline,
                          ByRef RadiusST As Double, ByRef RadiusEN As Double, ByVal Angle As Double)
        Dim Pmin As New Point3d
        Dim Pmax As New Point3d
        GETbox(poly, Pmax, Pmin)
        If routePT.poly.AngleDT = 1 Then
            '没有转角
            If Link Then
                If Angle = 0 Then
                    ST = New Point3d(ST.X, ST.Y + routePT.poly.Thickness / 2, 0)
                    EN = New Point3d(EN.X, EN.Y + routePT.poly.Thickness / 2, 0)
                End If
                If Angle = 180 Or Angle = -180 Then
                    ST = New Point3d(ST.X, ST.Y - routePT.poly.Thickness / 2, 0)
                    EN = New Point3d(EN.X, EN.Y - routePT.poly.Thickness / 2, 0)
                End If
            End If
            If routePT.ofc Then
                ' Example: with Pmax.Y 20 and ST.Y 15, ofc False gives 5 and ofc True gives -5.
                ' The final Math.Abs returns 5 either way.
                RadiusST = Math.Round(ST.Y - Pmax.Y, 5)
                RadiusEN = Math.Round(EN.Y - Pmax.Y, 5)
            Else
                RadiusST = Math.Round(Pmax.Y - ST.Y, 5)
                RadiusEN = Math.Round(Pmax.Y - EN.Y, 5)
            End If
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusST)
            If c.Count > 0 Then
                poly1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusEN)
            If c1.Count > 0 Then
                poly2 = TryCast(c1.Item(0), Polyline)
            End If
        End If
        If routePT.poly.AngleDT = 4 Then
            '没有转角
            If Link Then
                If Angle = 90 Then
                    ST = New Point3d(ST.X - routePT.poly.Thickness / 2, ST.Y, 0)
                    EN = New Point3d(EN.X - routePT.poly.Thickness / 2, EN.Y, 0)
                End If
                If Angle = -90 Then
                    ST = New Point3d(ST.X + routePT.poly.Thickness / 2, ST.Y, 0)
                    EN = New Point3d(EN.X + routePT.poly.Thickness / 2, EN.Y, 0)
                End If

            End If
            If routePT.ofc Then
                RadiusST = Math.Round(-(Pmax.X - ST.X), 5)
                RadiusEN = Math.Round(-(Pmax.X - EN.X), 5)
            Else
                RadiusST = Math.Round(Pmax.X - ST.X, 5)
                RadiusEN = Math.Round(Pmax.X - EN.X, 5)
            End If
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusST)
            If c.Count > 0 Then
                poly1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusEN)
            If c1.Count > 0 Then
                poly2 = TryCast(c1.Item(0), Polyline)
            End If
        End If
        ' The sign served only to pick the offset side; callers get magnitudes.
        RadiusST = Math.Abs(RadiusST)
        RadiusEN = Math.Abs(RadiusEN)
    End Function

    ''' <summary>
    ''' For AngleDT 1 the sign comes purely from ofc, through Math.Abs, and the distance is rounded
    ''' to 8 places at the call. For AngleDT 4 the raw signed difference is used unrounded, so a
    ''' point beyond Pmax.X flips side.
    ''' </summary>
    Public Function GETofcPoly(ByVal routePT As obmelia.PrileNor.routePT,
                          ByVal poly As Polyline,
                          ByVal ST As Point3d, ByVal EN As Point3d,
                          ByRef poly1 As Polyline, ByRef poly2 As Polyline,
                          ByRef RadiusST As Double, ByRef RadiusEN As Double)
        Dim Pmin As New Point3d
        Dim Pmax As New Point3d
        GETbox(poly, Pmax, Pmin)
        If routePT.poly.AngleDT = 1 Then
            '没有转角

            If routePT.ofc Then
                RadiusST = -Math.Abs(Pmax.Y - ST.Y)
                RadiusEN = -Math.Abs(Pmax.Y - EN.Y)
            Else
                RadiusST = Math.Abs(Pmax.Y - ST.Y)
                RadiusEN = Math.Abs(Pmax.Y - EN.Y)
            End If
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(Math.Round(RadiusST, 8))
            If c.Count > 0 Then
                poly1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = routePT.route1.GetOffsetCurves(Math.Round(RadiusEN, 8))
            If c1.Count > 0 Then
                poly2 = TryCast(c1.Item(0), Polyline)
            End If
        End If
        If routePT.poly.AngleDT = 4 Then
            '没有转角
            If routePT.ofc Then
                RadiusST = -(Pmax.X - ST.X)
                RadiusEN = -(Pmax.X - EN.X)
            Else
                RadiusST = Pmax.X - ST.X
                RadiusEN = Pmax.X - EN.X
            End If
            Dim c As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusST)
            If c.Count > 0 Then
                poly1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = routePT.route1.GetOffsetCurves(RadiusEN)
            If c1.Count > 0 Then
                poly2 = TryCast(c1.Item(0), Polyline)
            End If
        End If
        RadiusST = Math.Abs(RadiusST)
        RadiusEN = Math.Abs(RadiusEN)

    End Function
    ''' <summary>
    ''' Gives the direction from pt1 to pt2 in degrees, in (-180, 180]; e.g. (0,0) to (0,1) gives
    ''' 90, and to (-1,0) gives 180.
    ''' </summary>
    Public Function GETAngle(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        Return Math.Atan2(pt2.Y - pt1.Y, pt2.X - pt1.X) * 180.0 / Math.PI
    End Function

    ''' <summary>
    ''' Problems only produce Editor messages and execution continues. PTline receives the chosen
    ''' segment Line, which is not disposed here, so the caller owns it. Pb is only ever set True
    ''' here, never cleared.
    ''' </summary>
    Public Function ComputeOffsetDirection(ByVal poly As Polyline, ByVal route As Polyline,
                          ByVal ed As Editor,
                          ByRef polyline1 As Polyline, ByRef polyline2 As Polyline,
                          ByRef DT As Integer, ByRef Ofc As Boolean, ByRef Pb As Boolean,
                          ByRef PTline As Line)
        Dim PolyMax, Polymin As New Point3d
        GETbox(poly, PolyMax, Polymin)

        ' If nothing matches, PT stays at the origin and segLine stays a zero-length line.
        Dim PT As New Point3d
        Dim segLine As New Line
        ' The outer loop has no Exit, so when several segments hold a section vertex, the last
        ' segment wins. Within a segment the first vertex found wins, testing poly vertices 0 to
        ' NumberOfVertices-2.
        For i As Integer = 0 To route.NumberOfVertices - 2
            Dim ROUTELine As New Line(route.GetPoint3dAt(i), route.GetPoint3dAt(i + 1))
            For j As Integer = 0 To poly.NumberOfVertices - 2
                Dim pt1 As Point3d = poly.GetPoint3dAt(j)
                If IsPointOnLineSegment2D(ROUTELine, pt1) = True Then
                    PT = pt1
                    ' The previous candidate is disposed before being replaced, so only the kept
                    ' segment survives.
                    segLine.Dispose()
                    segLine = ROUTELine
                    Pb = True
                    Exit For
                End If
            Next
            ' Segments not chosen are disposed here; the chosen one lives on as segLine.
            If segLine IsNot ROUTELine Then
                ROUTELine.Dispose()
            End If
        Next
        ' The closing segment is tested only when no open segment matched.
        If route.Closed And Pb = False Then
            Dim ROUTELine As New Line(route.GetPoint3dAt(route.NumberOfVertices - 1), route.GetPoint3dAt(0))
            For j As Integer = 0 To poly.NumberOfVertices - 2
                Dim pt1 As Point3d = poly.GetPoint3dAt(j)
                If IsPointOnLineSegment2D(ROUTELine, pt1) = True Then
                    PT = pt1
                    segLine.Dispose()
                    segLine = ROUTELine
                    Pb = True
                    Exit For
                End If
            Next
            If segLine IsNot ROUTELine Then
                ROUTELine.Dispose()
            End If
        End If
        If Pb = False Then
            ed.WriteMessage("截面的点请放置在路径上，" & vbCrLf)
        End If
        ' A warning is given when both dx and dy exceed 0.1. Neither branch below then runs, so DT
        ' and the polylines keep their incoming values and DIS stays 0.
        If Math.Abs(segLine.StartPoint.X - segLine.EndPoint.X) > 0.1 And Math.Abs(segLine.StartPoint.Y - segLine.EndPoint.Y) > 0.1 Then
            ed.WriteMessage("截面请放置在路径的水平或垂直段落上，" & vbCrLf & "或绘制辅助线放置" & vbCrLf)
        End If
        Dim DIS, DIS1 As Double
        ' A vertical segment; the distance signs follow travel direction, so going up DIS =
        ' PolyMax.X - PT.X. A zero-length segLine passes both tests, and the horizontal branch
        ' then overwrites it, leaving DT 1.
        If Math.Abs(segLine.StartPoint.X - segLine.EndPoint.X) < 0.1 Then
            If segLine.StartPoint.Y > segLine.EndPoint.Y Then
                DIS = PT.X - PolyMax.X
                DIS1 = PT.X - Polymin.X
            End If
            If segLine.StartPoint.Y < segLine.EndPoint.Y Then
                DIS = PolyMax.X - PT.X
                DIS1 = Polymin.X - PT.X
            End If

            Dim c As DBObjectCollection = route.GetOffsetCurves(Math.Round(DIS, 5))
            If c.Count > 0 Then
                polyline1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = route.GetOffsetCurves(Math.Round(DIS1, 5))
            If c1.Count > 0 Then
                polyline2 = TryCast(c1.Item(0), Polyline)
            End If
            DT = 4
        End If
        ' Horizontal example: segment (0,0)->(100,0), PT (50,0), box Y from 0 to 10. This gives
        ' DIS = 0-10 = -10, DIS1 = 0 and DT 1.
        If Math.Abs(segLine.StartPoint.Y - segLine.EndPoint.Y) < 0.1 Then
            If segLine.StartPoint.X > segLine.EndPoint.X Then
                DIS = PolyMax.Y - PT.Y
                DIS1 = Polymin.Y - PT.Y

            End If
            If segLine.StartPoint.X < segLine.EndPoint.X Then
                DIS = PT.Y - PolyMax.Y
                DIS1 = PT.Y - Polymin.Y
            End If
            Dim c As DBObjectCollection = route.GetOffsetCurves(Math.Round(DIS, 5))
            If c.Count > 0 Then
                polyline1 = TryCast(c.Item(0), Polyline)
            End If
            Dim c1 As DBObjectCollection = route.GetOffsetCurves(Math.Round(DIS1, 5))
            If c1.Count > 0 Then
                polyline2 = TryCast(c1.Item(0), Polyline)
            End If
            DT = 1
        End If
        PTline = segLine

        ' Ofc follows the sign of DIS, so in the example DIS -10 gives False. With DIS 0, DIS1
        ' decides with the opposite mapping. If both are 0, Ofc keeps its incoming value.
        If DIS > 0 Then
            Ofc = True
        End If
        If DIS < 0 Then
            Ofc = False
        End If
        If DIS = 0 Then
            If DIS1 > 0 Then
                Ofc = False
            End If
            If DIS1 < 0 Then
                Ofc = True
            End If
        End If

        ' Differing vertex counts between the two offsets only trigger a warning; nothing is
        ' rejected or returned early.
        If polyline1.NumberOfVertices <> polyline2.NumberOfVertices Then
            ed.WriteMessage("路径不合理" & vbCrLf & "请检查截面放置位置或路径圆弧角半径大小" & vbCrLf)
        End If

    End Function

    Public Function GETpoly()

    End Function


    ''' <summary>
    ''' Pmax comes before Pmin in the parameter order. Both are taken from GeometricExtents, a
    ''' world-axis-aligned box that spans bulged segments too.
    ''' </summary>
    Public Function GETbox(ByVal poly As Polyline,
                           ByRef Pmax As Point3d, ByRef Pmin As Point3d)
        '返回 点Pmax/point3d,点Pmin/point3d
        Pmax = poly.GeometricExtents.MaxPoint
        Pmin = poly.GeometricExtents.MinPoint
    End Function

    ''' <summary>
    ''' Works in XY only, and a zero-length segment reduces to a distance check. Otherwise the cross
    ''' product divided by the length is the perpendicular distance, which must be at most epsilon.
    ''' The projection parameter d must lie in [0,1] with epsilon slack, in parameter units rather
    ''' than length.
    ''' </summary>
    Function IsPointOnLineSegment2D(line As Line, pt As Point3d, Optional epsilon As Double = 0.000001) As Boolean
        Dim pt0 As New Point2d(line.StartPoint.X, line.StartPoint.Y)
        Dim pt1 As New Point2d(line.EndPoint.X, line.EndPoint.Y)
        Dim checkPt As New Point2d(pt.X, pt.Y)
        If pt0.IsEqualTo(pt1) Then
            Return checkPt.GetDistanceTo(pt0) <= epsilon
        End If

        Dim v01 As Vector2d = pt1 - pt0
        Dim v0p As Vector2d = checkPt - pt0

        If Math.Abs(v01.X * v0p.Y - v01.Y * v0p.X) > epsilon * v01.Length Then
            Return False
        End If

        Dim d As Double = v0p.DotProduct(v01) / v01.DotProduct(v01)
        ' Example with segment (0,0)-(10,0): pt (5,0) has cross 0 and d = 50/100 = 0.5, so True.
        ' pt (12,0) has d = 1.2, so False.
        Return d >= -(epsilon) AndAlso d <= 1 + epsilon
    End Function
End Class
