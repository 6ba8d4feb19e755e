' Lays out flat patterns for open profile polylines and builds short marker lines on arc and line
' geometry. OPEN1 and OPEN2 unfold one profile through Sheet_Metal or ROandSM. OPEN3 unfolds the
' i-th profile of a list, passing bend compensation from thickness and bend angles into ROandSM
' before calling open_p. Each OPEN routine moves the caller's startPoint by reference: up in Y
' between stacked profiles, and right by twice jianju_X when a column ends.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports dalbeno.LengthHelpers

Partial Public Class route_open

    ''' <summary>
    ''' Returns a 5-unit segment centred on the source line's start point and perpendicular to it.
    ''' For example, a source running along +X gives a line from (sx, sy-2.5) to (sx, sy+2.5).
    ''' </summary>
    Private Function CLine(ByVal sourceLine As Line) As Line
        Dim offsetDistance As Double = 5
        Dim start = sourceLine.StartPoint
        Dim dir = (sourceLine.EndPoint - sourceLine.StartPoint).GetNormal()
        ' 计算垂直向量 (取逆时针90度旋转)
        Dim perpVector = Vector3d.ZAxis.CrossProduct(dir).GetNormal()
        ' 平移向量
        Dim offsetVector = perpVector.MultiplyBy(offsetDistance / 2)
        ' 构建新线段
        Dim newLine As New Line(
        start - offsetVector, ' 起点也平移
        start + offsetVector)
        Return newLine
    End Function

    ''' <summary>
    ''' Returns a 5-unit line from the arc's start point along the direction of travel. For example,
    ''' centre (0,0), start (10,0) and counterclockwise give radial (10,0), tangent (0,1), and a
    ''' line ending at (10,5).
    ''' </summary>
    Public Function GetStartTangentLine(
    ByVal arc As CircularArc2d
) As Line

        Dim lineLength As Double = 5
        If arc Is Nothing Then
            Throw New ArgumentNullException(NameOf(arc))
        End If
        If lineLength <= 0 Then
            Throw New ArgumentOutOfRangeException(NameOf(lineLength), "切线长度必须大于 0。")
        End If

        ' 圆弧起点（2D -> 3D）
        Dim startPoint2d As Point2d = arc.StartPoint

        ' 起点方向向量
        Dim radialVector = startPoint2d - arc.Center

        ' A start point on the centre leaves no radius to rotate, so the call throws instead.
        If radialVector.Length <= Tolerance.Global.EqualPoint Then
            Throw New InvalidOperationException(
            "圆弧起点与圆心重合，无法计算切线方向。")
        End If

        ' 顺时针切向量（外法线旋转 -90°）
        Dim clockwiseTangent As Vector2d
        ' Rotating the radius by -90° for clockwise arcs and +90° otherwise keeps the tangent
        ' pointing the way the arc sweeps.
        If arc.IsClockWise Then
            ' 顺时针 -90°：(X, Y) -> (Y, -X)
            clockwiseTangent = New Vector2d(radialVector.Y, -radialVector.X)
        Else
            ' 逆时针 +90°：(X, Y) -> (-Y, X)
            clockwiseTangent = New Vector2d(-radialVector.Y, radialVector.X)
        End If

        clockwiseTangent = clockwiseTangent.GetNormal()

        ' 构造 3D 点
        Dim pt1 As New Point3d(startPoint2d.X, startPoint2d.Y, 0)
        Dim pt2 As New Point3d(
        startPoint2d.X + clockwiseTangent.X * lineLength,
        startPoint2d.Y + clockwiseTangent.Y * lineLength,
        0
    )

        Return New Line(pt1, pt2)

    End Function

    Sub OPEN1(ByVal openPoly As ObmeLia.PrileNor.PolyPT, ByVal deepen As List(Of Line), ByRef startPoint As Point3d)
        ' Unfolds only when Poly_red is not Nothing, but the X advance below happens either way.
        If openPoly.Poly_red = Nothing = False Then
            If Sheet_Metal.HAHA = False Then
                Sheet_Metal.open(openPoly, deepen)
            End If
            If Sheet_Metal.HAHA = True Then
                Sheet_Metal.open_A(openPoly, deepen)
            End If
        End If
        startPoint = New Point3d(startPoint.X + Sheet_Metal.jianju_X * 2, startPoint.Y, 0)
    End Sub
    Sub OPEN2(ByVal openPoly As ObmeLia.PrileNor.PolyPT, ByVal deepen As List(Of Line), ByRef startPoint As Point3d, ByVal ROandSM As valrirel.ROandSM)
        ROandSM.Join = False
        ROandSM.open_p(openPoly, deepen, 2, Sheet_Metal)
        startPoint = New Point3d(startPoint.X + ROandSM.jianju_X * 2, startPoint.Y, 0)
    End Sub
    ''' <summary>
    ''' JOinverify is a countdown shared with the caller. A call entered with 1 gets hook mode 2,
    ''' drops the count to 0 and ends the column.
    ''' </summary>
    Sub OPEN3(ByVal openPoly As List(Of ObmeLia.PrileNor.PolyPT), ByVal i As Integer, ByVal ROandSM As valrirel.ROandSM, ByVal Deepen As List(Of Line), ByRef startPoint As Point3d, ByRef JOinverify As Integer)
        Dim Smallhook As Double = 0
        If i = 0 Then Smallhook = 1 '小钩

        ' This test runs after the first one, so a one-item list gets mode 2.
        If i = openPoly.Count - 1 Or JOinverify = 1 Then Smallhook = 2 '小钩
        Dim A1 = openPoly(i).Angle1
        Dim A2 = openPoly(i).Angle2

        ' Obtuse angles fold to their supplement, for example 120 becomes 60, so the tangent below
        ' stays positive.
        If openPoly(i).Angle1 > 90 Then
            A1 = 180 - openPoly(i).Angle1
        End If

        If openPoly(i).Angle2 > 90 Then
            A2 = 180 - openPoly(i).Angle2
        End If

        Dim paoyu As Double
        If JoinPC Then
            paoyu = Sheet_Metal.paoyu
        End If
        If JoinPC = False Then
            If Sheet_Metal.KorTH_K = True Then
                ' Thickness 2 with K 0.4 gives 2 - 0.8 = 1.2.
                paoyu = openPoly(i).Thickness - openPoly(i).Thickness * Sheet_Metal.value_K
            End If
            ' Tested after the K branch, so if both flags are set the thickness ratio wins.
            If Sheet_Metal.KorTH_TH = True Then
                paoyu = openPoly(i).Thickness * Sheet_Metal.NOpc_TH
            End If
        End If

        Dim radian1 = A1 * Math.PI / 180 '弯弧度
        ' paoyu 1.2 at 45° gives 1.2. At 90° the tangent is huge, so the rounded result is 0.
        Dim PC1 = Math.Round(paoyu / Math.Tan(radian1), 8) '根据弧度算挤压量
        radian1 = A2 * Math.PI / 180 '弯弧度
        Dim PC2 = Math.Round(paoyu / Math.Tan(radian1), 8) '根据弧度算挤压量
        ROandSM.Thinckness = openPoly(i).Thickness
        ROandSM.UPCC = PC1
        ROandSM.LOCC = PC2
        ROandSM.Join = Join
        ROandSM.open_p(openPoly(i), Deepen, Smallhook, Sheet_Metal)
        ROandSM.PstatPT = New Point3d(startPoint.X, startPoint.Y - PC1 * 2, 0)

        JOinverify -= 1
        If i < openPoly.Count - 1 Then
            Dim sss = GETMAXlenght(openPoly(i + 1))
            Dim JuzhongX#, JuzhongY#
            Sheet_Metal.GETfirst(openPoly(i + 1), JuzhongX, JuzhongY) '计算展开顺序
            ' Stacks the next profile above this one by that profile's extended length, less twice
            ' this profile's compensation.
            startPoint = New Point3d(startPoint.X, startPoint.Y + sss - PC1 * 2, 0)
        End If
        If i = openPoly.Count - 1 Or JOinverify = 0 Then
            startPoint = New Point3d(startPoint.X + ROandSM.jianju_X * 2, startPoint.Y, 0)
        End If
    End Sub
    ''' <summary>
    ''' Extends Lenght for obtuse end angles, using the bounding-box height for AngleDT 1 or 2 and
    ''' the width for 3 or 4. Other values add nothing.
    ''' </summary>
    Function GETMAXlenght(ByVal poly As ObmeLia.PrileNor.PolyPT) As Double
        Dim MIN As New Point3d, MAX = New Point3d
        Call New ArcCenterHelper().GETbox(poly.Poly_red, MIN, MAX)
        Dim x#, y#
        x = MAX.X - MIN.X
        y = MAX.Y - MIN.Y
        Dim PC1#, PC2#

        Dim Angle1PC = poly.Angle1 * Math.PI / 180
        Dim Angle2PC = poly.Angle2 * Math.PI / 180

        If poly.AngleDT = 1 Then
            PC1 = Math.Round(y / Math.Tan(Angle1PC), 8)
            PC2 = Math.Round(y / Math.Tan(Angle2PC), 8)
        End If
        If poly.AngleDT = 2 Then
            PC1 = Math.Round(y / Math.Tan(Angle1PC), 8)
            PC2 = Math.Round(y / Math.Tan(Angle2PC), 8)
        End If
        If poly.AngleDT = 3 Then
            PC1 = Math.Round(x / Math.Tan(Angle1PC), 8)
            PC2 = Math.Round(x / Math.Tan(Angle2PC), 8)
        End If
        If poly.AngleDT = 4 Then
            PC1 = Math.Round(x / Math.Tan(Angle1PC), 8)
            PC2 = Math.Round(x / Math.Tan(Angle2PC), 8)
        End If

        Dim LS1 As Double = 0, LS2 As Double = 0
        ' The tangent is negative past 90°, hence Abs. For example, height 10 at 135° gives PC1 =
        ' -10, which adds 10.
        If poly.Angle1 > 90 Then
            LS1 = Math.Abs(PC1)
        End If
        If poly.Angle2 > 90 Then
            LS2 = Math.Abs(PC2)
        End If

        Return poly.Lenght + LS1 + LS2
    End Function

End Class
