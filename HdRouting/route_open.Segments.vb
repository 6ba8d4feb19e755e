' Picks the bounding angle of an arc segment from a start and end angle, builds point lists
' shifted along X by an offset derived from polyline arc segments, draws tangent extension lines
' off arc ends, and builds matrices that fit a polyline's box to a width at a point. The angle
' branches split on the (-π, π] range that Math.Atan2 returns, and the point builders compute
' their angles with Atan2. The GETline functions and GETM3D hand back their results only through
' ByRef arguments.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Security.AccessControl

Partial Public Class route_open

    ''' <summary>
    ''' Chooses one of two angles as the bound on the start side: returns False with angel = st_st
    ''' when the angles nearly coincide, otherwise True with angel set by the first matching case
    ''' below. If no case matches (for example -π/4 and 3π/4), angel keeps the value the caller
    ''' passed in.
    ''' </summary>
    Function stfenduan(st_st As Double, en_st As Double, ClockWise As Boolean, ByRef angel As Double) As Boolean '起始段增加
        Dim str_st = st_st
        Dim end_st = en_st
        ' A 0.01 rad tolerance treats near-equal angles as one, and the next test treats π and -π
        ' as the same direction.
        If Math.Abs(str_st - end_st) < 0.01 Then
            angel = st_st
            Return False
        ElseIf (Math.Abs(Math.PI - str_st) < 0.01 Or Math.Abs(-Math.PI - str_st) < 0.01) And (Math.Abs(Math.PI - end_st) < 0.01 Or Math.Abs(-Math.PI - end_st) < 0.01) Then
            angel = st_st
            Return False
        End If

        If ClockWise Then
            ' And binds tighter than Or, so this means both negative or both positive; an angle of
            ' exactly 0 fails both and falls to the 0-crossing cases below. Example: clockwise,
            ' 0.5 and 1.2 gives angel = 0.5; counter-clockwise gives 1.2.
            If str_st < 0 And end_st < 0 Or str_st > 0 And end_st > 0 Then
                If str_st < end_st Then
                    angel = str_st
                End If
                If str_st > end_st Then
                    angel = end_st
                End If
            End If
            ' Opposite-sign pairs beyond ±π/2 are treated as straddling the ±π cut, so the
            ' positive one is chosen here; this case does not overlap the same-sign or 0-crossing
            ' cases.
            If str_st < -Math.PI / 2 And end_st > Math.PI / 2 Then
                angel = end_st
            End If
            If end_st < -Math.PI / 2 And str_st > Math.PI / 2 Then
                angel = str_st
            End If
            ' Pairs within ±π/2 on either side of 0 straddle 0, so the non-positive angle is
            ' chosen when clockwise.
            If str_st <= 0 And str_st > -Math.PI / 2 And end_st >= 0 And end_st < Math.PI / 2 Then
                angel = str_st
            End If
            If end_st <= 0 And end_st > -Math.PI / 2 And str_st >= 0 And str_st < Math.PI / 2 Then
                angel = end_st
            End If
        Else
            If str_st < 0 And end_st < 0 Or str_st > 0 And end_st > 0 Then
                If str_st < end_st Then
                    angel = end_st
                End If
                If str_st > end_st Then
                    angel = str_st
                End If
            End If
            If str_st < -Math.PI / 2 And end_st > Math.PI / 2 Then
                angel = str_st
            End If
            If end_st < -Math.PI / 2 And str_st > Math.PI / 2 Then
                angel = end_st
            End If
            If str_st <= 0 And str_st > -Math.PI / 2 And end_st >= 0 And end_st < Math.PI / 2 Then
                angel = end_st
            End If
            If end_st <= 0 And end_st > -Math.PI / 2 And str_st >= 0 And str_st < Math.PI / 2 Then
                angel = str_st
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same tests as stfenduan with every choice swapped, so enfenduan(a, b, cw) gives the same
    ''' angel as stfenduan(a, b, Not cw), including the False return when the angles coincide or
    ''' both sit at ±π.
    ''' </summary>
    Function enfenduan(st_en As Double, en_en As Double, ClockWise As Boolean, ByRef angel As Double) As Boolean '终止段增加
        Dim str_en = st_en
        Dim end_en = en_en
        If Math.Abs(str_en - end_en) < 0.01 Then
            angel = str_en
            Return False
        ElseIf (Math.Abs(Math.PI - str_en) < 0.01 Or Math.Abs(-Math.PI - str_en) < 0.01) And (Math.Abs(Math.PI - end_en) < 0.01 Or Math.Abs(-Math.PI - end_en) < 0.01) Then
            angel = str_en
            Return False
        End If

        If ClockWise Then
            If str_en < 0 And end_en < 0 Or str_en > 0 And end_en > 0 Then
                If str_en < end_en Then
                    angel = end_en
                End If
                If str_en > end_en Then
                    angel = str_en
                End If
            End If
            If str_en < -Math.PI / 2 And end_en > Math.PI / 2 Then
                angel = str_en
            End If
            If end_en < -Math.PI / 2 And str_en > Math.PI / 2 Then
                angel = end_en
            End If
            If str_en <= 0 And str_en > -Math.PI / 2 And end_en >= 0 And end_en < Math.PI / 2 Then
                angel = end_en
            End If
            If end_en <= 0 And end_en > -Math.PI / 2 And str_en >= 0 And str_en < Math.PI / 2 Then
                angel = str_en
            End If
        Else
            If str_en < 0 And end_en < 0 Or str_en > 0 And end_en > 0 Then
                If str_en < end_en Then
                    angel = str_en
                End If
                If str_en > end_en Then
                    angel = end_en
                End If
            End If
            If str_en < -Math.PI / 2 And end_en > Math.PI / 2 Then
                angel = end_en
            End If
            If end_en < -Math.PI / 2 And str_en > Math.PI / 2 Then
                angel = str_en
            End If
            If str_en <= 0 And str_en > -Math.PI / 2 And end_en >= 0 And end_en < Math.PI / 2 Then
                angel = str_en
            End If
            If end_en <= 0 And end_en > -Math.PI / 2 And str_en >= 0 And str_en < Math.PI / 2 Then
                angel = end_en
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' For each entry of ARCpt, takes the arc segment at index routePT.Pst of the polyline
    ''' GETofcPoly returns and passes its start angle and enAngel to Sheet_Metal.GETARC1. st_pt
    ''' needs at least as many points as ARCpt, matched by index.
    ''' </summary>
    Function getpt_st(ARCpt As List(Of Point3d), routePT As obmelia.PrileNor.routePT, poly As Polyline, enAngel As Double, st As Point3d, st_pt As List(Of Point3d)) As List(Of Point3d)            '起始段增加
        Dim rr = New List(Of Point3d)
        For j As Integer = 0 To ARCpt.Count - 1
            Dim arcSeg = GETofcPoly(routePT, poly, ARCpt(j)).GetArcSegment2dAt(routePT.Pst)
            ' Atan2 puts the start angle in (-π, π]; it is rounded to 9 decimals before the
            ' GETARC1 call.
            Dim stAngle = Math.Atan2(arcSeg.StartPoint.Y - arcSeg.Center.Y, arcSeg.StartPoint.X - arcSeg.Center.X)
            Dim a, b As Double
            Sheet_Metal.GETARC1(arcSeg, Math.Round(stAngle, 9), enAngel, arcSeg.Radius, b, a)
            ' The offset a that GETARC1 leaves moves the matching st_pt point toward -X; Y is kept
            ' and Z is forced to 0.
            rr.Add(New Point3d(st_pt(j).X - a, st_pt(j).Y, 0))
        Next
        Return rr
    End Function
    ''' <summary>
    ''' Mirror of getpt_st: here the end angle comes from the segment and the start angle from
    ''' STAngle, and en_pt points move toward +X by a.
    ''' </summary>
    Function getpt_en(ARCpt As List(Of Point3d), routePT As obmelia.PrileNor.routePT, poly As Polyline, STAngle As Double, en As Point3d, en_pt As List(Of Point3d)) As List(Of Point3d)            '终止段增加
        Dim rr = New List(Of Point3d)
        For j As Integer = 0 To ARCpt.Count - 1
            Dim arcSeg = GETofcPoly(routePT, poly, ARCpt(j)).GetArcSegment2dAt(routePT.Pst)
            Dim enAngel = Math.Atan2(arcSeg.EndPoint.Y - arcSeg.Center.Y, arcSeg.EndPoint.X - arcSeg.Center.X)
            Dim a, b As Double
            Sheet_Metal.GETARC1(arcSeg, STAngle, Math.Round(enAngel, 9), arcSeg.Radius, b, a)
            rr.Add(New Point3d(en_pt(j).X + a, en_pt(j).Y, 0))
        Next
        Return rr
    End Function
    Function poly1andpoly2()

    End Function

    ''' <summary>
    ''' For each arc, builds lines of length EXvalue tangent at the start and end points. For an arc
    ''' with normal +Z, the start line points against the arc's counter-clockwise travel and the end
    ''' line points along it, so both run outward past the arc.
    ''' </summary>
    Function GETline(ARC1 As Arc, ARC2 As Arc, ByRef stline1 As Line, ByRef stline2 As Line, ByRef enline1 As Line, ByRef enline2 As Line)         '生成延伸后的起始、终止延伸线
        For i As Integer = 0 To 1
            Dim curArc As Arc
            If i = 0 Then
                curArc = ARC1
            End If
            If i = 1 Then
                curArc = ARC2
            End If
            Dim st_into_arc = curArc.Center - curArc.StartPoint
            ' Rotating center-minus-start by +90° gives the backward tangent. Example: center
            ' (0,0), start (1,0) gives (-1,0) then (0,-1), so the line runs from (1,0) to
            ' (1,-EXvalue).
            Dim st_tempvt = New Vector3d(-st_into_arc.Y, st_into_arc.X, 0)
            Dim stdy_vt = st_tempvt.GetNormal * EXvalue
            Dim str As New Point3d(curArc.StartPoint.X, curArc.StartPoint.Y, 0)
            Dim stend = str + stdy_vt
            If i = 0 Then
                stline1 = New Line(str, stend)
            End If
            If i = 1 Then
                stline2 = New Line(str, stend)
            End If
        Next

        For i As Integer = 0 To 1
            Dim curArc As Arc
            If i = 0 Then
                curArc = ARC1
            End If
            If i = 1 Then
                curArc = ARC2
            End If
            Dim en_into_arc = curArc.Center - curArc.EndPoint
            ' Rotating center-minus-end by -90° gives the forward tangent. Example: end (0,1)
            ' gives (0,-1) then (-1,0), so the line runs from (0,1) to (-EXvalue,1).
            Dim en_tempvt = New Vector3d(en_into_arc.Y, -en_into_arc.X, 0)
            Dim endy_vt = en_tempvt.GetNormal * EXvalue
            Dim enx As New Point3d(curArc.EndPoint.X, curArc.EndPoint.Y, 0)
            Dim enend = enx + endy_vt
            If i = 0 Then
                enline1 = New Line(enx, enend)
            End If
            If i = 1 Then
                enline2 = New Line(enx, enend)
            End If

        Next

    End Function


    ''' <summary>
    ''' Single-arc form of GETline with the length given by len instead of EXvalue; a negative len
    ''' turns both lines back over the arc side.
    ''' </summary>
    Private Function GETline(ARC1 As Arc, ByRef stline1 As Line, ByRef enline1 As Line, len As Double)        '生成延伸后的起始、终止延伸线
        Dim curArc As Arc
        curArc = ARC1
        Dim st_into_arc = curArc.Center - curArc.StartPoint
        Dim st_tempvt = New Vector3d(-st_into_arc.Y, st_into_arc.X, 0)
        Dim stdy_vt = st_tempvt.GetNormal * len
        Dim str As New Point3d(curArc.StartPoint.X, curArc.StartPoint.Y, 0)
        Dim stend = str + stdy_vt
        stline1 = New Line(str, stend)

        Dim en_into_arc = curArc.Center - curArc.EndPoint
        Dim en_tempvt = New Vector3d(en_into_arc.Y, -en_into_arc.X, 0)
        Dim endy_vt = en_tempvt.GetNormal * len
        Dim enx As New Point3d(curArc.EndPoint.X, curArc.EndPoint.Y, 0)
        Dim enend = enx + endy_vt
        enline1 = New Line(enx, enend)

    End Function
    ''' <summary>
    ''' Fits the polyline's box (from GETbox) to width W at place: SValue = W divided by the larger
    ''' box extent, SMatrix scales about the box center, and TMatrix moves that center onto place.
    ''' Example: box corners (20,10) and (0,0) with W = 5 give an extent of 20, a center of (10,5)
    ''' and SValue = 0.25.
    ''' </summary>
    Function GETM3D(poly As Autodesk.AutoCAD.DatabaseServices.Polyline, place As Point3d, W As Double, ByRef SMatrix As Matrix3d, ByRef TMatrix As Matrix3d, ByRef SValue As Double)        '求取移动矩阵和缩放矩阵，修改，返回缩放后的值
        Dim hdF = New dalbeno.LengthHelpers.ArcCenterHelper
        Dim pt1, pt2 As New Point3d
        Call GETbox(poly, pt1, pt2)
        Dim HouDu As Double
        ' The extent is taken as pt1 minus pt2 on each axis, so pt1 must be the corner with the
        ' larger coordinates for HouDu to be positive.
        If pt1.Y - pt2.Y > pt1.X - pt2.X Then
            HouDu = pt1.Y - pt2.Y
        Else
            HouDu = pt1.X - pt2.X
        End If
        Dim ptss As New Point3d(pt2.X + (pt1.X - pt2.X) / 2, pt2.Y + (pt1.Y - pt2.Y) / 2, 0)
        Dim vec1 As Vector3d = place - ptss
        TMatrix = Matrix3d.Displacement(vec1)
        ' Scaling is about the original center, so SMatrix must be applied before TMatrix; after
        ' the move, the shape would scale about its old center and end up away from place.
        SMatrix = Matrix3d.Scaling(W / HouDu, ptss)
        SValue = W / HouDu
    End Function
End Class
