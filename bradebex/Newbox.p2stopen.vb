' Draws a vertical stack of cells, one per outside2 segment listed in p1st, and then cuts openings
' around the stack: top and bottom openings first, then left and right openings per cell joined at
' the corners, and finally slot outlines whose style depends on Slot. The first pass places each
' cell with base and keeps its AllStpt record in plstptlist. The later steps read those records by
' position, so they rely on the first record being the start of the stack and the last being its
' end. Each entity is appended to acBlkTblRec and registered with trans, so the caller must commit
' the transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows.ToolPalette
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Colors.ColorMethod
Partial Public Class Newbox
    ''' <summary>
    ''' p1st holds vertex indices into TWpoly.outside2, and each index i stands for the segment from
    ''' vertex i to vertex i+1. poly2_direction must be "正竖" (cells stack toward +Y) or "负竖" (cells
    ''' stack toward -Y); any other value places the cells but draws no openings. p1st must not be
    ''' empty, because the code reads p1st(0) and plstptlist(0).
    ''' </summary>
    Private Sub p2stopen(Startpoint As Autodesk.AutoCAD.Geometry.Point3d, p1st As List(Of Integer), TWpoly As TWpoly, TWpoly_RP As TWpoly, poly1_length As Double, poly1_direction As String, poly2_direction As String, poly1_startpoint As Integer, poly2_startpoint As Integer, Quadrant As Integer, acBlkTblRec As BlockTableRecord, trans As Transaction, db As Database, ALLtmn As TMN)
        Dim Reps As New List(Of Rept)
        Dim OUTSIDEP1 As Polyline, OUTSIDEP2 As Polyline, BACKP1 As Polyline, BACKP2 As Polyline, quadrants As Integer
        OUTSIDEP1 = TWpoly.outside1
        OUTSIDEP2 = TWpoly.outside2
        BACKP1 = TWpoly.back1
        BACKP2 = TWpoly.back2
        Dim RP_OUTSIDEP1 As Polyline, RP_OUTSIDEP2 As Polyline, RP_BACKP1 As Polyline, RP_BACKP2 As Polyline
        RP_OUTSIDEP1 = TWpoly_RP.outside1
        RP_OUTSIDEP2 = TWpoly_RP.outside2
        RP_BACKP1 = TWpoly_RP.back1
        RP_BACKP2 = TWpoly_RP.back2
        '方形座板坐标
        Dim Maxplate As Point3d
        Dim Minplate As Point3d
        Dim ents1 As New List(Of Entity), plstptlist As New List(Of AllStpt)
        Dim utmnst As Point3d = Startpoint
        ' poly1minline starts at Double.MaxValue so that the first segment length always replaces
        ' it, leaving the shortest listed segment after the loop.
        Dim poly1minline As Double = Double.MaxValue, poly2minline As Double
        For j As Integer = 0 To p1st.Count - 1
            Dim poly1_line As Line = New Line(TWpoly.outside2.GetPoint3dAt(p1st(j)), TWpoly.outside2.GetPoint3dAt(p1st(j) + 1))
            Dim lineLength As Double = poly1_line.Length
            If poly1minline > lineLength Then
                poly1minline = lineLength
            End If
        Next
        ' This one value is passed to every base call. For example, a shortest segment of 120 and
        ' a poly1_length of 300 give Max(120, 300) / 10 = 30.
        poly2minline = Math.Max(poly1minline, poly1_length) / 10
        Dim H1 As Double
        ' utmnst is the running insertion point. Before base it moves half of this cell's length
        ' plus the previous cell's CC (H1), and after base it moves half of this cell's length
        ' plus this cell's CC. With lengths 100 then 80 and CC 10 under 正竖, the point rises 60
        ' after the first cell and 50 before the second, so the two cells are 110 apart.
        For i As Integer = 0 To p1st.Count - 1
            Dim poly1minlineMM As Double = poly1_length
            Dim poly2_line2 As Line = New Line(TWpoly.outside2.GetPoint3dAt(p1st(i)), TWpoly.outside2.GetPoint3dAt(p1st(i) + 1))
            Dim poly2minlineMM As Double = poly2_line2.Length
            ' The first cell is built at Startpoint itself. H1 still holds the previous cell's CC
            ' at this point, because it is only overwritten after base runs.
            If (i > 0) Then
                If poly2_direction = "正竖" Then
                    utmnst = New Point3d(utmnst.X, utmnst.Y + poly2minlineMM / 2 + H1, 0)
                End If
                If poly2_direction = "负竖" Then
                    utmnst = New Point3d(utmnst.X, utmnst.Y - poly2minlineMM / 2 - H1, 0)
                End If
            End If
            '定义单元内表格
            Dim Rectlist As New List(Of RotatedDimension)
            Dim Recpt As AllStpt
            ' The code that follows reads Recpt.up, Recpt.lower and the left/right data, and it
            ' draws Rectlist, so it depends on base filling both of them along with returning the
            ' cell's entities.
            ents1 = base(poly1_direction, poly2_direction, utmnst, poly1minlineMM, poly2minlineMM, Quadrant, TWpoly, TWpoly_RP, poly1_startpoint, p1st(i), poly2minline, Recpt, Rectlist)
            '定位下一单元插入位置

            If poly2_direction = "正竖" Then
                ' In 正竖 the entity three from the end is dropped for every cell except the last,
                ' and dropped a second time when SM.NOpc is True. In a single-cell stack nothing
                ' is removed.
                utmnst = New Point3d(utmnst.X, utmnst.Y + poly2minlineMM / 2 + Recpt.up.CC, 0)
                H1 = Recpt.up.CC
                If SM.NOpc = False Then
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(ents1.Count - 3))
                    End If
                Else
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(ents1.Count - 3))
                    End If
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(ents1.Count - 3))
                    End If
                End If
                ' Minbaseplate and Maxbaseplate are read right after base runs, so they hold the
                ' first cell's values here and the last cell's values in the next test. Under 正竖
                ' the first cell is the bottom, which gives Minplate; under 负竖 the roles swap.
                If i = 0 Then
                    Minplate = Minbaseplate
                End If
                If i = p1st.Count - 1 Then
                    Maxplate = Maxbaseplate
                End If
            End If
            If poly2_direction = "负竖" Then
                utmnst = New Point3d(utmnst.X, utmnst.Y - poly2minlineMM / 2 - Recpt.lower.CC, 0)
                H1 = Recpt.lower.CC
                ' The 负竖 branch mirrors the one above, except that it removes from the front of
                ' the list instead of three from the end.
                If SM.NOpc = False Then
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(0))
                    End If
                Else
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(0))
                    End If
                    If i < p1st.Count - 1 Then
                        ents1.Remove(ents1(0))
                    End If
                End If
                If i = 0 Then
                    Maxplate = Maxbaseplate
                End If
                If i = p1st.Count - 1 Then
                    Minplate = Minbaseplate
                End If
            End If
            ' Appending the entities to the block record and then registering them with the
            ' transaction is the order AutoCAD requires for new database objects.
            For Each en In ents1
                acBlkTblRec.AppendEntity(en)
                trans.AddNewlyCreatedDBObject(en, True)
            Next
            ' Each dimension gets its style and layer from SM.GETdimStyle_Layer before it is
            ' appended.
            For Each d3d As RotatedDimension In Rectlist
                SM.GETdimStyle_Layer(d3d, trans, db, 2)
                acBlkTblRec.AppendEntity(d3d)
                trans.AddNewlyCreatedDBObject(d3d, True)
            Next
            ' plstptlist ends up in placement order, which is why later code picks the top or
            ' bottom cell by index according to poly2_direction.
            plstptlist.Add(Recpt)
        Next
        '计算边上开孔的位置角度半径
        Dim DT1 As New AngelDT
        Dim DT2 As New AngelDT
        Dim DTU As New AngelDT
        Dim DTD As New AngelDT
        Dim lw As Integer = 2
        ' This fills the four AngelDT records: DT1 and DT2 for the left and right sides, and DTU
        ' and DTD for the top and bottom openings. The side records supply the sizes and angles at
        ' the two outer ends of the stack.
        Call GETallADT(DT1, DT2, DTU, DTD, OUTSIDEP1, OUTSIDEP2, RP_OUTSIDEP1, RP_OUTSIDEP2, poly1_startpoint, p1st(0), poly1_direction, poly2_direction, Quadrant, 1, p1st.Count)
        Dim Tube_R As Integer = DTU.DT2
        '左右开孔线与上下开孔线
        Dim ROT_openEdge1 As New List(Of Line), Allrightedges As New List(Of Line), upopenedge1 As New List(Of Line), lowopenedge1 As New List(Of Line)
        Dim upcenter As New List(Of Point3d), uppoint As New List(Of Point3d), lowpoint As New List(Of Point3d), lowcenter As New List(Of Point3d)
        ' upcenter lies CC above the top cell's up start point, and lowpoint lies CC below the
        ' bottom cell's lower start point. The top cell is the last one under 正竖 and the first one
        ' under 负竖.
        If poly2_direction = "正竖" Then
            upcenter.Add(New Point3d(plstptlist(plstptlist.Count - 1).up.st.X, plstptlist(plstptlist.Count - 1).up.st.Y + plstptlist(plstptlist.Count - 1).up.CC, 0))
            lowpoint.Add(New Point3d(plstptlist(0).lower.st.X, plstptlist(0).lower.st.Y - plstptlist(0).lower.CC, 0))
        End If
        If poly2_direction = "负竖" Then
            upcenter.Add(New Point3d(plstptlist(0).up.st.X, plstptlist(0).up.st.Y + plstptlist(0).up.CC, 0))
            lowpoint.Add(New Point3d(plstptlist(plstptlist.Count - 1).lower.st.X, plstptlist(plstptlist.Count - 1).lower.st.Y - plstptlist(plstptlist.Count - 1).lower.CC, 0))
        End If
        '左右开孔线同样
        uppoint.Add(New Point3d(plstptlist(GetMiddleValue(plstptlist.Count) - 1).left.st.X - plstptlist(GetMiddleValue(plstptlist.Count) - 1).left.CC, plstptlist(GetMiddleValue(plstptlist.Count) - 1).left.st.Y, 0))
        lowcenter.Add(New Point3d(plstptlist(GetMiddleValue(plstptlist.Count) - 1).right.st.X + plstptlist(GetMiddleValue(plstptlist.Count) - 1).right.CC, plstptlist(GetMiddleValue(plstptlist.Count) - 1).right.st.Y, 0))
        ''设定管进入位置预设值
        Dim UPset As Integer = 3, DOWNset As Integer = 3
        ' UPset and DOWNset are 3 unless getUDcat changes them.
        Call getUDcat(poly1_direction, poly1_startpoint, TWpoly, UPset, DOWNset)
        '轮廓左右开孔 
        Dim lowopenedge As New List(Of Line), upopenedge As New List(Of Line)
        '生成开孔直段
        If poly2_direction = "正竖" Then
            ' Under 正竖 the top opening belongs to the last cell and the bottom opening to the
            ' first. Each Open is sized by poly1_length and by that end cell's CC, and
            ' lowopenedge1 and upopenedge1 collect the resulting edges for the slot builders at
            ' the end.
            Dim upopen As New Open(Me, DTU, poly1_length, plstptlist(p1st.Count - 1).up.CC, ALLtmn.Utmn)
            Dim lowopen As New Open(Me, DTD, poly1_length, plstptlist(0).lower.CC, ALLtmn.Dtmn)
            Call up(poly2_direction, plstptlist(p1st.Count - 1), upopen, TWpoly, TWpoly_RP, p1st(p1st.Count - 1), acBlkTblRec, trans, upopenedge1, upcenter, UPset)
            Call lower(poly2_direction, plstptlist(0), lowopen, TWpoly, TWpoly_RP, p1st(0), acBlkTblRec, trans, lowopenedge1, lowpoint, DOWNset)
        End If
        ' 负竖 swaps which end cell takes the top and bottom openings.
        If poly2_direction = "负竖" Then
            Dim upopen As New Open(Me, DTU, poly1_length, plstptlist(0).up.CC, ALLtmn.Utmn)
            Dim lowopen As New Open(Me, DTD, poly1_length, plstptlist(p1st.Count - 1).lower.CC, ALLtmn.Dtmn)
            Call up(poly2_direction, plstptlist(0), upopen, TWpoly, TWpoly_RP, p1st(0), acBlkTblRec, trans, upopenedge1, upcenter, UPset)
            Call lower(poly2_direction, plstptlist(p1st.Count - 1), lowopen, TWpoly, TWpoly_RP, p1st(p1st.Count - 1), acBlkTblRec, trans, lowopenedge1, lowpoint, DOWNset)
        End If
        '开孔两端直线的效果曲折
        '开孔终线
        Dim Eld_rightline As Line, Eld_leftline As Line
        '旧终线
        Dim oldline1 As Line = New Line(TWpoly.outside1.GetPoint3dAt(poly1_startpoint), TWpoly.outside1.GetPoint3dAt(poly1_startpoint + 1))
        Dim oldline2 As Line = New Line(TWpoly.back1.GetPoint3dAt(poly1_startpoint), TWpoly.back1.GetPoint3dAt(poly1_startpoint + 1))
        Dim leftlineUD As Integer
        ' leftlineUD is 1 or 2 depending on which of the outside1 and back1 start segments is
        ' longer and which one starts higher. If the lengths are equal, or the start Ys are equal,
        ' it stays 0.
        If oldline1.Length > oldline2.Length Then
            If oldline1.StartPoint.Y > oldline2.StartPoint.Y Then
                leftlineUD = 1
            End If
            If oldline1.StartPoint.Y < oldline2.StartPoint.Y Then
                leftlineUD = 2
            End If
        End If
        If oldline1.Length < oldline2.Length Then
            If oldline1.StartPoint.Y > oldline2.StartPoint.Y Then
                leftlineUD = 2
            End If
            If oldline1.StartPoint.Y < oldline2.StartPoint.Y Then
                leftlineUD = 1
            End If
        End If
        '曲折角度
        Dim leftangle As Double, rightangle As Double
        '开孔大小
        Dim eld_s1 As Integer, eld_s2 As Integer, new_s1 As Integer, new_s2 As Integer
        '开孔角度
        Dim eld_a1 As Double, eld_a2 As Double, new_a1 As Double, new_a2 As Double
        '根据数组中设定的管进入位置设定第一个轮廓的管大小
        For j As Integer = 0 To p1st.Count - 1
            '全局位置计算轮廓角度
            Dim uppoint1 As Point3d = TWpoly.outside2.GetPoint3dAt(p1st(j))
            Dim uppoint2 As Point3d = TWpoly.outside2.GetPoint3dAt(p1st(j) + 1)
            '长度
            Dim length As Double
            '开孔大小角度
            Dim openU_angel As Double, openU_dir As String
            ' Only an interior joint has a following vertex, so openU_angel is set only there. The
            ' last cell takes its end values from DT1 and DT2.
            If j < p1st.Count - 1 Then
                Dim uppoint3 As Point3d = TWpoly.outside2.GetPoint3dAt(p1st(j) + 2)
                Call SM.direction(uppoint1, uppoint2, uppoint3, openU_angel, openU_dir)
                ' The result is half the supplement of the turn angle. For example, an angle of
                ' 120 from SM.direction gives (180 - 120) / 2 = 30.
                openU_angel = (180 - openU_angel) / 2
            End If
            length = New Line(uppoint1, uppoint2).Length
            ' Under 正竖 the "eld" values describe the far end of cell j. The "new" values describe
            ' its near end, and those come from DT1 and DT2 only at j = 0. After that they are
            ' copied from the previous cell's eld values at the bottom of the loop, so two
            ' adjacent cells share the same joint size and angle.
            If poly2_direction = "正竖" Then
                If j < p1st.Count - 1 Then
                    eld_s1 = leftlineUD
                    eld_s2 = leftlineUD
                    eld_a1 = openU_angel
                    eld_a2 = openU_angel
                Else
                    eld_s1 = DT1.DT1
                    eld_s2 = DT2.DT1
                    ' The AngelDT angles are in radians, and dividing by PI/180 turns them into
                    ' degrees. For example, PI/4 becomes 45.
                    eld_a1 = DT1.Angle1 / (Math.PI / 180)
                    eld_a2 = DT2.Angle1 / (Math.PI / 180)
                End If
                If j = 0 Then
                    new_s1 = DT1.DT2
                    new_s2 = DT2.DT2
                    new_a1 = DT1.Angle2 / (Math.PI / 180)
                    new_a2 = DT2.Angle2 / (Math.PI / 180)
                End If
                ' Alldt1 drives the left opening and Alldt2 the right opening. Both use the cell's
                ' segment length, but they take their CC from the first cell's left and the last
                ' cell's right in every iteration.
                Dim Alldt1 As New AngelDT(eld_a1, new_a1, eld_s1, new_s1)
                Dim Alldt2 As New AngelDT(eld_a2, new_a2, eld_s2, new_s2)
                Dim leftopen As New Open(Me, Alldt1, length, plstptlist(0).left.CC, ALLtmn.Ltmn)
                Dim rightopen As New Open(Me, Alldt2, length, plstptlist(p1st.Count - 1).right.CC, ALLtmn.Rtmn)
                ROT_openEdge1.Clear()
                Allrightedges.Clear()
                Dim openset As Integer = 0
                ' openset marks the end cells: 2 for the first and 1 for the last under 正竖, and 0
                ' for the cells in between. With a single cell the second test wins and openset is
                ' 1.
                If j = 0 Then
                    openset = 2
                End If
                If j = p1st.Count - 1 Then
                    openset = 1
                End If
                ' Left and right refill ROT_openEdge1 and Allrightedges, which were cleared just
                ' above. The code below reads indices 0 to 3, so whenever these lists are not
                ' empty they must hold at least four lines.
                Left(poly1_direction, plstptlist(j), leftopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, ROT_openEdge1, uppoint, openset)
                right(poly1_direction, plstptlist(j), rightopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, Allrightedges, lowcenter, openset)
                ' From the second cell on, this cell's edge 3 is joined to the edge kept from the
                ' previous cell (eld_rightline from the left list, eld_leftline from the right
                ' list). The join is made at the point where the two extended edges intersect.
                If j > 0 Then
                    ' With JTSlot set, an arc centred on that intersection is drawn between the
                    ' two edges. Without it, and only when both lists are filled, both edges are
                    ' moved so that they start at the intersection and meet exactly.
                    If JTSlot = True Then
                        If ROT_openEdge1.Count > 0 Then
                            Dim Arc_center1 As Point3d = CalculateExtendedIntersection(ROT_openEdge1(3), eld_rightline)
                            Dim Arcsnew As Arc = CreateCenteredArc(Arc_center1, ROT_openEdge1(3), eld_rightline, 1)
                            Arcsnew.Layer = SM.layerName1
                            Arcsnew.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(Arcsnew)
                            trans.AddNewlyCreatedDBObject(Arcsnew, True)
                        End If
                        If Allrightedges.Count > 0 Then
                            Dim Allrightedges_center2 As Point3d = CalculateExtendedIntersection(Allrightedges(3), eld_leftline)
                            Dim Arcsnew2 As Arc = CreateCenteredArc(Allrightedges_center2, Allrightedges(3), eld_leftline, 2)
                            Arcsnew2.Layer = SM.layerName1
                            Arcsnew2.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(Arcsnew2)
                            trans.AddNewlyCreatedDBObject(Arcsnew2, True)
                        End If
                    ElseIf Allrightedges.Count > 0 And ROT_openEdge1.Count > 0 Then
                        Dim Arc_center1 As Point3d = CalculateExtendedIntersection(ROT_openEdge1(3), eld_rightline)
                        Dim Allrightedges_center2 As Point3d = CalculateExtendedIntersection(Allrightedges(3), eld_leftline)
                        ROT_openEdge1(3).StartPoint = Arc_center1
                        eld_rightline.StartPoint = Arc_center1
                        Allrightedges(3).StartPoint = Allrightedges_center2
                        eld_leftline.StartPoint = Allrightedges_center2
                    End If
                End If
                ' The first cell gives up edges 1 and 3, and the last cell gives up edges 0 and 2.
                ' These four outer-end edges are later reassembled into the outline of the
                ' opening.
                If j = 0 Then
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(1))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(3))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(1))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(3))
                    End If
                End If
                If j = p1st.Count - 1 Then
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(0))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(2))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(0))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(2))
                    End If
                End If

                ' The current far end becomes the next cell's near end, and edge 2 is kept for the
                ' next joint.
                new_s1 = eld_s1
                new_s2 = eld_s2
                new_a1 = eld_a1
                new_a2 = eld_a2
                If ROT_openEdge1.Count > 0 Then
                    eld_rightline = ROT_openEdge1(2)
                End If
                If Allrightedges.Count > 0 Then
                    eld_leftline = Allrightedges(2)
                End If
            End If
            ' 负竖 runs the same sequence with the ends reversed. The "new" values are computed per
            ' cell, the "eld" values come from DT1 and DT2 only at j = 0, and each joint pairs
            ' this cell's edge 2 with the previous cell's edge 3.
            If poly2_direction = "负竖" Then
                If j < p1st.Count - 1 Then
                    new_s1 = leftlineUD
                    new_s2 = leftlineUD
                    new_a1 = openU_angel
                    new_a2 = openU_angel
                Else
                    new_s1 = DT1.DT2
                    new_s2 = DT2.DT2
                    new_a1 = DT1.Angle2 * (180 / Math.PI)
                    new_a2 = DT2.Angle2 * (180 / Math.PI)
                End If
                If j = 0 Then
                    eld_s1 = DT1.DT1
                    eld_s2 = DT2.DT1
                    eld_a1 = DT1.Angle1 * (180 / Math.PI)
                    eld_a2 = DT2.Angle1 * (180 / Math.PI)
                End If
                ' Multiplying by 180/PI performs the same radian-to-degree conversion as the
                ' division used in the 正竖 branch.
                Dim Alldt1 As New AngelDT(eld_a1, new_a1, eld_s1, new_s1)
                Dim Alldt2 As New AngelDT(eld_a2, new_a2, eld_s2, new_s2)
                Dim leftopen As New Open(Me, Alldt1, length, plstptlist(0).left.CC, ALLtmn.Ltmn)
                Dim rightopen As New Open(Me, Alldt2, length, plstptlist(p1st.Count - 1).right.CC, ALLtmn.Rtmn)
                ROT_openEdge1.Clear()
                Allrightedges.Clear()
                ' The end marks are swapped compared with 正竖: 1 for the first cell and 2 for the
                ' last. A single cell ends up with 2.
                Dim openset As Integer = 0
                If j = 0 Then
                    openset = 1
                End If
                If j = p1st.Count - 1 Then
                    openset = 2
                End If
                Left(poly1_direction, plstptlist(j), leftopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, ROT_openEdge1, uppoint, openset)
                right(poly1_direction, plstptlist(j), rightopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, Allrightedges, lowcenter, openset)
                If j > 0 Then
                    If JTSlot = True Then
                        If ROT_openEdge1.Count > 0 Then
                            Dim Arc_center1 As Point3d = CalculateExtendedIntersection(ROT_openEdge1(2), eld_rightline)
                            Dim Arcsnew As Arc = CreateCenteredArc(Arc_center1, ROT_openEdge1(2), eld_rightline, 2)
                            Arcsnew.Layer = SM.layerName1
                            Arcsnew.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(Arcsnew)
                            trans.AddNewlyCreatedDBObject(Arcsnew, True)
                        End If
                        If Allrightedges.Count > 0 Then
                            Dim Allrightedges_center2 As Point3d = CalculateExtendedIntersection(Allrightedges(2), eld_leftline)
                            Dim Arcsnew2 As Arc = CreateCenteredArc(Allrightedges_center2, Allrightedges(2), eld_leftline, 1)
                            Arcsnew2.Layer = SM.layerName1
                            Arcsnew2.ColorIndex = SM.acColor_JG
                            acBlkTblRec.AppendEntity(Arcsnew2)
                            trans.AddNewlyCreatedDBObject(Arcsnew2, True)
                        End If
                    ElseIf ROT_openEdge1.Count > 0 And Allrightedges.Count > 0 Then
                        Dim Arc_center1 As Point3d = CalculateExtendedIntersection(ROT_openEdge1(2), eld_rightline)
                        Dim Allrightedges_center2 As Point3d = CalculateExtendedIntersection(Allrightedges(2), eld_leftline)
                        Allrightedges(2).StartPoint = Allrightedges_center2
                        eld_rightline.StartPoint = Arc_center1
                        ROT_openEdge1(2).StartPoint = Arc_center1
                        eld_leftline.StartPoint = Allrightedges_center2
                    End If
                End If
                ' Under 负竖 the first cell gives up edges 0 and 2 and the last cell gives up edges
                ' 1 and 3, which is the reverse of 正竖.
                If j = 0 Then
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(0))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(2))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(0))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(2))
                    End If
                End If
                If j = p1st.Count - 1 Then
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(1))
                    End If
                    If Allrightedges.Count > 0 Then
                        lowopenedge.Add(Allrightedges(3))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(1))
                    End If
                    If ROT_openEdge1.Count > 0 Then
                        upopenedge.Add(ROT_openEdge1(3))
                    End If
                End If
                ' Here the near end becomes the next cell's far end, and edge 3 is kept for the
                ' next joint.
                eld_s1 = new_s1
                eld_s2 = new_s2
                eld_a1 = new_a1
                eld_a2 = new_a2
                If ROT_openEdge1.Count > 0 Then
                    eld_rightline = ROT_openEdge1(3)
                End If
                If Allrightedges.Count > 0 Then
                    eld_leftline = Allrightedges(3)
                End If
            End If
            ' The four overall dimensions are added only once, during the first iteration. The
            ' side dimensions use the middle cell's H, and the top and bottom dimensions use
            ' poly1_length.
            If j = 0 Then
                GTdimleft(uppoint, plstptlist(GetMiddleValue(plstptlist.Count) - 1).H, acBlkTblRec, trans, db)
                GTdimright(lowcenter, plstptlist(GetMiddleValue(plstptlist.Count) - 1).H, acBlkTblRec, trans, db)
                GTdimup(upcenter, poly1_length, acBlkTblRec, trans, db)
                GTdimlower(lowpoint, poly1_length, acBlkTblRec, trans, db)
            End If
        Next
        ' The two lists are reused here to hold the final four outline edges for each side.
        Allrightedges.Clear()
        ROT_openEdge1.Clear()
        ' Under 正竖, upopenedge holds [first edge 1, first edge 3, last edge 0, last edge 2].
        ' Taking indices 2, 0, 3, 1 reorders it to [last 0, first 1, last 2, first 3], which
        ' restores the 0-to-3 edge layout the slot builders read. Each list must hold four lines
        ' whenever it is not empty.
        If poly2_direction = "正竖" Then
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(2))
            End If

            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(0))
            End If
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(3))
            End If
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(1))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(2))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(0))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(3))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(1))
            End If

        End If
        ' Under 负竖, upopenedge holds [first 0, first 2, last 1, last 3]. Taking indices 0, 2, 1, 3
        ' gives the same alternating 0-to-3 layout.
        If poly2_direction = "负竖" Then
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(0))
            End If
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(2))
            End If
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(1))
            End If
            If lowopenedge.Count > 0 Then
                Allrightedges.Add(lowopenedge(3))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(0))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(2))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(1))
            End If
            If upopenedge.Count > 0 Then
                ROT_openEdge1.Add(upopenedge(3))
            End If

        End If
        ' Slot chooses a single outline style. A Slot value other than 0 to 3 draws no slot
        ' outline. Every outline gets SM.layerName1 and SM.acColor_JG.
        If Slot = 0 Then
            Dim plgns As List(Of Polyline) = NOSlot(ROT_openEdge1, Allrightedges, upopenedge1, lowopenedge1)
            For Each plgn As Polyline In plgns
                plgn.Layer = SM.layerName1
                plgn.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(plgn)
                trans.AddNewlyCreatedDBObject(plgn, True)
            Next
        End If
        If Slot = 1 Then '开方槽
            ' REC builds the outline polylines from the same four edge lists that the other styles
            ' use.
            Dim plgns As List(Of Polyline) = REC(ROT_openEdge1, Allrightedges, upopenedge1, lowopenedge1)
            For Each plgn As Polyline In plgns
                plgn.Layer = SM.layerName1
                plgn.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(plgn)
                trans.AddNewlyCreatedDBObject(plgn, True)
            Next
        End If
        If Slot = 2 Then '开连接槽
            ' This style returns arcs instead of polylines.
            Dim arcs1 As List(Of Arc) = ARC(ROT_openEdge1, Allrightedges, upopenedge1, lowopenedge1)
            For Each A1 As Arc In arcs1
                A1.Layer = SM.layerName1
                A1.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(A1)
                trans.AddNewlyCreatedDBObject(A1, True)
            Next
        End If
        If Slot = 3 Then '开弧槽
            ' REC_P is the only builder that also takes the plate extents recorded from the first
            ' and last cells.
            Dim plgns As List(Of Polyline) = REC_P(ROT_openEdge1, Allrightedges, upopenedge1, lowopenedge1, Maxplate, Minplate)
            For Each plgn As Polyline In plgns
                plgn.Layer = SM.layerName1
                plgn.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(plgn)
                trans.AddNewlyCreatedDBObject(plgn, True)
            Next
        End If
    End Sub
End Class
