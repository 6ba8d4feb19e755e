' Works on sheet-metal cross sections drawn as AutoCAD polylines, where each profile comes as an
' outer line paired with a back line. It picks the outer lines by colour index 1, then finds the
' segment of each outer line that holds a given point and records which way that segment runs.
' From the vertex that follows that segment, it gets a signed bend flag and an end offset at each
' of the four ends (left, right, up, lower). getfaceback's face choice, getdirection's segment
' index and direction string, and the two polyline sets in TWpoly all feed into getzhedao. The end
' routines also read the shared Thickness, RMThickness and Deepen members and the SM flags.
Imports valrirel.Sheet_Metal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Newbox
    ''' <summary>
    ''' Fills the four ByRef flag/offset pairs; an end whose guard fails keeps the caller's values.
    ''' For each direction string, one end is read from the forward set (TWpoly) at the start index
    ''' and the opposite end from TWpoly_RP at the index n - s - 2. A zero bulge on the segment
    ''' after the start vertex sends the work to the straight-line routine for that side; any other
    ''' bulge sends it to gettrun_ARC.
    ''' </summary>
    Private Function getzhedao(ByVal poly1_startpoint As Integer, ByVal poly2_startpoint As Integer, ByVal TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly1_direction As String, ByVal poly2_direction As String, ByRef left_zhedao As Integer, ByRef right_zhedao As Integer, ByRef up_zhedao As Integer, ByRef lower_zhedao As Integer, ByRef leftCC As Double, ByRef rightCC As Double, ByRef upCC As Double, ByRef lowerCC As Double, ByVal Quadrant As Integer)
        Dim outside1 = TWpoly.outside1
        Dim outside2 = TWpoly.outside2
        Dim back1 = TWpoly.back1
        Dim back2 = TWpoly.back2
        Dim outside1_RP = TWpoly_RP.outside1
        Dim outside2_RP = TWpoly_RP.outside2
        Dim back1_RP = TWpoly_RP.back1
        Dim back2_RP = TWpoly_RP.back2
        Dim p0, p1, p2, Bp1 As Point3d
        ' For "正横", left comes from the RP set and right from the forward set; the "负横" block
        ' below uses the opposite pairing.
        If poly1_direction = "正横" Then
            ' Example: with 6 vertices and poly1_startpoint = 1, leftpt = 6 - 1 - 2 = 3, so
            ' vertices 3, 4 and 5 of the RP polyline are read.
            Dim leftpt As Double = outside1_RP.NumberOfVertices - poly1_startpoint - 2
            ' getpt reads index i + 2, so the start index must leave two more vertices; otherwise
            ' this end is skipped.
            If leftpt + 2 <= outside1_RP.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside1_RP, back1_RP, leftpt)
                ' The bulge at i + 1 describes the segment from p1 to p2, which is the segment
                ' after the one that holds the reference point.
                If outside1_RP.GetBulgeAt(leftpt + 1) = 0 Then
                    left_zhedao = gettrun_L(p0, p1, p2, Bp1, Quadrant, leftCC)
                Else
                    left_zhedao = gettrun_ARC(p0, p1, outside1_RP, back1_RP, leftCC, leftpt + 1, leftpt + 2)
                End If
            End If
            ' Example: with 6 vertices, a start index of 3 passes (3 + 2 <= 5) but 4 does not.
            If poly1_startpoint + 2 <= outside1.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside1, back1, poly1_startpoint)
                If outside1.GetBulgeAt(poly1_startpoint + 1) = 0 Then
                    right_zhedao = gettrun_R(p0, p1, p2, Bp1, Quadrant, rightCC)
                Else
                    right_zhedao = gettrun_ARC(p0, p1, outside1, back1, rightCC, poly1_startpoint + 1, poly1_startpoint + 2)
                End If
            End If
        End If
        If poly1_direction = "负横" Then
            If poly1_startpoint + 2 <= outside1.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside1, back1, poly1_startpoint)
                If outside1.GetBulgeAt(poly1_startpoint + 1) = 0 Then
                    left_zhedao = gettrun_L(p0, p1, p2, Bp1, Quadrant, leftCC)
                Else
                    left_zhedao = gettrun_ARC(p0, p1, outside1, back1, leftCC, poly1_startpoint + 1, poly1_startpoint + 2)
                End If
            End If
            Dim rightpt As Double = outside1_RP.NumberOfVertices - poly1_startpoint - 2
            If rightpt + 2 <= outside1_RP.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside1_RP, back1_RP, rightpt)
                If outside1_RP.GetBulgeAt(rightpt + 1) = 0 Then
                    right_zhedao = gettrun_R(p0, p1, p2, Bp1, Quadrant, rightCC)
                Else
                    right_zhedao = gettrun_ARC(p0, p1, outside1_RP, back1_RP, rightCC, rightpt + 1, rightpt + 2)
                End If
            End If
        End If
        ' Vertical ends follow the same scheme: for "正竖", up comes from the forward set and lower
        ' from RP; "负竖" swaps them.
        If poly2_direction = "正竖" Then
            If poly2_startpoint + 2 <= outside2.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside2, back2, poly2_startpoint)
                If outside2.GetBulgeAt(poly2_startpoint + 1) = 0 Then
                    up_zhedao = gettrun_U(p0, p1, p2, Bp1, Quadrant, upCC)
                Else
                    up_zhedao = gettrun_ARC(p0, p1, outside2, back2, upCC, poly2_startpoint + 1, poly2_startpoint + 2)
                End If
            End If
            Dim lowerpt As Double = outside2_RP.NumberOfVertices - poly2_startpoint - 2
            If lowerpt + 2 <= outside2_RP.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside2_RP, back2_RP, lowerpt)
                If outside2_RP.GetBulgeAt(lowerpt + 1) = 0 Then
                    lower_zhedao = gettrun_D(p0, p1, p2, Bp1, Quadrant, lowerCC)
                Else
                    lower_zhedao = gettrun_ARC(p0, p1, outside2_RP, back2_RP, lowerCC, lowerpt + 1, lowerpt + 2)
                End If
            End If
        End If
        If poly2_direction = "负竖" Then
            Dim upt As Double = outside2_RP.NumberOfVertices - poly2_startpoint - 2
            If upt + 2 <= outside2_RP.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside2_RP, back2_RP, upt)
                If outside2_RP.GetBulgeAt(upt + 1) = 0 Then
                    up_zhedao = gettrun_U(p0, p1, p2, Bp1, Quadrant, upCC)
                Else
                    up_zhedao = gettrun_ARC(p0, p1, outside2_RP, back2_RP, upCC, upt + 1, upt + 2)
                End If
            End If
            If poly2_startpoint + 2 <= outside2.NumberOfVertices - 1 Then
                getpt(p0, p1, p2, Bp1, outside2, back2, poly2_startpoint)
                If outside2.GetBulgeAt(poly2_startpoint + 1) = 0 Then
                    lower_zhedao = gettrun_D(p0, p1, p2, Bp1, Quadrant, lowerCC)
                Else
                    lower_zhedao = gettrun_ARC(p0, p1, outside2, back2, lowerCC, poly2_startpoint + 1, poly2_startpoint + 2)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Loads three consecutive outer vertices i, i+1 and i+2, plus vertex i+1 of the back line. The
    ''' back polyline must have at least i+2 vertices.
    ''' </summary>
    Private Function getpt(ByRef p0 As Point3d, ByRef p1 As Point3d, ByRef p2 As Point3d, ByRef Bp1 As Point3d, ByVal outside As Polyline, ByVal Back As Polyline, ByVal i As Integer)
        p0 = outside.GetPoint3dAt(i)
        p1 = outside.GetPoint3dAt(i + 1)
        p2 = outside.GetPoint3dAt(i + 2)
        Bp1 = Back.GetPoint3dAt(i + 1)
    End Function
    ''' <summary>
    ''' Left-end straight bend. kx and z come from SM.direction. Quadrant 1 or 2 swaps "左折" and
    ''' "右折"; R, U and D use other quadrant pairs. The result is 1 for "左折", -1 for "右折", and the
    ''' Double default 0 if z is neither.
    ''' </summary>
    Private Function gettrun_L(ByVal p0 As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Bp As Point3d, ByVal Quadrant As Double, ByRef endCC As Double) As Double
        Dim kx, K, ZG, ZG1 As Double
        Dim z As String
        SM.direction(p0, p1, p2, kx, z)
        ' The swap changes both the returned sign and which thickness share is used below.
        If Quadrant = 1 Or Quadrant = 2 Then
            If z = "左折" Then
                z = "右折"
            Else
                If z = "右折" Then
                    z = "左折"
                End If
            End If
        End If
        Dim deepstr As String
        Dim deepvalue, deepsum As Double
        deepvalue = 0
        ' Each Deepen line that passes SM.Gpt with p1 and Bp sets deepvalue from its colour index,
        ' so the last matching line wins; if none match, it stays 0.
        For Each line1 As Line In Deepen
            Dim line_stpt = line1.StartPoint
            If SM.Gpt(p1, Bp, line1.StartPoint, line1.EndPoint) = True Then
                deepsum = SM.GETdeep(line1.ColorIndex, deepstr)
                deepvalue = deepsum
            End If
        Next
        ' Half of (180 - kx), turned into radians. Example: kx = 90 gives 45°, tan = 1, so ZG =
        ' ZG1; kx = 120 gives 30°, so ZG ≈ 1.732 × ZG1.
        K = ((180 - kx) / 2) * (Math.PI / 180)
        If z = "左折" Then
            ZG1 = RMThickness + deepvalue
        End If
        If z = "右折" Then
            ZG1 = (Thickness - RMThickness) - deepvalue
        End If
        ' Example: "左折" with RMThickness 0.5, deepvalue 0 and kx 90 gives ZG1 = 0.5 and ZG = 0.5,
        ' so endCC = -0.5.
        ZG = ZG1 / Math.Tan(K)
        ' If both M201 and M304 are true, the M304 block runs last and its values win. If neither
        ' is true, endCC is left as the caller passed it.
        If SM.M201 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = ZG
            End If
        End If
        If SM.M304 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                ' Under M304, "右折" uses the fixed SM.M304bz and ignores the angle.
                endCC = SM.M304bz
            End If
        End If

        If z = "左折" Then
            gettrun_L = 1
        Else
            If z = "右折" Then
                gettrun_L = -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Arc end. It offsets the whole outer polyline by a thickness share, reads the offset curve's
    ''' point at ARCsti, and projects the distance from p1 to that point into endCC by angle. Both
    ''' return paths give 1.
    ''' </summary>
    Private Function gettrun_ARC(ByVal p0 As Point3d, ByVal p1 As Point3d, ByVal polyline As Polyline, ByVal Back As Polyline, ByRef endCC As Double, ByVal ARCsti As Integer, ByVal ARCeni As Integer) As Double
        Dim arcSegment = polyline.GetArcSegment2dAt(ARCsti)
        Dim arcSegment_back = Back.GetArcSegment2dAt(ARCsti)
        Dim thickness_side As Boolean = False
        ' The outer arc having a smaller radius than the back arc at the same index decides which
        ' thickness share is used.
        If arcSegment.Radius < arcSegment_back.Radius Then
            thickness_side = True
        End If

        Dim collection As DBObjectCollection
        ' When NOpc is false: on the thickness side both flags use -RMThickness; otherwise M201
        ' uses -(Thickness - RMThickness) and M304 uses -RMThickness. If both flags are set,
        ' M304's assignment is last. When NOpc is true, the shares are simply reversed by side.
        If SM.NOpc = False Then
            If thickness_side = True Then
                If SM.M201 = True Then
                    collection = polyline.GetOffsetCurves(-RMThickness)
                End If
                If SM.M304 = True Then
                    collection = polyline.GetOffsetCurves(-RMThickness)
                End If
            Else
                If SM.M201 = True Then
                    collection = polyline.GetOffsetCurves(-(Thickness - RMThickness))
                End If
                If SM.M304 = True Then
                    collection = polyline.GetOffsetCurves(-RMThickness)
                End If
            End If
        Else
            If thickness_side = True Then
                collection = polyline.GetOffsetCurves(-(Thickness - RMThickness))
            Else
                collection = polyline.GetOffsetCurves(-RMThickness)
            End If
        End If

        Dim offsetPolyline As Polyline
        ' Only the first curve returned by the offset is used, and only if it is a Polyline.
        If collection.Count > 0 Then
            Dim obj As Object
            obj = collection.Item(0)
            offsetPolyline = TryCast(obj, Polyline)
        End If
        ' When no usable offset polyline exists, the collection is still disposed and the end is
        ' reported as 1 with endCC left unchanged.
        If offsetPolyline Is Nothing Then
            SM.DisposeCurves(collection)
            Return 1
        End If

        ' 获取偏移后 Polyline 的圆弧段
        Dim offsetArcSegment = offsetPolyline.GetArcSegment2dAt(ARCsti)
        ' The offset polyline is read before SM.DisposeCurves, because the vertex points are value
        ' copies that stay usable afterwards.
        Dim arcStartPoint = offsetPolyline.GetPoint3dAt(ARCsti)
        Dim arcEndPoint = offsetPolyline.GetPoint3dAt(ARCeni)
        SM.DisposeCurves(collection)
        Dim startAngle As Double = Math.Atan2(arcStartPoint.Y - offsetArcSegment.Center.Y, arcStartPoint.X - offsetArcSegment.Center.X)
        Dim endAngle As Double = Math.Atan2(arcEndPoint.Y - offsetArcSegment.Center.Y, arcEndPoint.X - offsetArcSegment.Center.X)
        Dim lengths As Double
        ' The temporary Line is used only to measure the p1-to-arc-start distance and is disposed
        ' straight away.
        Dim line As New Line(p1, arcStartPoint)
        lengths = line.Length
        line.Dispose()
        Dim Angle As Double
        Dim z As String
        SM.direction(p0, p1, arcStartPoint, Angle, z)
        ' Example: lengths 2 and Angle 60 give 2 × sin 30° = 1. Angle 120 gives -2 × sin 30° = -1.
        ' At exactly 90 neither branch runs and endCC keeps its earlier value.
        If Angle < 90 Then
            endCC = lengths * Math.Sin((90 - Angle) * Math.PI / 180)
        End If
        If Angle > 90 Then
            endCC = -lengths * Math.Sin((Angle - 90) * Math.PI / 180)
        End If

        gettrun_ARC = 1
    End Function
    ''' <summary>
    ''' Right-end counterpart of gettrun_L with the same thickness, Deepen and M201/M304 rules; only
    ''' the quadrant test differs.
    ''' </summary>
    Private Function gettrun_R(ByVal p0 As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Bp As Point3d, ByVal Quadrant As Double, ByRef endCC As Double) As Double
        Dim kx, K, ZG, ZG1 As Double
        Dim z As String
        SM.direction(p0, p1, p2, kx, z)
        ' Quadrants 3 and 4 swap the bend sides here, where gettrun_L swaps for 1 and 2.
        If Quadrant = 3 Or Quadrant = 4 Then
            If z = "左折" Then
                z = "右折"
            Else
                If z = "右折" Then
                    z = "左折"
                End If
            End If
        End If
        Dim deepstr As String
        Dim deepvalue, deepsum As Double
        deepvalue = 0
        For Each line1 As Line In Deepen
            Dim line_stpt = line1.StartPoint
            If SM.Gpt(p1, Bp, line1.StartPoint, line1.EndPoint) = True Then
                deepsum = SM.GETdeep(line1.ColorIndex, deepstr)
                deepvalue = deepsum
            End If
        Next
        K = ((180 - kx) / 2) * (Math.PI / 180)
        If z = "左折" Then
            ZG1 = RMThickness + deepvalue
        End If
        If z = "右折" Then
            ZG1 = (Thickness - RMThickness) - deepvalue
        End If
        ZG = ZG1 / Math.Tan(K)
        If SM.M201 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = ZG
            End If
        End If
        If SM.M304 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = SM.M304bz
            End If
        End If

        If z = "左折" Then
            gettrun_R = 1
        Else
            If z = "右折" Then
                gettrun_R = -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Up-end counterpart of gettrun_L; the swap applies for quadrants 1 and 4.
    ''' </summary>
    Private Function gettrun_U(ByVal p0 As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Bp As Point3d, ByVal Quadrant As Double, ByRef endCC As Double) As Double
        Dim kx, K, ZG, ZG1 As Double
        Dim z As String
        SM.direction(p0, p1, p2, kx, z)
        If Quadrant = 1 Or Quadrant = 4 Then
            If z = "左折" Then
                z = "右折"
            Else
                If z = "右折" Then
                    z = "左折"
                End If
            End If
        End If
        Dim deepstr As String
        Dim deepvalue, deepsum As Double
        deepvalue = 0
        For Each line1 As Line In Deepen
            Dim line_stpt = line1.StartPoint
            If SM.Gpt(p1, Bp, line1.StartPoint, line1.EndPoint) = True Then
                deepsum = SM.GETdeep(line1.ColorIndex, deepstr)
                deepvalue = deepsum
            End If
        Next
        K = ((180 - kx) / 2) * (Math.PI / 180)
        If z = "左折" Then
            ZG1 = RMThickness + deepvalue
        End If
        If z = "右折" Then
            ZG1 = (Thickness - RMThickness) - deepvalue
        End If
        ZG = ZG1 / Math.Tan(K)
        If SM.M201 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = ZG
            End If
        End If
        If SM.M304 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = SM.M304bz
            End If
        End If

        If z = "左折" Then
            gettrun_U = 1
        Else
            If z = "右折" Then
                gettrun_U = -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Lower-end counterpart of gettrun_L; the swap applies for quadrants 2 and 3.
    ''' </summary>
    Private Function gettrun_D(ByVal p0 As Point3d, ByVal p1 As Point3d, ByVal p2 As Point3d, ByVal Bp As Point3d, ByVal Quadrant As Double, ByRef endCC As Double) As Double
        Dim kx, K, ZG, ZG1 As Double
        Dim z As String
        SM.direction(p0, p1, p2, kx, z)
        If Quadrant = 2 Or Quadrant = 3 Then
            If z = "左折" Then
                z = "右折"
            Else
                If z = "右折" Then
                    z = "左折"
                End If
            End If
        End If
        Dim deepstr As String
        Dim deepvalue, deepsum As Double
        deepvalue = 0
        For Each line1 As Line In Deepen
            Dim line_stpt = line1.StartPoint
            If SM.Gpt(p1, Bp, line1.StartPoint, line1.EndPoint) = True Then
                deepsum = SM.GETdeep(line1.ColorIndex, deepstr)
                deepvalue = deepsum
            End If
        Next
        K = ((180 - kx) / 2) * (Math.PI / 180)
        If z = "左折" Then
            ZG1 = RMThickness + deepvalue
        End If
        If z = "右折" Then
            ZG1 = (Thickness - RMThickness) - deepvalue
        End If
        ZG = ZG1 / Math.Tan(K)
        If SM.M201 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = ZG
            End If
        End If

        If SM.M304 = True Then
            If z = "左折" Then
                endCC = -ZG
            End If
            If z = "右折" Then
                endCC = SM.M304bz
            End If
        End If

        If z = "左折" Then
            gettrun_D = 1
        Else
            If z = "右折" Then
                gettrun_D = -1
            End If
        End If
    End Function
    ''' <summary>
    ''' Swaps the two profiles in place: outside1 with outside2 and back1 with back2. It goes
    ''' through typed locals, so each argument must hold a Polyline (or Nothing).
    ''' </summary>
    Private Function correct(ByRef outside1 As Object, ByRef outside2 As Object, ByRef back1 As Object, ByRef back2 As Object)
        Dim polyline_outside1 As Polyline = outside1
        Dim polyline_outside2 As Polyline = outside2
        Dim polyline_back1 As Polyline = back1
        Dim polyline_back2 As Polyline = back2
        outside1 = polyline_outside2
        outside2 = polyline_outside1
        back1 = polyline_back2
        back2 = polyline_back1
    End Function
    ''' <summary>
    ''' TW(0) and TW(1) are the two profiles, each an unordered pair of lines. In each pair, the
    ''' line with colour index 1 becomes the outer line and its partner the back line. An empty
    ''' return means success; any other string is the error text and leaves the ByRef outputs
    ''' untouched.
    ''' </summary>
    Private Function getfaceback(TW As List(Of Tuple(Of Polyline, Polyline)), ByRef outside1 As Polyline, ByRef outside2 As Polyline, ByRef back1 As Polyline, ByRef back2 As Polyline) As String
        Dim polylineTuple1 As Polyline = TW(0).Item1
        Dim polylineTuple2 As Polyline = TW(0).Item2
        Dim polylineTuple1_RP As Polyline = TW(1).Item1
        Dim polylineTuple2_RP As Polyline = TW(1).Item2
        Dim polylineTuple1_CI As Double = polylineTuple1.Color.ColorIndex
        Dim polylineTuple2_CI As Double = polylineTuple2.Color.ColorIndex
        Dim polylineTuple1_RP_CI As Double = polylineTuple1_RP.Color.ColorIndex
        Dim polylineTuple2_RP_CI As Double = polylineTuple2_RP.Color.ColorIndex
        ' This fails when either pair has no line with colour index 1.
        If polylineTuple1_CI <> 1 And polylineTuple2_CI <> 1 Then
            getfaceback = "颜色未正确设置，未识别到材料表面"
            Exit Function
        Else
            If polylineTuple1_RP_CI <> 1 And polylineTuple2_RP_CI <> 1 Then
                getfaceback = "颜色未正确设置，未识别到材料表面"
                Exit Function
            End If
        End If
        ' This rejects only the case where all four lines have index 1; a pair with both lines at
        ' 1 still gets through.
        If polylineTuple1_CI = 1 And polylineTuple2_CI = 1 And polylineTuple1_RP_CI = 1 And polylineTuple2_RP_CI = 1 Then
            getfaceback = "颜色未正确设置，线条都为红色，无法确定表面"
            Exit Function
        End If
        ' More than one block can match, and the last one wins. Example: both lines of TW(0) have
        ' index 1 and only TW(1).Item1 does; the block at 440 runs last, so outside1 =
        ' TW(0).Item2.
        If polylineTuple1_CI = 1 And polylineTuple1_RP_CI = 1 Then
            outside1 = polylineTuple1
            outside2 = polylineTuple1_RP
            back1 = polylineTuple2
            back2 = polylineTuple2_RP
        End If
        If polylineTuple1_CI = 1 And polylineTuple2_RP_CI = 1 Then
            outside1 = polylineTuple1
            outside2 = polylineTuple2_RP
            back1 = polylineTuple2
            back2 = polylineTuple1_RP
        End If
        If polylineTuple2_CI = 1 And polylineTuple1_RP_CI = 1 Then
            outside1 = polylineTuple2
            outside2 = polylineTuple1_RP
            back1 = polylineTuple1
            back2 = polylineTuple2_RP
        End If
        If polylineTuple2_CI = 1 And polylineTuple2_RP_CI = 1 Then
            outside1 = polylineTuple2
            outside2 = polylineTuple2_RP
            back1 = polylineTuple1
            back2 = polylineTuple1_RP
        End If
        getfaceback = ""
    End Function
    ''' <summary>
    ''' Finds the segment of each outer polyline that contains outside_point, using the first match
    ''' only. A horizontal segment sets the poly1 outputs and a vertical segment sets the poly2
    ''' outputs. fan is only ever set to True here, never cleared.
    ''' </summary>
    Private Function getdirection(ByVal outside1 As Polyline, ByVal outside2 As Polyline, ByRef poly1_direction As String, ByRef poly2_direction As String, ByRef outside_point As Point3d, ByRef poly1_length As Double, ByRef poly2_length As Double,
                    ByRef poly1_startpoint As Integer, ByRef poly2_startpoint As Integer, ByRef fan As Boolean)
        For i As Integer = 0 To outside1.NumberOfVertices - 2
            Dim vertex1 As Point3d = outside1.GetPoint3dAt(i)
            Dim vertex2 As Point3d = outside1.GetPoint3dAt(i + 1)
            ' Example: point (10,0) on segment (0,0)-(20,0) is horizontal with rising X, which
            ' gives "正横", length 20 and the start index i.
            If IsPointOnSegment1(outside_point, vertex1, vertex2) Then
                ' On outside1, a vertical match sets fan, meaning the profiles are in the opposite
                ' role order. On outside2, it is a horizontal match that sets fan.
                If Math.Abs(vertex1.X - outside_point.X) < 0.01 And Math.Abs(vertex2.X - outside_point.X) < 0.01 Then
                    If vertex2.Y > vertex1.Y Then
                        poly2_direction = "正竖"
                    End If
                    If vertex2.Y < vertex1.Y Then
                        poly2_direction = "负竖"
                    End If
                    Dim lines As New Line(vertex1, vertex2)
                    poly2_length = lines.Length
                    poly2_startpoint = i
                    fan = True
                End If
                If Math.Abs(vertex1.Y - outside_point.Y) < 0.01 And Math.Abs(vertex2.Y - outside_point.Y) < 0.01 Then
                    If vertex2.X > vertex1.X Then
                        poly1_direction = "正横"
                    End If
                    If vertex2.X < vertex1.X Then
                        poly1_direction = "负横"
                    End If
                    Dim linep As New Line(vertex1, vertex2)
                    poly1_length = linep.Length
                    poly1_startpoint = i
                    Exit For
                End If
                ' The loop stops at the first segment holding the point even if it is neither
                ' horizontal nor vertical within 0.01. In that case no outputs change.
                Exit For
            End If
        Next
        For i As Integer = 0 To outside2.NumberOfVertices - 2
            Dim vertex1 As Point3d = outside2.GetPoint3dAt(i)
            Dim vertex2 As Point3d = outside2.GetPoint3dAt(i + 1)
            If IsPointOnSegment1(outside_point, vertex1, vertex2) Then
                If Math.Abs(vertex1.X - outside_point.X) < 0.01 And Math.Abs(vertex2.X - outside_point.X) < 0.01 Then
                    If vertex2.Y > vertex1.Y Then
                        poly2_direction = "正竖"
                    End If
                    If vertex2.Y < vertex1.Y Then
                        poly2_direction = "负竖"
                    End If
                    Dim lines As New Line(vertex1, vertex2)
                    poly2_length = lines.Length
                    poly2_startpoint = i
                End If
                If Math.Abs(vertex1.Y - outside_point.Y) < 0.01 And Math.Abs(vertex2.Y - outside_point.Y) < 0.01 Then
                    If vertex2.X > vertex1.X Then
                        poly1_direction = "正横"
                    End If
                    If vertex2.X < vertex1.X Then
                        poly1_direction = "负横"
                    End If
                    Dim linep As New Line(vertex1, vertex2)
                    poly1_length = linep.Length
                    poly1_startpoint = i
                    fan = True
                    Exit For
                End If
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Returns the first intersection found between the two profiles. When there is none, z gets
    ''' the message and the result is the default Point3d (the origin). z is not written on success,
    ''' so the caller must clear it beforehand.
    ''' </summary>
    Private Function intersectionPoints(ByVal poly1 As Polyline, ByVal poly2 As Polyline, ByRef z As String) As Point3d
        Dim points As New Point3dCollection
        poly1.IntersectWith(poly2, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero)
        If points.Count = 0 Then
            z = "两个截面未相互。"
        Else
            For Each intersectionPoint As Point3d In points
                intersectionPoints = intersectionPoint
                Exit For
            Next
        End If
    End Function
    ''' <summary>
    ''' Collinearity and range test. The cross-product length equals the segment length times the
    ''' point's distance from the line, so the allowed distance shrinks as the segment gets longer.
    ''' </summary>
    Private Function IsPointOnSegment1(ByVal point As Point3d, ByVal segmentStart As Point3d, ByVal segmentEnd As Point3d) As Boolean
        Dim tolerance As Double = 1 / 1000
        Dim segmentVector As Vector3d = segmentEnd - segmentStart
        Dim pointVector As Vector3d = point - segmentStart
        Dim cross As Vector3d = segmentVector.CrossProduct(pointVector)
        If cross.Length > tolerance Then
            Return False
        End If
        Dim dot As Double = pointVector.DotProduct(segmentVector)
        ' A dot product between 0 and the squared length means the projection falls within the
        ' segment. Example: segment (0,0)-(10,0) and point (5, 0.00005) give cross 0.0005 and dot
        ' 50, so the result is True; point (11,0) gives dot 110, which is over 100, so the result
        ' is False.
        If dot < 0 OrElse dot > segmentVector.Length * segmentVector.Length Then
            Return False
        End If
        Return True
    End Function
End Class
