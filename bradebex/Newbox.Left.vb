' Draws the left-hand view of a box section into a block table record. It picks an outline and its
' paired back outline, passes them to Rightopen.open, and handles the returned entries as lines or
' point collections. Each entry is mirrored into the left view's frame and added to the
' transaction. Line groups are sorted into four parallel lists that share one index per straight
' segment; the first group also goes back through st12, and marker points go to DIMlist. A second
' pass walks the straight segments again, shifts the matching st1422 lines by an offset and draws
' connecting lines, so it relies on those lists being filled first and on the shared flags Aid_H
' and PCLP.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports valrirel.SM_Newbox
Imports valrirel.SM_TB
Imports valrirel.Rightopen
Partial Public Class Newbox
    ''' <summary>
    ''' poly_direction decides which outline pair drives the view; only "正横" and "负横" are handled.
    ''' DIMlist is ByRef and only appended to, and st12 receives four entries from the first result
    ''' group. In the mark -1 branch, cat picks the passes: 1 runs the upper pass only, 2 the lower
    ''' only, 3 both, and 0 neither.
    ''' </summary>
    Private Sub Left(poly_direction As String, AllStpt As AllStpt, Rightopen As Open, TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly_startpoint As Integer, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, st12 As List(Of Line), ByRef DIMlist As List(Of Point3d), cat As Integer)
        Dim polyout As Polyline = TWpoly.outside1
        Dim polyout1 As Polyline = TWpoly.outside2
        Dim polyback As Polyline = TWpoly.back1 '换
        Dim polyback1 As Polyline = TWpoly.back2
        Dim polyout_RP As Polyline = TWpoly_RP.outside1
        Dim polyout_RP1 As Polyline = TWpoly_RP.outside2
        Dim polyback_RP As Polyline = TWpoly_RP.back1 '换
        Dim polyback_RP1 As Polyline = TWpoly_RP.back2
        Dim resultset As New List(Of Object)
        Dim pto As Point3d = polyout.GetPoint3dAt(0)
        Dim ptb As Point3d = polyback.GetPoint3dAt(0)
        Dim polyFIX As Polyline
        Dim polyCH As Polyline
        Dim polyFIXstart As Integer
        If poly_direction = "正横" Then
            polyFIX = polyout_RP
            polyCH = polyback_RP
            ' For "正横" the start index is counted from the far end of the _RP outline. With 10
            ' vertices and poly_startpoint 3 it is 10 - 3 - 2 + 1 = 6.
            polyFIXstart = polyout_RP.NumberOfVertices - poly_startpoint - 2 + 1
        End If
        If poly_direction = "负横" Then
            polyFIX = polyout
            polyCH = polyback
            ' For "负横" the index is one past poly_startpoint, so 3 gives 4. The segment ending at
            ' this vertex is the one tested for direction below.
            polyFIXstart = poly_startpoint + 1
        End If
        ' This block runs only when at least one segment follows the start vertex. The bound comes
        ' from polyout's vertex count whichever outline polyFIX is, and the same count minus 2 is
        ' passed to Rightopen.open as the last index.
        If polyFIXstart <= polyout.NumberOfVertices - 2 Then
            Dim line_general As New Line(polyFIX.GetPoint3dAt(polyFIXstart - 1), polyFIX.GetPoint3dAt(polyFIXstart))
            ' The segment entering the start vertex must have an angle of π, that is, point along
            ' -X. Otherwise both outlines go through RotatePolyline with the same index and π, so
            ' polyFIX and polyCH are treated alike.
            If line_general.Angle <> -Math.PI And line_general.Angle <> Math.PI Then
                polyFIX = RotatePolyline(polyFIX, polyFIXstart, Math.PI)
                polyCH = RotatePolyline(polyCH, polyFIXstart, Math.PI)
            End If
            Dim Lineslist As New List(Of Line)
            ' Rightopen.open fills Lineslist and returns resultset. resultset is read below in
            ' fixed-size groups, so its layout must match geshu.
            resultset = Rightopen.open(polyFIXstart, polyout.NumberOfVertices - 2, polyFIX, polyCH, SM, Lineslist)
            Dim Line_yang As Line
            For Each Line_yang In Lineslist '负横原始
                ' Every point maps into the left view as X = st.X - CC - x and Y = st.Y + y, which
                ' mirrors X. For example, st (100, 50), CC 10 and a point (3, 4) give (87, 54).
                ' The same mapping is used for every entity drawn in this method.
                Dim pt1 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - Line_yang.StartPoint.X, AllStpt.left.st.Y + Line_yang.StartPoint.Y, 0)
                Dim pt2 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - Line_yang.EndPoint.X, AllStpt.left.st.Y + Line_yang.EndPoint.Y, 0)
                Dim acLine_BLOCK As New Line(pt1, pt2)
                inherit(Line_yang, acLine_BLOCK)
                ' Each entity is appended to the owner record before AddNewlyCreatedDBObject
                ' registers it with the transaction. The same two-step order is kept for every
                ' entity drawn here.
                acBlkTblRec.AppendEntity(acLine_BLOCK)
                trans.AddNewlyCreatedDBObject(acLine_BLOCK, True)
            Next
            ' These four lists share one index per straight segment. The st11 lists supply the
            ' third argument of the size-region helpers, and the st1422 lists hold the lines that
            ' get shifted. Only groups that start with a Line add entries.
            Dim st11up As New List(Of Entity)
            Dim st11down As New List(Of Entity)
            Dim st1422up As New List(Of Entity)
            Dim st1422down As New List(Of Entity)
            ' geshu is the group size: 3 entries per group, or 4 when SM.NOpc is set.
            Dim geshu As Integer = 3
            If SM.NOpc Then
                geshu = 4
            End If
            ' um always points at the first entry of a group. The type of that entry picks the
            ' branch: a Line starts a straight group, and a Point3dCollection starts a curved one.
            For um = 0 To resultset.Count - 1 Step geshu
                If TypeOf resultset(um) Is Line Then
                    ' In a three-entry group, entry 0 goes into both st11 lists, entry 1 into
                    ' st1422up and entry 2 into st1422down. This way one index reaches all four
                    ' lists for the segment.
                    If SM.NOpc = False Then
                        Dim line_sect1 As Line = resultset(um)
                        Dim pt1 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect1.StartPoint.X, AllStpt.left.st.Y + line_sect1.StartPoint.Y, 0)
                        Dim pt2 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect1.EndPoint.X, AllStpt.left.st.Y + line_sect1.EndPoint.Y, 0)
                        Dim acLine_BLOCK As New Line(pt1, pt2)
                        inherit(line_sect1, acLine_BLOCK)
                        '上板1
                        Dim line_sect13 As Line = resultset(um + 1)
                        Dim pt13 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect13.StartPoint.X, AllStpt.left.st.Y + line_sect13.StartPoint.Y, 0)
                        Dim pt14 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect13.EndPoint.X, AllStpt.left.st.Y + line_sect13.EndPoint.Y, 0)
                        Dim acLine_BLOCK8 As New Line(pt13, pt14)
                        inherit(line_sect13, acLine_BLOCK8)
                        '上板2
                        Dim line_sect16 As Line = resultset(um + 2)
                        Dim pt15 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect16.StartPoint.X, AllStpt.left.st.Y + line_sect16.StartPoint.Y, 0)
                        Dim pt16 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect16.EndPoint.X, AllStpt.left.st.Y + line_sect16.EndPoint.Y, 0)
                        Dim acLine_BLOCK9 As New Line(pt15, pt16)
                        inherit(line_sect16, acLine_BLOCK9)
                        '指标
                        DIMlist.Add(pt1)
                        'st11
                        st11up.Add(acLine_BLOCK)
                        st11down.Add(acLine_BLOCK)
                        st1422up.Add(acLine_BLOCK8)
                        st1422down.Add(acLine_BLOCK9)
                        acBlkTblRec.AppendEntity(acLine_BLOCK)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK, True)
                        acBlkTblRec.AppendEntity(acLine_BLOCK8)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK8, True)
                        acBlkTblRec.AppendEntity(acLine_BLOCK9)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK9, True)
                        ' The first group is copied to st12 in the same four-slot order, with the
                        ' first line twice. st12 therefore gets four entries when resultset starts
                        ' with a Line group.
                        If um = 0 Then
                            st12.Add(acLine_BLOCK)
                            st12.Add(acLine_BLOCK)
                            st12.Add(acLine_BLOCK8)
                            st12.Add(acLine_BLOCK9)
                        End If
                    End If
                    '不出指标
                    If SM.NOpc Then
                        '下板1
                        Dim line_sect17 As Line = resultset(um)
                        Dim pt17 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect17.StartPoint.X, AllStpt.left.st.Y + line_sect17.StartPoint.Y, 0)
                        Dim pt18 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect17.EndPoint.X, AllStpt.left.st.Y + line_sect17.EndPoint.Y, 0)
                        Dim acLine_BLOCK10 As New Line(pt17, pt18)
                        inherit(line_sect17, acLine_BLOCK10)
                        '下板2
                        Dim line_sect20 As Line = resultset(um + 1)
                        Dim pt19 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect20.StartPoint.X, AllStpt.left.st.Y + line_sect20.StartPoint.Y, 0)
                        Dim pt20 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect20.EndPoint.X, AllStpt.left.st.Y + line_sect20.EndPoint.Y, 0)
                        Dim acLine_BLOCK11 As New Line(pt19, pt20)
                        inherit(line_sect20, acLine_BLOCK11)
                        '下板3
                        Dim line_sect23 As Line = resultset(um + 2)
                        Dim pt21 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect23.StartPoint.X, AllStpt.left.st.Y + line_sect23.StartPoint.Y, 0)
                        Dim pt22 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect23.EndPoint.X, AllStpt.left.st.Y + line_sect23.EndPoint.Y, 0)
                        Dim acLine_BLOCK12 As New Line(pt21, pt22)
                        inherit(line_sect23, acLine_BLOCK12)
                        '指标
                        DIMlist.Add(pt17)
                        '下板4
                        Dim acLine_BLOCK13 As Line
                        ' With a fourth entry, each of the four lists gets its own line: 10 and 11
                        ' for the st11 lists, 12 and 13 for the st1422 lists.
                        If um < resultset.Count - 3 Then '不是最后一个
                            Dim line_sect247 As Line = resultset(um + 3)
                            Dim pt23 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect247.StartPoint.X, AllStpt.left.st.Y + line_sect247.StartPoint.Y, 0)
                            Dim pt24 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect247.EndPoint.X, AllStpt.left.st.Y + line_sect247.EndPoint.Y, 0)
                            acLine_BLOCK13 = New Line(pt23, pt24)
                            inherit(line_sect247, acLine_BLOCK13)
                            st11up.Add(acLine_BLOCK10)
                            st11down.Add(acLine_BLOCK11)
                            st1422up.Add(acLine_BLOCK12)
                            st1422down.Add(acLine_BLOCK13)
                        End If
                        ' With only three entries left, acLine_BLOCK10 fills both st11 slots and
                        ' 11 and 12 fill the st1422 slots, matching the three-entry layout.
                        ' acLine_BLOCK13 stays unset and is not appended.
                        If um = resultset.Count - 3 Then '是最后一个
                            st11up.Add(acLine_BLOCK10)
                            st11down.Add(acLine_BLOCK10)
                            st1422up.Add(acLine_BLOCK11)
                            st1422down.Add(acLine_BLOCK12)
                        End If
                        acBlkTblRec.AppendEntity(acLine_BLOCK10)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK10, True)
                        acBlkTblRec.AppendEntity(acLine_BLOCK11)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK11, True)
                        acBlkTblRec.AppendEntity(acLine_BLOCK12)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK12, True)
                        If um < resultset.Count - 3 Then '不是最后一个
                            acBlkTblRec.AppendEntity(acLine_BLOCK13)
                            trans.AddNewlyCreatedDBObject(acLine_BLOCK13, True)
                        End If

                        ' st12 receives the first group in whichever of the two layouts applies to
                        ' it.
                        If um = 0 And um < resultset.Count - 3 Then
                            st12.Add(acLine_BLOCK10)
                            st12.Add(acLine_BLOCK11)
                            st12.Add(acLine_BLOCK12)
                            st12.Add(acLine_BLOCK13)
                        End If
                        If um = 0 And um = resultset.Count - 3 Then
                            st12.Add(acLine_BLOCK10)
                            st12.Add(acLine_BLOCK10)
                            st12.Add(acLine_BLOCK11)
                            st12.Add(acLine_BLOCK12)
                        End If
                    End If
                End If
                ' In a curved group, entries 0 and 1 are point sets drawn as splines and entry 2
                ' is a line whose start goes to DIMlist. Entry 3 is a line only with SM.NOpc.
                ' Nothing from this group enters the st11 or st1422 lists.
                If TypeOf resultset(um) Is Point3dCollection Then
                    Dim collection As New Point3dCollection '上板1
                    For Each ptt As Point3d In resultset(um)
                        collection.Add(New Point3d(AllStpt.left.st.X - AllStpt.left.CC - ptt.X, AllStpt.left.st.Y + ptt.Y, 0))
                    Next
                    ' The spline is built from the mirrored points and is appended and registered
                    ' inside the Using block, so the database receives it before Dispose runs.
                    Using spline As New Spline(collection, 0, 0.0)
                        spline.Layer = SM.layerName1
                        ' Colour and a continuous linetype are set explicitly only when
                        ' SM.Bylayer1 is false.
                        If SM.Bylayer1 = False Then
                            spline.ColorIndex = SM.acColor_JG
                            spline.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(spline)
                        trans.AddNewlyCreatedDBObject(spline, True)
                    End Using
                    Dim collection22 As New Point3dCollection '上板2
                    For Each ptt22 As Point3d In resultset(um + 1)
                        collection22.Add(New Point3d(AllStpt.left.st.X - AllStpt.left.CC - ptt22.X, AllStpt.left.st.Y + ptt22.Y, 0))
                    Next
                    Using spline As New Spline(collection22, 0, 0.0)
                        spline.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            spline.ColorIndex = SM.acColor_JG
                            spline.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(spline)
                        trans.AddNewlyCreatedDBObject(spline, True)
                    End Using
                    Dim line_sect23 As Line = resultset(um + 2) '上板3
                    Dim pt13 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect23.StartPoint.X, AllStpt.left.st.Y + line_sect23.StartPoint.Y, 0)
                    Dim pt14 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect23.EndPoint.X, AllStpt.left.st.Y + line_sect23.EndPoint.Y, 0)
                    Dim acLine_BLOCK8 As New Line(pt13, pt14)
                    inherit(line_sect23, acLine_BLOCK8)
                    acBlkTblRec.AppendEntity(acLine_BLOCK8)
                    trans.AddNewlyCreatedDBObject(acLine_BLOCK8, True)
                    DIMlist.Add(pt13)
                    '不出指标
                    If SM.NOpc = True Then
                        ' The fourth entry of a curved group exists only with SM.NOpc, which
                        ' matches the step of 4.
                        Dim line_sect247 As Line = resultset(um + 3)
                        Dim pt23 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect247.StartPoint.X, AllStpt.left.st.Y + line_sect247.StartPoint.Y, 0)
                        Dim pt24 As Point3d = New Point3d(AllStpt.left.st.X - AllStpt.left.CC - line_sect247.EndPoint.X, AllStpt.left.st.Y + line_sect247.EndPoint.Y, 0)
                        Dim acLine_BLOCK13 As New Line(pt23, pt24)
                        inherit(line_sect247, acLine_BLOCK13)
                        acBlkTblRec.AppendEntity(acLine_BLOCK13)
                        trans.AddNewlyCreatedDBObject(acLine_BLOCK13, True)
                    End If
                    ' Clearing Aid_H means any curved group turns the size region off unless PCLP
                    ' is set. It also disables the mark 1 branch and lets PCLP zero the offset on
                    ' segments not at x.
                    Aid_H = False
                End If
            Next
#Region "尺寸"
            ' SC is used only for GETctcn, whose result is compared with -1 and 1. Any other value
            ' skips both branches for that segment, but order still advances.
            Dim SC As New valrirel.ROandSM
            ' x is the X of the start vertex on polyFIX, which may have been rotated. Under PCLP,
            ' a segment whose two ends both lie within 0.01 of x counts as vertical at the start.
            Dim x As Double = polyFIX.GetPoint3dAt(polyFIXstart).X
            If Aid_H = True Or PCLP = True Then
                Dim order As Integer = 0
                ' order counts straight segments only. An arc segment (nonzero bulge) is skipped
                ' without advancing it, so the n-th straight segment pairs with entry n of the
                ' lists. For example, segments line, arc, line use entries 0 and 1.
                For i = polyFIXstart To polyFIX.NumberOfVertices - 2
                    ' The offset starts at Thickness on every segment. It is not reset between the
                    ' upper and lower passes; under PCLP each pass sets 0 on a non-aligned segment
                    ' while Aid_H is cleared.
                    Dim d_offset = Thickness
                    Dim ptt As Point3d = polyFIX.GetPoint3dAt(i)
                    Dim ptt1 As Point3d = polyFIX.GetPoint3dAt(i + 1)
                    If polyFIX.GetBulgeAt(i) = 0 Then
                        Dim mark As Integer = SC.GETctcn(polyFIX, polyCH, 3, i)
                        ' The original end points are captured before any shift, so each later
                        ' assignment rebuilds from them. When both branches move the same line,
                        ' the last assignment wins rather than the shifts adding up.
                        Dim pt3 As Point3d = CType(st1422up(order), Line).StartPoint
                        Dim pt4 As Point3d = CType(st1422up(order), Line).EndPoint
                        Dim pt5 As Point3d = CType(st1422down(order), Line).StartPoint
                        Dim pt6 As Point3d = CType(st1422down(order), Line).EndPoint
                        ' This branch runs for mark -1, or for any segment when a DT type flag is
                        ' set. With mark 1 and Aid_H both true, both branches can run on the same
                        ' segment.
                        If mark = -1 Or Rightopen.DT.DT1type = True Or Rightopen.DT.DT2type = True Then
                            ' The upper pass needs cat other than 0 and 2. With cat 1 or 3 the
                            ' outer test always passes; any other cat value needs Angle1 off π/2
                            ' or DT1type.
                            If Rightopen.DT.Angle1 <> Math.PI / 2 Or Rightopen.DT.DT1type = True Or cat = 1 Or cat = 3 Then
                                If cat <> 2 And cat <> 0 Then
                                    If PCLP = True Then
                                        If (Abs(ptt.X - x) < 0.01 And Abs(ptt1.X - x) < 0.01) Then
                                            ' A vertical segment at x gets an offset of minus
                                            ' up.CC, so the Y - d_offset shift moves the line up
                                            ' by CC. With CC 5, Y 20 becomes 25.
                                            d_offset = -AllStpt.up.CC
                                        Else
                                            If Aid_H = False Then
                                                d_offset = 0
                                            End If
                                        End If
                                    End If
                                    ' Here the upper line moves down by d_offset; with Thickness
                                    ' 2, Y 20 becomes 18. When Angle1 is π/2 the line keeps its
                                    ' place.
                                    If Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                        CType(st1422up(order), Line).StartPoint = New Point3d(pt3.X, pt3.Y - d_offset, 0)
                                        CType(st1422up(order), Line).EndPoint = New Point3d(pt4.X, pt4.Y - d_offset, 0)
                                    End If
                                    ' The start-side helper needs a previous entry, so it is
                                    ' skipped for the first straight segment. Its lines are drawn
                                    ' only when DT1type is false and Angle1 is off π/2, although
                                    ' the helper is still called otherwise.
                                    If i > polyFIXstart And order > 0 Then
                                        Dim collection As List(Of Line) = leftst_CT_UP(st1422up(order), st1422up(order - 1), CType(st11up(order - 1), Line), d_offset)
                                        If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                            For Each acLine As Line In collection
                                                acLine.Layer = SM.layerName1
                                                acLine.ColorIndex = SM.acColor_JG
                                                acBlkTblRec.AppendEntity(acLine)
                                                trans.AddNewlyCreatedDBObject(acLine, True)
                                            Next
                                        End If
                                    End If
                                    If i <= polyFIX.NumberOfVertices - 2 Then
                                        ' On the last segment (i = NumberOfVertices - 2) there is
                                        ' no next entry, so a new default Line is passed as the
                                        ' neighbour.
                                        Dim collection2 As List(Of Line) = leften_CT_UP(st1422up(order), If(i < polyFIX.NumberOfVertices - 2, st1422up(order + 1), New Line), st11up(order), d_offset)
                                        If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                            For Each acLine As Line In collection2
                                                acLine.Layer = SM.layerName1
                                                acLine.ColorIndex = SM.acColor_JG
                                                acBlkTblRec.AppendEntity(acLine)
                                                trans.AddNewlyCreatedDBObject(acLine, True)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                            ' The lower pass follows the upper one for the lower side. It needs
                            ' cat other than 0 and 1 and uses Angle2, DT2type and lower.CC.
                            If Rightopen.DT.Angle2 <> Math.PI / 2 Or Rightopen.DT.DT2type = True Or cat = 2 Or cat = 3 Then
                                If cat <> 1 And cat <> 0 Then
                                    If PCLP = True Then
                                        If (Abs(ptt.X - x) < 0.01 And Abs(ptt1.X - x) < 0.01) Then
                                            d_offset = -AllStpt.lower.CC
                                        Else
                                            If Aid_H = False Then
                                                d_offset = 0
                                            End If
                                        End If
                                    End If
                                    If Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                        ' The lower line moves up by d_offset, opposite to the
                                        ' upper line. Under PCLP on a vertical segment, d_offset
                                        ' of -lower.CC moves it down instead.
                                        CType(st1422down(order), Line).StartPoint = New Point3d(pt5.X, pt5.Y + d_offset, 0)
                                        CType(st1422down(order), Line).EndPoint = New Point3d(pt6.X, pt6.Y + d_offset, 0)
                                    End If
                                    If i > polyFIXstart And order > 0 Then
                                        Dim collection As List(Of Line) = leftst_CT_Lower(st1422down(order), st1422down(order - 1), CType(st11down(order - 1), Line), d_offset)
                                        If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                            For Each acLine As Line In collection
                                                acLine.Layer = SM.layerName1
                                                acLine.ColorIndex = SM.acColor_JG
                                                acBlkTblRec.AppendEntity(acLine)
                                                trans.AddNewlyCreatedDBObject(acLine, True)
                                            Next
                                        End If
                                    End If
                                    If i <= polyFIX.NumberOfVertices - 2 Then
                                        Dim collection2 As List(Of Line) = leften_CT_Lower(st1422down(order), If(i < polyFIX.NumberOfVertices - 2, st1422down(order + 1), New Line), st11down(order), d_offset)
                                        If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                            For Each acLine As Line In collection2
                                                acLine.Layer = SM.layerName1
                                                acLine.ColorIndex = SM.acColor_JG
                                                acBlkTblRec.AppendEntity(acLine)
                                                trans.AddNewlyCreatedDBObject(acLine, True)
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ' With mark 1 and Aid_H set, lines shift the opposite way to the mark -1
                        ' branch: upper lines go up and lower lines go down. cat is not consulted
                        ' here, and once the angle and DT test passes, the CPT helpers' lines are
                        ' always drawn.
                        If mark = 1 And Aid_H = True Then
                            If Rightopen.DT.Angle1 <> Math.PI / 2 And Rightopen.DT.DT1type = False Then
                                CType(st1422up(order), Line).StartPoint = New Point3d(pt3.X, pt3.Y + d_offset, 0)
                                CType(st1422up(order), Line).EndPoint = New Point3d(pt4.X, pt4.Y + d_offset, 0)
                                If i > polyFIXstart And order > 0 Then
                                    Dim collection As List(Of Line) = leftst_CPT_UP(st1422up(order), st1422up(order - 1), CType(st11up(order - 1), Line), d_offset)
                                    For Each acLine As Line In collection
                                        acLine.Layer = SM.layerName1
                                        acLine.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acLine)
                                        trans.AddNewlyCreatedDBObject(acLine, True)
                                    Next
                                End If
                                If i <= polyFIX.NumberOfVertices - 2 Then
                                    Dim collection2 As List(Of Line) = leften_CPT_UP(st1422up(order), If(i < polyFIX.NumberOfVertices - 2, st1422up(order + 1), New Line), st11up(order), d_offset)
                                    For Each acLine As Line In collection2
                                        acLine.Layer = SM.layerName1
                                        acLine.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acLine)
                                        trans.AddNewlyCreatedDBObject(acLine, True)
                                    Next
                                End If
                            End If
                            If Rightopen.DT.Angle2 <> Math.PI / 2 And Rightopen.DT.DT2type = False Then
                                ' pt5 and pt6 are the unshifted points, so this overrides any
                                ' lower shift made earlier for the same segment.
                                CType(st1422down(order), Line).StartPoint = New Point3d(pt5.X, pt5.Y - d_offset, 0)
                                CType(st1422down(order), Line).EndPoint = New Point3d(pt6.X, pt6.Y - d_offset, 0)
                                If i > polyFIXstart And order > 0 Then
                                    ' The lower side also calls the _UP variants of the CPT
                                    ' helpers, passing the st1422down and st11down entries.
                                    Dim collection As List(Of Line) = leftst_CPT_UP(st1422down(order), st1422down(order - 1), CType(st11down(order - 1), Line), d_offset)
                                    For Each acLine As Line In collection
                                        acLine.Layer = SM.layerName1
                                        acLine.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acLine)
                                        trans.AddNewlyCreatedDBObject(acLine, True)
                                    Next
                                End If
                                If i <= polyFIX.NumberOfVertices - 2 Then
                                    Dim collection2 As List(Of Line) = leften_CPT_UP(st1422down(order), If(i < polyFIX.NumberOfVertices - 2, st1422down(order + 1), New Line), st11down(order), d_offset)
                                    For Each acLine As Line In collection2
                                        acLine.Layer = SM.layerName1
                                        acLine.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acLine)
                                        trans.AddNewlyCreatedDBObject(acLine, True)
                                    Next
                                End If
                            End If
                        End If
                        order += 1
                    End If
                Next
            End If
#End Region
        End If
    End Sub

End Class
