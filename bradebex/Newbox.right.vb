' Draws the right-hand view of a box outline into a block table record, inside the caller's
' transaction. It picks the outer and back polylines from the forward or the `_RP` set, based on
' the direction text. It then turns them so the segment into the start vertex lies along the X
' axis, and asks `Rightopen.open` for the view's geometry in local coordinates. Every returned
' line, spline and point is moved by the right view's origin plus its `CC` offset before it is
' added to the drawing, and dimension points and the first group's lines are handed back to the
' caller. A second pass over the straight polyline segments then moves the already drawn inner
' lines by a thickness and adds corner lines. This pass reads and writes the class fields `SM`,
' `Aid_H`, `PCLP` and `Thickness`, and `Aid_H` can be cleared by the first pass before the second
' reads it.
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.CallType
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime
Imports CAD3dSolidsLibrary
Imports TArx
Imports valrirel
Partial Public Class Newbox

    ''' <summary>
    ''' Appends to `st12` and `DIMlist` without clearing them. `cat` decides which sides the
    ''' thickness pass may adjust in its first branch: 0 neither, 1 upper only, 2 lower only, 3
    ''' both; any other value depends on the `DT` angles and flags.
    ''' </summary>
    Private Sub right(poly_direction As String, AllStpt As AllStpt, Rightopen As Open, TWpoly As TWpoly, TWpoly_RP As TWpoly, poly_startpoint As Integer, acBlkTblRec As BlockTableRecord, trans As Transaction, ByRef st12 As List(Of Line), ByRef DIMlist As List(Of Point3d), cat As Integer)
        Dim outside1 As Polyline = TWpoly.outside1
        Dim outside2 As Polyline = TWpoly.outside2
        Dim back1 As Polyline = TWpoly.back1
        Dim back2 As Polyline = TWpoly.back2

        Dim outside1_RP As Polyline = TWpoly_RP.outside1
        Dim outside2_RP As Polyline = TWpoly_RP.outside2
        Dim back1_RP As Polyline = TWpoly_RP.back1
        Dim back2_RP As Polyline = TWpoly_RP.back2

        Dim Poly_R_T As Polyline
        Dim Poly_R_B As Polyline
        Dim Poly_R_Sp As Integer

        Dim STList_R As New List(Of Object)

        ' The direction text is compared exactly, so only these two literal values select a
        ' polyline set and a start index.
        If poly_direction = "正横" Then
            Poly_R_T = outside1
            Poly_R_B = back1
            ' The start moves one vertex past `poly_startpoint`, so the segment from `Sp - 1` to
            ' `Sp` is the one whose angle is tested below. For example, `poly_startpoint` 1 gives
            ' `Sp` 2.
            Poly_R_Sp = poly_startpoint + 1
        End If

        If poly_direction = "负横" Then
            Poly_R_T = outside1_RP
            Poly_R_B = back1_RP
            ' Mirrors the start index for the `_RP` polylines as count minus `poly_startpoint`
            ' minus 1. With 6 vertices and `poly_startpoint` 1, this gives 6 - 1 - 2 + 1 = 4.
            Poly_R_Sp = outside1_RP.NumberOfVertices - poly_startpoint - 2 + 1
        End If

        ' Continues only when at least one segment, `Sp` to `Sp + 1`, exists after the start
        ' vertex. The vertex count is read from `outside1` in both directions.
        If Poly_R_Sp <= outside1.NumberOfVertices - 2 Then
            ' Adjust sub line.
            Dim Angle As Double = (New Line(Poly_R_T.GetPoint3dAt(Poly_R_Sp - 1), Poly_R_T.GetPoint3dAt(Poly_R_Sp))).Angle
            If Angle <> 0.0 Then
                ' Both polylines get the same index and target angle, so the outer and back
                ' outlines stay aligned with each other before `open` reads them.
                Poly_R_T = Me.RotatePolyline(Poly_R_T, Poly_R_Sp, 0.0)
                Poly_R_B = Me.RotatePolyline(Poly_R_B, Poly_R_Sp, 0.0)
            End If

            ' Reused later: here it is the start index of each group in `STList_R`, and in the
            ' second pass it is the index into the four per-segment lists.
            Dim RBox As Integer

            Dim Drawchoose As List(Of Line) = New List(Of Line)
            ' `open` covers vertices `Sp` through the last segment start. It returns a flat list
            ' of groups, each opening with a `Line` or a `Point3dCollection`, and it fills
            ' `Drawchoose` with extra lines to draw as they are.
            STList_R = Rightopen.open(Poly_R_Sp, outside1.NumberOfVertices - 2, Poly_R_T, Poly_R_B, SM, Drawchoose)

            Dim R_T_st As Line
            Dim R_T_1 As Line
            Dim R_B_st As Line

            For Each disL As Line In Drawchoose

                ' Local points become drawing points by adding `right.st.X + right.CC` to X and
                ' `right.st.Y` to Y, with Z forced to 0. With st (100, 50) and CC 20, a local (5,
                ' 3) lands at (125, 53, 0).
                Dim st1 As Point3d = New Point3d(AllStpt.right.st.X + AllStpt.right.CC + disL.StartPoint.X, AllStpt.right.st.Y + disL.StartPoint.Y, 0)
                Dim ed1 As Point3d = New Point3d(AllStpt.right.st.X + AllStpt.right.CC + disL.EndPoint.X, AllStpt.right.st.Y + disL.EndPoint.Y, 0)
                Dim Transline As Line = New Line(st1, ed1)
                inherit(disL, Transline)
                ' Appending to the record and then registering with the transaction puts the new
                ' line into the database. The transaction then commits it, or discards it on
                ' abort.
                acBlkTblRec.AppendEntity(Transline)
                trans.AddNewlyCreatedDBObject(Transline, True)
            Next

            ' Four parallel lists with one entry per straight group. Entry k of each refers to the
            ' same segment, which the thickness pass relies on when it indexes them all with
            ' `RBox`.
            Dim StList_R_T1 As List(Of Entity) = New List(Of Entity)
            Dim STList_R_T2 As List(Of Entity) = New List(Of Entity)
            Dim StList_R_B1 As List(Of Entity) = New List(Of Entity)
            Dim StList_R_B2 As List(Of Entity) = New List(Of Entity)
            Dim RBox_base As Integer

            'Step 3 draw inside sub line
            If SM.NOpc = False Then
                ' Group size in `STList_R`: three items without `NOpc`, four with it. A different
                ' layout from `open` would misalign every later group.
                RBox_base = 3
            Else : RBox_base = 4
            End If

            ' Visits only the first item of each group. Its type decides whether the group is
            ' handled as straight lines or as an arc.
            For RBox = 0 To STList_R.Count - 1 Step RBox_base

                If TypeOf STList_R(RBox) Is Line Then

                    If Not SM.NOpc Then

                        ' Three-line group: a top line, then two lines that go to the upper and
                        ' the lower adjustable lists.
                        R_T_st = STList_R(RBox)

                        Dim ListLine_R_T_st As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.StartPoint.X, AllStpt.right.st.Y + R_T_st.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.EndPoint.X, AllStpt.right.st.Y + R_T_st.EndPoint.Y, 0))
                        inherit(R_T_st, ListLine_R_T_st)

                        R_T_1 = STList_R(RBox + 1)

                        Dim ListLine_R_T_1 As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_1.StartPoint.X, AllStpt.right.st.Y + R_T_1.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_1.EndPoint.X, AllStpt.right.st.Y + R_T_1.EndPoint.Y, 0))
                        inherit(R_T_1, ListLine_R_T_1)

                        Dim R_T_2 As Line = STList_R(RBox + 2)

                        Dim ListLine_R_T_2 As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_2.StartPoint.X, AllStpt.right.st.Y + R_T_2.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_2.EndPoint.X, AllStpt.right.st.Y + R_T_2.EndPoint.Y, 0))
                        inherit(R_T_2, ListLine_R_T_2)

                        ' Each group contributes one dimension point, the translated start of its
                        ' first line.
                        DIMlist.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.StartPoint.X, AllStpt.right.st.Y + R_T_st.StartPoint.Y, 0))
                        StList_R_T1.Add(ListLine_R_T_st)
                        ' The top line fills both T slots so a three-line group uses the same
                        ' four-slot layout as a four-line group.
                        STList_R_T2.Add(ListLine_R_T_st)
                        StList_R_B1.Add(ListLine_R_T_1)
                        StList_R_B2.Add(ListLine_R_T_2)

                        acBlkTblRec.AppendEntity(ListLine_R_T_st)
                        trans.AddNewlyCreatedDBObject(ListLine_R_T_st, True)

                        acBlkTblRec.AppendEntity(ListLine_R_T_1)
                        trans.AddNewlyCreatedDBObject(ListLine_R_T_1, True)

                        acBlkTblRec.AppendEntity(ListLine_R_T_2)
                        trans.AddNewlyCreatedDBObject(ListLine_R_T_2, True)

                        ' Only the first group is reported through `st12`, always as four lines.
                        ' Here the top line is repeated to fill the second slot.
                        If RBox = 0 Then
                            st12.Add(ListLine_R_T_st)
                            st12.Add(ListLine_R_T_st)
                            st12.Add(ListLine_R_T_1)
                            st12.Add(ListLine_R_T_2)
                        End If

                    End If

                    If SM.NOpc Then

                        ' Four-line group: the top line, a second top line, then the upper and
                        ' lower adjustable lines.
                        R_T_st = STList_R(RBox)

                        Dim ListLine_R_T_st As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.StartPoint.X, AllStpt.right.st.Y + R_T_st.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.EndPoint.X, AllStpt.right.st.Y + R_T_st.EndPoint.Y, 0))
                        inherit(R_T_st, ListLine_R_T_st)


                        R_B_st = STList_R(RBox + 1)

                        Dim ListLine_R_B_st As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_st.StartPoint.X, AllStpt.right.st.Y + R_B_st.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_st.EndPoint.X, AllStpt.right.st.Y + R_B_st.EndPoint.Y, 0))
                        inherit(R_B_st, ListLine_R_B_st)


                        Dim R_B_1 As Line = STList_R(RBox + 2)

                        Dim ListLine_R_B_1 As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_1.StartPoint.X, AllStpt.right.st.Y + R_B_1.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_1.EndPoint.X, AllStpt.right.st.Y + R_B_1.EndPoint.Y, 0))
                        inherit(R_B_1, ListLine_R_B_1)

                        DIMlist.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_T_st.StartPoint.X, AllStpt.right.st.Y + R_T_st.StartPoint.Y, 0))

                        Dim ListLine_R_B_2 As Line
                        Dim R_B_2 As Line
                        ' The last group may hold only three items. With `Count` 7, groups start
                        ' at 0 and 4; at 4, `Count - 3` is 4, so no fourth line is read, and that
                        ' group is stored like a three-line group below.
                        If RBox < STList_R.Count - 3 Then
                            R_B_2 = STList_R(RBox + 3)

                            ListLine_R_B_2 = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_2.StartPoint.X, AllStpt.right.st.Y + R_B_2.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + R_B_2.EndPoint.X, AllStpt.right.st.Y + R_B_2.EndPoint.Y, 0))
                            inherit(R_B_2, ListLine_R_B_2)

                        End If

                        If RBox < STList_R.Count - 3 Then
                            StList_R_T1.Add(ListLine_R_T_st)
                            STList_R_T2.Add(ListLine_R_B_st)
                            StList_R_B1.Add(ListLine_R_B_1)
                            StList_R_B2.Add(ListLine_R_B_2)

                        End If
                        ' For a short last group, the top line fills both T slots, and the second
                        ' and third lines become the upper and lower adjustable lines.
                        If RBox = STList_R.Count - 3 Then
                            StList_R_T1.Add(ListLine_R_T_st)
                            STList_R_T2.Add(ListLine_R_T_st)
                            StList_R_B1.Add(ListLine_R_B_st)
                            StList_R_B2.Add(ListLine_R_B_1)

                        End If

                        acBlkTblRec.AppendEntity(ListLine_R_T_st)
                        trans.AddNewlyCreatedDBObject(ListLine_R_T_st, True)

                        acBlkTblRec.AppendEntity(ListLine_R_B_st)
                        trans.AddNewlyCreatedDBObject(ListLine_R_B_st, True)

                        acBlkTblRec.AppendEntity(ListLine_R_B_1)
                        trans.AddNewlyCreatedDBObject(ListLine_R_B_1, True)


                        ' The fourth line exists only when the group had four items, so it is
                        ' drawn only then.
                        If RBox < STList_R.Count - 3 Then
                            acBlkTblRec.AppendEntity(ListLine_R_B_2)
                            trans.AddNewlyCreatedDBObject(ListLine_R_B_2, True)
                        End If

                        ' Both `st12` forms put four lines in the same slot order as the
                        ' three-line case, so the caller can read them by position.
                        If RBox = 0 And RBox < STList_R.Count - 3 Then
                            st12.Add(ListLine_R_T_st)
                            st12.Add(ListLine_R_B_st)
                            st12.Add(ListLine_R_B_1)
                            st12.Add(ListLine_R_B_2)
                        End If
                        If RBox = 0 And RBox = STList_R.Count - 3 Then
                            st12.Add(ListLine_R_T_st)
                            st12.Add(ListLine_R_T_st)
                            st12.Add(ListLine_R_B_st)
                            st12.Add(ListLine_R_B_1)
                        End If


                    End If

                End If


                ''''''''''''''''''''''''
                'Arcpolyline

                If TypeOf STList_R(RBox) Is Point3dCollection Then
                    ' Arc group: the first two items are point sets drawn as splines, and the
                    ' third, plus the fourth with `NOpc`, are lines. None of them go into the four
                    ' per-segment lists.
                    Dim p3dc As New Point3dCollection

                    For Each p As Point3d In STList_R(RBox)
                        p3dc.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + p.X, AllStpt.right.st.Y + p.Y, 0))
                    Next
                    ' The translated points are passed as fit points. The `Using` block disposes
                    ' the managed wrapper once the transaction has taken the spline.
                    Using spline As New Spline(p3dc, 0, 0)

                        spline.Layer = SM.layerName1
                        ' With `Bylayer1` set, the spline keeps the color and linetype of
                        ' `layerName1`. Otherwise it gets a fixed color and a continuous linetype.
                        If Not SM.Bylayer1 Then
                            spline.ColorIndex = SM.acColor_JG
                            spline.Linetype = "Continuous"
                        End If

                        acBlkTblRec.AppendEntity(spline)
                        trans.AddNewlyCreatedDBObject(spline, True)

                    End Using
                    Dim p3dc1 As New Point3dCollection
                    For Each p As Point3d In STList_R(RBox + 1)
                        p3dc1.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + p.X, AllStpt.right.st.Y + p.Y, 0))
                    Next
                    Using spline As New Spline(p3dc1, 0, 0)

                        spline.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            spline.ColorIndex = SM.acColor_JG
                            spline.Linetype = "Continuous"
                        End If

                        acBlkTblRec.AppendEntity(spline)
                        trans.AddNewlyCreatedDBObject(spline, True)

                    End Using

                    Dim Rbox3 As Line = STList_R(RBox + 2)
                    Dim ListRbox3 As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + Rbox3.StartPoint.X, AllStpt.right.st.Y + Rbox3.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + Rbox3.EndPoint.X, AllStpt.right.st.Y + Rbox3.EndPoint.Y, 0))
                    inherit(Rbox3, ListRbox3)
                    ' For arc groups, the dimension point comes from the third item, the first
                    ' straight line of the group.
                    DIMlist.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + Rbox3.StartPoint.X, AllStpt.right.st.Y + Rbox3.StartPoint.Y, 0))
                    acBlkTblRec.AppendEntity(ListRbox3)
                    trans.AddNewlyCreatedDBObject(ListRbox3, True)

                    If SM.NOpc Then
                        Dim Rbox4 As Line = STList_R(RBox + 3)
                        Dim ListRbox4 As Line = New Line(New Point3d(AllStpt.right.st.X + AllStpt.right.CC + Rbox4.StartPoint.X, AllStpt.right.st.Y + Rbox4.StartPoint.Y, 0), New Point3d(AllStpt.right.st.X + AllStpt.right.CC + Rbox4.EndPoint.X, AllStpt.right.st.Y + Rbox4.EndPoint.Y, 0))
                        inherit(Rbox4, ListRbox4)

                        acBlkTblRec.AppendEntity(ListRbox4)
                        trans.AddNewlyCreatedDBObject(ListRbox4, True)
                    End If

                    ' Any arc group clears `Aid_H`. The thickness pass then runs only when `PCLP`
                    ' is set, and its `pdr = 1` branch is skipped.
                    Aid_H = False

                End If

            Next
            ' Baseline:    Outside.
            'Adjust sub       CT/CPT
            'Draw line
            Dim R_Fun As ROandSM = New ROandSM

            Dim X1 As Double
            ' X of the start vertex after any rotation. It is used to spot segments lying on the
            ' start's vertical line.
            X1 = Poly_R_T.GetPoint3dAt(Poly_R_Sp).X

            If Aid_H = True Or PCLP = True Then
                ' Counts straight segments only, so it tracks the entries of the four lists rather
                ' than the polyline vertex index.
                RBox = 0
                For i = Poly_R_Sp To Poly_R_T.NumberOfVertices - 2
                    Dim R_T As Point3d = Poly_R_T.GetPoint3dAt(i)
                    Dim R_T_Last As Point3d = Poly_R_T.GetPoint3dAt(i + 1)
                    ' Each segment starts from the class thickness, though the branches below may
                    ' overwrite it within the same segment.
                    Dim Thi1 As Double = Thickness
                    ' Arc segments (non-zero bulge) get no thickness move and do not advance
                    ' `RBox`.
                    If Poly_R_T.GetBulgeAt(i) = 0 Then
                        ' Only the results -1 and 1 pick a branch below; any other value leaves
                        ' this segment's lines as drawn.
                        Dim pdr As Integer = R_Fun.GETctcn(Poly_R_T, Poly_R_B, 4, i)
                        ' Captured before any move. Every shift below is computed from these
                        ' values, so a later shift in the same segment replaces an earlier one
                        ' instead of adding to it.
                        Dim List_R_B1_st As Point3d = CType(StList_R_B1.Item(RBox), Line).StartPoint
                        Dim List_R_B1_ed As Point3d = CType(StList_R_B1.Item(RBox), Line).EndPoint
                        Dim List_R_B2_st As Point3d = CType(StList_R_B2.Item(RBox), Line).StartPoint
                        Dim List_R_B2_ed As Point3d = CType(StList_R_B2.Item(RBox), Line).EndPoint
                        ' This branch can run together with the `pdr = 1` branch when `pdr` is 1
                        ' and a `DT` type flag is set.
                        If pdr = -1 Or Rightopen.DT.DT1type = True Or Rightopen.DT.DT2type = True Then
                            ' cat 1 and 3 always pass, cat 0 and 2 never do, and other values pass
                            ' only if `Angle1` is not a right angle or `DT1type` is set.
                            If (Rightopen.DT.Angle1 <> PI / 2 Or Rightopen.DT.DT1type = True Or cat = 1 Or cat = 3) And cat <> 2 And cat <> 0 Then
                                '                        Adjust
                                If PCLP = True Then
                                    ' A segment counts as vertical at the start X when both of its
                                    ' ends are within 0.01 of `X1`. It then takes the negative
                                    ' upper `CC` offset as its thickness.
                                    If Abs(R_T.X - X1) < 0.01 And Abs(R_T_Last.X - X1) < 0.01 Then
                                        Thi1 = -AllStpt.up.CC
                                    Else
                                        If Aid_H = False Then
                                            Thi1 = 0
                                        End If
                                    End If
                                End If

                                If Rightopen.DT.Angle1 <> PI / 2 Then
                                    ' Moves the upper line down by `Thi1`, and these lines are
                                    ' already in the drawing. With `Thickness` 2, a line at Y 10
                                    ' moves to 8; with `PCLP`, a vertical segment and `up.CC` 5,
                                    ' it moves to 15.
                                    CType(StList_R_B1.Item(RBox), Line).StartPoint = New Point3d(List_R_B1_st.X, List_R_B1_st.Y - Thi1, 0)
                                    CType(StList_R_B1.Item(RBox), Line).EndPoint = New Point3d(List_R_B1_ed.X, List_R_B1_ed.Y - Thi1, 0)
                                End If

                                If i > Poly_R_Sp And RBox > 0 Then
                                    ' Corner lines toward the previous segment are made only after
                                    ' the first segment, and only when a previous straight one
                                    ' (RBox > 0) is there.
                                    Dim leftoen_DT_list As List(Of Line) = leftst_CT_UP(CType(StList_R_B1.Item(RBox), Line), CType(StList_R_B1.Item(RBox - 1), Line), CType(StList_R_T1.Item(RBox - 1), Line), Thi1)
                                    ' The corner lines are always computed here, but they are
                                    ' added only when `DT1type` is off and `Angle1` is not a right
                                    ' angle.
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> PI / 2 Then
                                        For Each l As Line In leftoen_DT_list
                                            l.Layer = SM.layerName1
                                            l.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(l)
                                            trans.AddNewlyCreatedDBObject(l, True)
                                        Next
                                    End If
                                End If
                                If i <= Poly_R_T.NumberOfVertices - 2 Then
                                    ' On the last segment there is no next upper line, so an empty
                                    ' `Line` is passed in its place.
                                    Dim rightoen_DT_list As List(Of Line) = leften_CT_UP(CType(StList_R_B1.Item(RBox), Line), If(i < Poly_R_T.NumberOfVertices - 2, CType(StList_R_B1.Item(RBox + 1), Line), New Line), CType(StList_R_T1.Item(RBox), Line), Thi1)
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> PI / 2 Then
                                        For Each l As Line In rightoen_DT_list
                                            l.Layer = SM.layerName1
                                            l.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(l)
                                            trans.AddNewlyCreatedDBObject(l, True)
                                        Next
                                    End If

                                End If
                            End If

                            ' Thi1 is not reset after the upper block. If that block ran, the
                            ' lower block starts from its value, which is 0 or -up.CC, instead of
                            ' Thickness. The PCLP check below replaces it for a vertical segment,
                            ' and with 0 elsewhere while Aid_H is cleared.
                            If (Rightopen.DT.Angle2 <> PI / 2 Or Rightopen.DT.DT2type = True Or cat = 2 Or cat = 3) And cat <> 1 And cat <> 0 Then
                                'Adjust Line

                                If PCLP = True Then
                                    If Abs(R_T.X - X1) < 0.01 And Abs(R_T_Last.X - X1) < 0.01 Then
                                        ' Same vertical test as the upper side, using the lower
                                        ' view's `CC` offset.
                                        Thi1 = -AllStpt.lower.CC
                                    Else
                                        If Aid_H = False Then
                                            Thi1 = 0
                                        End If
                                    End If
                                End If

                                If Rightopen.DT.Angle2 <> PI / 2 Then
                                    ' The lower line moves the opposite way to the upper one, up
                                    ' by `Thi1`. With `Thi1` 2, Y 10 becomes 12.
                                    CType(StList_R_B2.Item(RBox), Line).StartPoint = New Point3d(List_R_B2_st.X, List_R_B2_st.Y + Thi1, 0)
                                    CType(StList_R_B2.Item(RBox), Line).EndPoint = New Point3d(List_R_B2_ed.X, List_R_B2_ed.Y + Thi1, 0)

                                End If

                                If i > Poly_R_Sp And RBox > 0 Then
                                    Dim leftoen_DT_list As List(Of Line) = leftst_CT_Lower(CType(StList_R_B2.Item(RBox), Line), CType(StList_R_B2.Item(RBox - 1), Line), CType(STList_R_T2.Item(RBox - 1), Line), Thi1)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> PI / 2 Then
                                        For Each l As Line In leftoen_DT_list
                                            l.Layer = SM.layerName1
                                            l.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(l)
                                            trans.AddNewlyCreatedDBObject(l, True)
                                        Next
                                    End If
                                End If

                                If i <= Poly_R_T.NumberOfVertices - 2 Then
                                    Dim rightoen_DT_list As List(Of Line) = leften_CT_Lower(CType(StList_R_B2.Item(RBox), Line), If(i < Poly_R_T.NumberOfVertices - 2, CType(StList_R_B2.Item(RBox + 1), Line), New Line), CType(STList_R_T2.Item(RBox), Line), Thi1)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> PI / 2 Then
                                        For Each l As Line In rightoen_DT_list
                                            l.Layer = SM.layerName1
                                            l.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(l)
                                            trans.AddNewlyCreatedDBObject(l, True)
                                        Next
                                    End If
                                End If

                            End If

                        End If


                        ' Second branch, used only while no arc group cleared `Aid_H`. It moves
                        ' each side the opposite way to the first branch.
                        If pdr = 1 And Aid_H = True Then
                            If Rightopen.DT.Angle1 <> PI / 2 And Rightopen.DT.DT1type = False Then
                                'Adjust

                                If Rightopen.DT.Angle1 <> PI / 2 Then
                                    ' Upper line moves up by `Thi1` here, the reverse of the first
                                    ' branch. With `Thi1` 2, Y 10 becomes 12.
                                    CType(StList_R_B1.Item(RBox), Line).StartPoint = New Point3d(List_R_B1_st.X, List_R_B1_st.Y + Thi1, 0)
                                    CType(StList_R_B1.Item(RBox), Line).EndPoint = New Point3d(List_R_B1_ed.X, List_R_B1_ed.Y + Thi1, 0)
                                End If

                                If i > Poly_R_Sp And RBox > 0 Then

                                    Dim leftoen_DT_list As List(Of Line) = leftst_CPT_UP(CType(StList_R_B1.Item(RBox), Line), CType(StList_R_B1.Item(RBox - 1), Line), CType(StList_R_T1.Item(RBox - 1), Line), Thi1)

                                    ' Unlike the first branch, these corner lines are added as
                                    ' soon as the side's conditions hold, with no further flag
                                    ' check.
                                    For Each l As Line In leftoen_DT_list
                                        l.Layer = SM.layerName1
                                        l.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(l)
                                        trans.AddNewlyCreatedDBObject(l, True)
                                    Next


                                End If
                                If i <= Poly_R_T.NumberOfVertices - 2 Then
                                    Dim rightoen_DT_list As List(Of Line) = leften_CPT_UP(CType(StList_R_B1.Item(RBox), Line), If(i < Poly_R_T.NumberOfVertices - 2, CType(StList_R_B1.Item(RBox + 1), Line), New Line), CType(StList_R_T1.Item(RBox), Line), Thi1)

                                    For Each l As Line In rightoen_DT_list
                                        l.Layer = SM.layerName1
                                        l.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(l)
                                        trans.AddNewlyCreatedDBObject(l, True)
                                    Next

                                End If
                            End If

                            If Rightopen.DT.Angle2 <> PI / 2 And Rightopen.DT.DT2type = False Then
                                'Adjust Line
                                CType(StList_R_B2.Item(RBox), Line).StartPoint = New Point3d(List_R_B2_st.X, List_R_B2_st.Y - Thi1, 0)
                                ' Lower line moves down by `Thi1`. With `Thi1` 2, Y 10 becomes 8.
                                CType(StList_R_B2.Item(RBox), Line).EndPoint = New Point3d(List_R_B2_ed.X, List_R_B2_ed.Y - Thi1, 0)

                                If i > Poly_R_Sp And RBox > 0 Then
                                    ' The lower side is handed to the same `CPT_UP` helpers as the
                                    ' upper side, with the lower lists as input.
                                    Dim leftoen_DT_list As List(Of Line) = leftst_CPT_UP(CType(StList_R_B2.Item(RBox), Line), CType(StList_R_B2.Item(RBox - 1), Line), CType(STList_R_T2.Item(RBox - 1), Line), Thi1)
                                    For Each l As Line In leftoen_DT_list
                                        l.Layer = SM.layerName1
                                        l.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(l)
                                        trans.AddNewlyCreatedDBObject(l, True)
                                    Next
                                End If
                                If i <= Poly_R_T.NumberOfVertices - 2 Then
                                    Dim rightoen_DT_list As List(Of Line) = leften_CPT_UP(CType(StList_R_B2.Item(RBox), Line), If(i < Poly_R_T.NumberOfVertices - 2, CType(StList_R_B2.Item(RBox + 1), Line), New Line), CType(STList_R_T2.Item(RBox), Line), Thi1)
                                    For Each l As Line In rightoen_DT_list
                                        l.Layer = SM.layerName1
                                        l.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(l)
                                        trans.AddNewlyCreatedDBObject(l, True)
                                    Next

                                End If
                            End If

                        End If


                        ' Advances only after a straight segment, keeping `RBox` equal to the
                        ' number of straight segments already processed.
                        RBox = RBox + 1
                    End If

                Next
            End If

        End If
    End Sub

End Class
