' Draws one side of an opening into acBlkTblRec inside the given transaction. It picks an outline
' pair from TWpoly or its reversed copy by poly_direction and asks Rightopen.open for the pieces.
' Every piece is placed by swapping its X and Y and offsetting by AllStpt.up.en, with
' AllStpt.up.CC added on Y. Straight pieces are collected into four parallel lists, tt1 to tt4;
' the first group is also handed back through st12, and one mapped start point per group goes to
' DIMlist. When Aid_V or PCLP is set, a second pass walks the straight segments again, shifts the
' tt3 and tt4 lines sideways and draws the joining lines the upst_ and upen_ helpers return. That
' pass needs tt1 to tt4 filled in segment order, and any arc group clears Aid_V before it runs.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class Newbox
    ''' <summary>
    ''' Only 正竖 and 负竖 set copenpoly1 and startpoint. st12 and DIMlist are appended to, not
    ''' replaced, so several calls can collect into the same lists. In the second pass's CT branch,
    ''' cat picks the sides: 0 neither, 1 only the tt3 side, 2 only the tt4 side, 3 both; any other
    ''' value leaves each side to its DT angle and type flags.
    ''' </summary>
    Private Sub up(ByVal poly_direction As String, ByVal AllStpt As AllStpt, ByVal Rightopen As Open, ByVal TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly_startpoint As Integer, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByRef st12 As List(Of Line), ByRef DIMlist As List(Of Point3d), ByVal cat As Integer)
        Dim CPoly1 As Polyline = TWpoly.outside1
        Dim CPoly2 As Polyline = TWpoly.outside2
        Dim HPoly1 As Polyline = TWpoly.back1
        Dim HPoly2 As Polyline = TWpoly.back2

        Dim CPoly1_RP As Polyline = TWpoly_RP.outside1
        Dim CPoly2_RP As Polyline = TWpoly_RP.outside2
        Dim HPoly1_RP As Polyline = TWpoly_RP.back1
        Dim HPoly2_RP As Polyline = TWpoly_RP.back2

        Dim copenpoly1 As Polyline
        Dim copenpoly2 As Polyline
        Dim copenpoly1_RP As Polyline
        Dim copenpoly2_RP As Polyline
        Dim startpoint As Integer
        ' 正竖 works on the second section's outlines and counts startpoint forward. 负竖 works on
        ' their reversed copies and counts from the far end.
        If poly_direction = "正竖" Then
            copenpoly1 = CPoly2
            copenpoly2 = HPoly2
            copenpoly1_RP = CPoly1_RP
            copenpoly2_RP = CPoly2_RP
            ' poly_startpoint 3 gives startpoint 4, so the orientation check below uses the
            ' segment from vertex 3 to vertex 4.
            startpoint = poly_startpoint + 1
        End If
        If poly_direction = "负竖" Then
            copenpoly1 = CPoly2_RP
            copenpoly2 = HPoly2_RP
            copenpoly1_RP = HPoly1_RP
            copenpoly2_RP = HPoly2_RP

            ' With CPoly1_RP holding 10 vertices and poly_startpoint 3, startpoint is 10 - 3 - 2 +
            ' 1 = 6.
            startpoint = CPoly1_RP.NumberOfVertices - poly_startpoint - 2 + 1
        End If

        ' Requires a full segment from startpoint to startpoint + 1 on CPoly2: with 8 vertices,
        ' startpoint may be at most 6. Otherwise nothing is drawn and st12 and DIMlist are left as
        ' they came in.
        If startpoint <= CPoly2.NumberOfVertices - 2 Then
            ' The segment ending at startpoint decides orientation. Its Angle is compared exactly
            ' with π/2, so only a segment pointing exactly along +Y skips RotatePolyline. Both
            ' outlines get the same index and angle, so they stay paired for open.
            Dim ss As Line = New Line(copenpoly1.GetPoint3dAt(startpoint - 1), copenpoly1.GetPoint3dAt(startpoint))
            If ss.Angle <> Math.PI / 2 Then
                copenpoly1 = RotatePolyline(copenpoly1, startpoint, Math.PI / 2)
                copenpoly2 = RotatePolyline(copenpoly2, startpoint, Math.PI / 2)
            End If

            Dim Openlines As New List(Of Line)
            ' open fills Openlines through its last argument and returns openList. CPoly2's vertex
            ' count, not copenpoly1's, bounds the range in both directions.
            Dim openList As List(Of Object) = Rightopen.open(startpoint, CPoly2.NumberOfVertices - 2, copenpoly1, copenpoly2, SM, Openlines)
            '先把JG外皮线画了，DT在open的时候就没画,再画到acBlkTblRec上
            For Each linee As Line In Openlines
                ' Mapping used for every piece in this method: local (10, 3) with en (100, 200)
                ' and CC 5 lands at (103, 215). A change to the placement must be made in every
                ' copy of this formula, including the spline points.
                Dim p As New Point3d(AllStpt.up.en.X + linee.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + linee.StartPoint.X, 0)
                Dim P1 As New Point3d(AllStpt.up.en.X + linee.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + linee.EndPoint.X, 0)
                Dim ln As New Line(p, P1)
                inherit(linee, ln)
                acBlkTblRec.AppendEntity(ln)
                trans.AddNewlyCreatedDBObject(ln, True)
            Next
            ' tt1 to tt4 hold the same Line objects that are appended to acBlkTblRec and st12.
            ' Moving an endpoint of a tt3 or tt4 entry later therefore moves the drawn line and
            ' the st12 entry too.
            Dim tt1 As New List(Of Entity)
            Dim tt2 As New List(Of Entity)
            Dim tt3 As New List(Of Entity)
            Dim tt4 As New List(Of Entity)
            ' Groups are 3 items, or 4 when SM.NOpc is set. A group starting with a Line is
            ' straight; one starting with a Point3dCollection is an arc.
            Dim icount As Integer = 3
            If SM.NOpc Then
                icount = 4
            End If
            For i As Integer = 0 To openList.Count - 1 Step icount

                If TypeOf openList(i) Is Line Then
                    '直段左右
                    If Not SM.NOpc Then
                        ' Three-line layout: the first line goes into both tt1 and tt2, so both
                        ' sides of the second pass use it as their neighbour line.
                        Dim Lline As Line = openList(i)
                        Dim lst1 As New Point3d(AllStpt.up.en.X + Lline.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.StartPoint.X, 0)
                        Dim led1 As New Point3d(AllStpt.up.en.X + Lline.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.EndPoint.X, 0)
                        Dim Lline1 As Line = New Line(lst1, led1)
                        inherit(Lline, Lline1)
                        '直段下
                        Dim Lline_2 As Line = openList(i + 1)
                        Dim lst2 As New Point3d(AllStpt.up.en.X + Lline_2.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_2.StartPoint.X, 0)
                        Dim led2 As New Point3d(AllStpt.up.en.X + Lline_2.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_2.EndPoint.X, 0)
                        Dim Lline_21 As Line = New Line(lst2, led2)
                        inherit(Lline_2, Lline_21)
                        Dim Lline_22 As Line = openList(i + 2)
                        Dim lst3 As New Point3d(AllStpt.up.en.X + Lline_22.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_22.StartPoint.X, 0)
                        Dim led3 As New Point3d(AllStpt.up.en.X + Lline_22.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_22.EndPoint.X, 0)
                        Dim Lline_23 As Line = New Line(lst3, led3)
                        inherit(Lline_22, Lline_23)

                        ' DIMlist takes the mapped start of the group's first line. Point3d is a
                        ' structure, so this is a copy that later endpoint shifts do not reach.
                        DIMlist.Add(lst1)
                        tt1.Add(Lline1)
                        tt2.Add(Lline1)
                        tt3.Add(Lline_21)
                        tt4.Add(Lline_23)

                        acBlkTblRec.AppendEntity(Lline1)
                        trans.AddNewlyCreatedDBObject(Lline1, True)

                        acBlkTblRec.AppendEntity(Lline_21)
                        trans.AddNewlyCreatedDBObject(Lline_21, True)
                        acBlkTblRec.AppendEntity(Lline_23)
                        trans.AddNewlyCreatedDBObject(Lline_23, True)
                        ' Only the first group is reported through st12, in the same four-slot
                        ' order as tt1 to tt4. st12 grows by four lines when that group is
                        ' straight and by none when it is an arc.
                        If i = 0 Then
                            st12.Add(Lline1)
                            st12.Add(Lline1)
                            st12.Add(Lline_21)
                            st12.Add(Lline_23)
                        End If
                    End If
                    If SM.NOpc Then
                        ' Four-line layout: a fourth line exists only while i + 3 is inside
                        ' openList, and the test i < openList.Count - 3 decides whether this is a
                        ' full group.
                        Dim Lline As Line = openList(i)

                        Dim lst1 As New Point3d(AllStpt.up.en.X + Lline.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.StartPoint.X, 0)
                        Dim led1 As New Point3d(AllStpt.up.en.X + Lline.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.EndPoint.X, 0)
                        Dim Lline1 As Line = New Line(lst1, led1)
                        inherit(Lline, Lline1)
                        '直段下
                        Dim Lline_2 As Line = openList(i + 1)
                        Dim lst2 As New Point3d(AllStpt.up.en.X + Lline_2.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_2.StartPoint.X, 0)
                        Dim led2 As New Point3d(AllStpt.up.en.X + Lline_2.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_2.EndPoint.X, 0)
                        Dim Lline_21 As Line = New Line(lst2, led2)
                        inherit(Lline_2, Lline_21)
                        Dim Lline_22 As Line = openList(i + 2)
                        Dim lst3 As New Point3d(AllStpt.up.en.X + Lline_22.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_22.StartPoint.X, 0)
                        Dim led3 As New Point3d(AllStpt.up.en.X + Lline_22.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_22.EndPoint.X, 0)
                        Dim Lline_23 As Line = New Line(lst3, led3)
                        inherit(Lline_22, Lline_23)
                        DIMlist.Add(lst1)
                        Dim Lline_24 As Line
                        Dim Lline_25 As Line
                        If i < openList.Count - 3 Then
                            Lline_24 = openList(i + 3)
                            Dim lst4 As New Point3d(AllStpt.up.en.X + Lline_24.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_24.StartPoint.X, 0)
                            Dim led4 As New Point3d(AllStpt.up.en.X + Lline_24.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline_24.EndPoint.X, 0)
                            Lline_25 = New Line(lst4, led4)
                            inherit(Lline_24, Lline_25)
                        End If

                        ' A full group fills tt1 to tt4 with four different lines. A trailing
                        ' three-item group at i = Count - 3 falls back to the three-line layout,
                        ' with the first line in both tt1 and tt2. With Count 7, i = 0 is full and
                        ' i = 4 is the trailing short group.
                        If i < openList.Count - 3 Then
                            tt1.Add(Lline1)
                            tt2.Add(Lline_21)
                            tt3.Add(Lline_23)
                            tt4.Add(Lline_25)
                        End If
                        If i = openList.Count - 3 Then
                            tt1.Add(Lline1)
                            tt2.Add(Lline1)
                            tt3.Add(Lline_21)
                            tt4.Add(Lline_23)
                        End If
                        acBlkTblRec.AppendEntity(Lline1)
                        trans.AddNewlyCreatedDBObject(Lline1, True)


                        acBlkTblRec.AppendEntity(Lline_21)
                        trans.AddNewlyCreatedDBObject(Lline_21, True)
                        acBlkTblRec.AppendEntity(Lline_23)
                        trans.AddNewlyCreatedDBObject(Lline_23, True)
                        ' Lline_25 is assigned only in a full group, so it is appended under the
                        ' same test.
                        If i < openList.Count - 3 Then
                            acBlkTblRec.AppendEntity(Lline_25)
                            trans.AddNewlyCreatedDBObject(Lline_25, True)
                        End If
                        ' st12 copies the first group in whichever layout, full or short, was
                        ' chosen above.
                        If i = 0 And i < openList.Count - 3 Then
                            st12.Add(Lline1)
                            st12.Add(Lline_21)
                            st12.Add(Lline_23)
                            st12.Add(Lline_25)
                        End If
                        If i = 0 And i = openList.Count - 3 Then
                            st12.Add(Lline1)
                            st12.Add(Lline1)
                            st12.Add(Lline_21)
                            st12.Add(Lline_23)
                        End If
                    End If
                End If
                '弧段
                If TypeOf openList(i) Is Point3dCollection Then
                    ' Arc group: items i and i + 1 are point sets drawn as splines through the
                    ' mapped points. They add nothing to tt1 to tt4, which is why the second pass
                    ' advances kk only on zero-bulge segments.
                    Dim pts As New Point3dCollection '圆的FIT圆弧
                    For Each vrt As Point3d In openList(i)

                        pts.Add(New Point3d(vrt.Y + AllStpt.up.en.X, vrt.X + AllStpt.up.en.Y + AllStpt.up.CC, 0))
                    Next
                    Using sp As New Spline(pts, 0, 0)
                        ' Splines take colour SM.acColor_JG and Continuous linetype only when
                        ' SM.Bylayer1 is False. The joining lines of the second pass get the
                        ' colour regardless.
                        sp.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            sp.ColorIndex = SM.acColor_JG
                            sp.Linetype = "Continuous"
                        End If

                        acBlkTblRec.AppendEntity(sp)
                        trans.AddNewlyCreatedDBObject(sp, True)
                    End Using

                    Dim pts1 As New Point3dCollection
                    For Each vrt As Point3d In openList(i + 1)

                        pts1.Add(New Point3d(vrt.Y + AllStpt.up.en.X, vrt.X + AllStpt.up.en.Y + AllStpt.up.CC, 0))
                    Next
                    Using sp As New Spline(pts1, 0, 0)
                        sp.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            sp.ColorIndex = SM.acColor_JG
                            sp.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(sp)
                        trans.AddNewlyCreatedDBObject(sp, True)
                    End Using
                    ' Item i + 2 is the arc group's straight line, and its mapped start goes to
                    ' DIMlist as in straight groups. With SM.NOpc, a fourth line at i + 3 is drawn
                    ' as well.
                    Dim Lline As Line = openList(i + 2)
                    Dim lst1 As New Point3d(AllStpt.up.en.X + Lline.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.StartPoint.X, 0)
                    Dim led1 As New Point3d(AllStpt.up.en.X + Lline.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline.EndPoint.X, 0)
                    Dim Lline1 As Line = New Line(lst1, led1)
                    inherit(Lline, Lline1)
                    acBlkTblRec.AppendEntity(Lline1)
                    trans.AddNewlyCreatedDBObject(Lline1, True)
                    DIMlist.Add(lst1)
                    If SM.NOpc Then
                        Dim Lline3 As Line = openList(i + 3)
                        Dim lst2 As New Point3d(AllStpt.up.en.X + Lline3.StartPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline3.StartPoint.X, 0)
                        Dim led2 As New Point3d(AllStpt.up.en.X + Lline3.EndPoint.Y, AllStpt.up.en.Y + AllStpt.up.CC + Lline3.EndPoint.X, 0)
                        Dim Lline5 As Line = New Line(lst2, led2)
                        inherit(Lline3, Lline5)
                        acBlkTblRec.AppendEntity(Lline5)
                        trans.AddNewlyCreatedDBObject(Lline5, True)

                    End If
                    ' After any arc group, the second pass runs only when PCLP is set. The parts
                    ' that test Aid_V then take their Aid_V-False paths: ll = 0 off the start
                    ' line, and no ctnn = 1 branch.
                    Aid_V = False

                End If
            Next
            '---封边线左右段
            Dim ROandSM As New valrirel.ROandSM

            ' sty1 is the Y of the start vertex of copenpoly1, read after any rotation. The PCLP
            ' tests compare each segment's ends with it within 0.01 to find segments lying on the
            ' start line.
            Dim opennp3d1 As Point3d = copenpoly1.GetPoint3dAt(startpoint)
            Dim sty1 As Double = opennp3d1.Y
            Dim ll As Double
            Dim ctnn As Integer

            If Aid_V = True Or PCLP = True Then
                Dim kk As Integer = 0
                ' Walks the same segments open was given, from startpoint to the last one. kk
                ' counts only zero-bulge segments, so it indexes tt1 to tt4 in step with the
                ' straight groups collected above.
                For i As Integer = startpoint To copenpoly1.NumberOfVertices - 2

                    Dim st1 As Point3d = copenpoly1.GetPoint3dAt(i)
                    Dim st2 As Point3d = copenpoly1.GetPoint3dAt(i + 1)
                    ' ll starts every segment at Thickness. It is both the sideways offset for
                    ' this segment's tt3 and tt4 lines and the value passed to the helpers.
                    ll = Thickness
                    If copenpoly1.GetBulgeAt(i) = 0 Then

                        ' ctnn = -1 selects the CT branch below, and ctnn = 1 with Aid_V selects
                        ' the reversed CPT branch further down. The CT branch also runs whenever
                        ' either DT type flag is set.
                        ctnn = ROandSM.GETctcn(copenpoly1, copenpoly2, 1, i)
                        ' Original endpoints are saved before any change. Every shift below is
                        ' measured from the first-pass position, so a second shift replaces the
                        ' first instead of adding to it.
                        Dim lst1 As Point3d = CType(tt3(kk), Line).StartPoint
                        Dim led1 As Point3d = CType(tt3(kk), Line).EndPoint
                        Dim lst2 As Point3d = CType(tt4(kk), Line).StartPoint
                        Dim led2 As Point3d = CType(tt4(kk), Line).EndPoint
                        If ctnn = -1 Or Rightopen.DT.DT1type = True Or Rightopen.DT.DT2type = True Then
                            '长条右
                            If (Rightopen.DT.Angle1 <> Math.PI / 2 Or Rightopen.DT.DT1type = True Or cat = 1 Or cat = 3) And Not cat = 2 And cat <> 0 Then
                                ' With PCLP, a segment with both ends within 0.01 of sty1 uses the
                                ' negated right CC: CC 5 gives ll = -5, a +5 move in X. Other
                                ' segments use 0 while Aid_V is False and keep Thickness
                                ' otherwise.
                                If PCLP = True Then


                                    If Math.Abs(st1.Y - sty1) < 0.01 And Math.Abs(st2.Y - sty1) < 0.01 Then
                                        ll = -AllStpt.right.CC
                                    Else
                                        If Aid_V = False Then
                                            ll = 0
                                        End If
                                    End If
                                End If
                                ' The shift is X-only in drawing coordinates, which after the swap
                                ' mapping is the local Y direction. With Thickness 2, a line at X
                                ' 103 moves to X 101.
                                If Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                    CType(tt3(kk), Line).StartPoint = New Point3d(lst1.X - ll, lst1.Y, 0)
                                    CType(tt3(kk), Line).EndPoint = New Point3d(led1.X - ll, led1.Y, 0)
                                End If
                                ' Start joints need the previous straight entry, so they are
                                ' skipped on the first segment and while kk is 0. The helper gets
                                ' the current and previous tt3 lines, the previous tt1 line and
                                ' ll.
                                If i > startpoint And kk > 0 Then
                                    Dim ress As List(Of Line) = upst_CT_right(CType(tt3(kk), Line), CType(tt3(kk - 1), Line), CType(tt1(kk - 1), Line), ll)

                                    ' The helper is still called when its result is not drawn,
                                    ' which happens when DT1type is True or Angle1 is exactly π/2.
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                        For Each res As Line In ress
                                            ' Every joining line gets SM.layerName1 and
                                            ' SM.acColor_JG, with no SM.Bylayer1 check.
                                            res.Layer = SM.layerName1
                                            res.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(res)
                                            trans.AddNewlyCreatedDBObject(res, True)
                                        Next
                                    End If

                                End If
                                ' Inside the loop i never passes NumberOfVertices - 2. On the last
                                ' segment there is no next entry, so an empty Line stands in for
                                ' tt3(kk + 1).
                                If i <= copenpoly1.NumberOfVertices - 2 Then
                                    Dim upres As List(Of Line) = upen_CT_right(CType(tt3(kk), Line), If(i < copenpoly1.NumberOfVertices - 2, CType(tt3(kk + 1), Line), New Line), CType(tt1(kk), Line), ll)
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                        For Each res As Line In upres
                                            res.Layer = SM.layerName1
                                            res.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(res)
                                            trans.AddNewlyCreatedDBObject(res, True)
                                        Next
                                    End If
                                End If

                            End If

                            ' ll is not reset between the right and left blocks. A value set
                            ' above, either the negated right CC or 0, carries into this block
                            ' unless PCLP overwrites it here: the negated left CC on the start
                            ' line, or 0 elsewhere while Aid_V is cleared.
                            If (Rightopen.DT.Angle2 <> Math.PI / 2 Or Rightopen.DT.DT2type = True Or cat = 2 Or cat = 3) And Not cat = 1 And cat <> 0 Then
                                If PCLP = True Then
                                    If Math.Abs(st1.Y - sty1) < 0.01 And Math.Abs(st2.Y - sty1) < 0.01 Then
                                        ll = -AllStpt.left.CC
                                    Else
                                        If Aid_V = False Then
                                            ll = 0
                                        End If
                                    End If
                                End If
                                If Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                    CType(tt4(kk), Line).StartPoint = New Point3d(lst2.X + ll, lst2.Y, 0)
                                    CType(tt4(kk), Line).EndPoint = New Point3d(led2.X + ll, led2.Y, 0)
                                End If
                                ' Same start-joint rule as the right side: no previous entry for
                                ' the first segment or while kk is 0.
                                If i > startpoint And kk > 0 Then
                                    Dim ress As List(Of Line) = upst_CT_left(CType(tt4(kk), Line), CType(tt4(kk - 1), Line), CType(tt2(kk - 1), Line), ll)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                        For Each res As Line In ress
                                            res.Layer = SM.layerName1
                                            res.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(res)
                                            trans.AddNewlyCreatedDBObject(res, True)
                                        Next
                                    End If

                                End If
                                If i <= copenpoly1.NumberOfVertices - 2 Then
                                    ' On the last segment an empty Line again stands in for the
                                    ' missing next tt4 entry.
                                    Dim upres As List(Of Line) = upen_CT_left(CType(tt4(kk), Line), If(i < copenpoly1.NumberOfVertices - 2, CType(tt4(kk + 1), Line), New Line), CType(tt2(kk), Line), ll)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                        For Each res As Line In upres
                                            res.Layer = SM.layerName1
                                            res.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(res)
                                            trans.AddNewlyCreatedDBObject(res, True)
                                        Next
                                    End If
                                End If

                            End If
                        End If


                        ' ctnn = 1 reverses both shifts, tt3 by +ll and tt4 by -ll, from the saved
                        ' endpoints. ll is Thickness here unless the CT branch above ran with PCLP
                        ' and changed it.
                        If ctnn = 1 And Aid_V = True Then
                            ' Needs Angle1 not exactly π/2 and DT1type False. The helpers' results
                            ' are always drawn in this branch, unlike the CT branch.
                            If Rightopen.DT.Angle1 <> Math.PI / 2 And Rightopen.DT.DT1type = False Then
                                CType(tt3(kk), Line).StartPoint = New Point3d(lst1.X + ll, lst1.Y, 0)
                                CType(tt3(kk), Line).EndPoint = New Point3d(led1.X + ll, led1.Y, 0)
                                If i > startpoint And kk > 0 Then
                                    Dim ress As List(Of Line) = upst_CPT_right(CType(tt3(kk), Line), CType(tt3(kk - 1), Line), CType(tt1(kk - 1), Line), ll)
                                    For Each res As Line In ress
                                        res.Layer = SM.layerName1
                                        res.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(res)
                                        trans.AddNewlyCreatedDBObject(res, True)
                                    Next
                                End If
                                If i <= copenpoly1.NumberOfVertices - 2 Then
                                    Dim upres As List(Of Line) = upen_CPT_right(CType(tt3(kk), Line), If(i < copenpoly1.NumberOfVertices - 2, CType(tt3(kk + 1), Line), New Line), CType(tt1(kk), Line), ll)
                                    For Each res As Line In upres
                                        res.Layer = SM.layerName1
                                        res.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(res)
                                        trans.AddNewlyCreatedDBObject(res, True)
                                    Next
                                End If

                            End If
                            ' The tt4 side also calls the CPT_right helpers, passing tt4 and tt2
                            ' entries, under the Angle2 and DT2type test.
                            If Rightopen.DT.Angle2 <> Math.PI / 2 And Rightopen.DT.DT2type = False Then
                                CType(tt4(kk), Line).StartPoint = New Point3d(lst2.X - ll, lst2.Y, 0)
                                CType(tt4(kk), Line).EndPoint = New Point3d(led2.X - ll, led2.Y, 0)
                                If i > startpoint And kk > 0 Then
                                    Dim ress As List(Of Line) = upst_CPT_right(CType(tt4(kk), Line), CType(tt4(kk - 1), Line), CType(tt2(kk - 1), Line), ll)
                                    For Each res As Line In ress
                                        res.Layer = SM.layerName1
                                        res.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(res)
                                        trans.AddNewlyCreatedDBObject(res, True)
                                    Next
                                End If
                                If i <= copenpoly1.NumberOfVertices - 2 Then
                                    Dim upres As List(Of Line) = upen_CPT_right(CType(tt4(kk), Line), If(i < copenpoly1.NumberOfVertices - 2, CType(tt4(kk + 1), Line), New Line), CType(tt2(kk), Line), ll)
                                    For Each res As Line In upres
                                        res.Layer = SM.layerName1
                                        res.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(res)
                                        trans.AddNewlyCreatedDBObject(res, True)
                                    Next
                                End If
                            End If
                        End If

                        ' kk advances only after a straight segment, keeping it aligned with the
                        ' tt entries; an arc segment leaves kk unchanged.
                        kk = kk + 1
                    End If
                Next

            End If
        End If


    End Sub

End Class
