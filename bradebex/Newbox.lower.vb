' Adds lines and splines built from a pair of inner and outer polylines to a block table record
' inside an open transaction. lower picks the polyline pair and a start vertex from the direction
' value, asks Rightopen.open for geometry over the remaining segments, and maps every returned
' point into drawing coordinates by one swap-and-offset transform based on AllStpt.lower. The line
' groups it draws are also kept in four parallel lists. A second pass over the straight segments
' of the inner polyline then moves those lines sideways by a thickness value and adds joining
' lines from the upst_ and upen_ helpers. The first group and one start point per group are handed
' back to the caller through st12 and DIMlist.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports jaldalor
Imports valrirel
Partial Public Class Newbox
    ''' <summary>
    ''' TWpoly and TWpoly_RP supply the same four polylines, and which set is used depends on
    ''' poly_direction. poly_startpoint is a vertex index and cat chooses which sides the second
    ''' pass may edit. st12 and DIMlist are only appended to, never cleared.
    ''' </summary>
    Private Sub lower(ByVal poly_direction As String, ByVal AllStpt As AllStpt, ByVal Rightopen As Open, ByVal TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly_startpoint As Integer, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByRef st12 As List(Of Line), ByRef DIMlist As List(Of Point3d), ByVal cat As Integer)
        Dim poly_outside1 As Polyline = TWpoly.outside1
        Dim poly_outside2 As Polyline = TWpoly.outside2
        Dim poly_back1 As Polyline = TWpoly.back1
        Dim poly_back2 As Polyline = TWpoly.back2

        ' The RP set is read only for the first direction value below; the second value uses
        ' TWpoly's own outside2 and back2.
        Dim poly_outside1zhiliao As Polyline = TWpoly_RP.outside1
        Dim poly_outside2zhiliao As Polyline = TWpoly_RP.outside2
        Dim poly_back1zhiliao As Polyline = TWpoly_RP.back1
        Dim poly_back2zhiliao As Polyline = TWpoly_RP.back2

        ' Only the two direction values tested below assign these two polylines and lowerstart.
        Dim polyinside As Polyline
        Dim polyoutside As Polyline
        If poly_direction = "正竖" Then
            polyinside = poly_outside2zhiliao
            polyoutside = poly_back2zhiliao
        End If
        Dim lowerstart As Integer
        If poly_direction = "正竖" Then
            ' The start is counted from the far end of the RP outside2 polyline: with 10 vertices
            ' and poly_startpoint 3, lowerstart is 10 - 3 - 2 + 1 = 6.
            lowerstart = poly_outside2zhiliao.NumberOfVertices - poly_startpoint - 2 + 1
        End If
        If poly_direction = "负竖" Then
            polyinside = poly_outside2
            polyoutside = poly_back2
        End If
        If poly_direction = "负竖" Then
            ' Here the lower part begins one vertex past poly_startpoint, so 3 gives 4.
            lowerstart = poly_startpoint + 1
        End If
        ' Work is done only when at least one segment lies between lowerstart and the
        ' second-to-last vertex. In both directions the bound is taken from TWpoly's outside2.
        If lowerstart <= poly_outside2.NumberOfVertices - 2 Then
            ' The segment ending at lowerstart sets the reference direction. When its angle is not
            ' -π/2, both polylines go through RotatePolyline with the same vertex and angle, so
            ' inner and outer stay aligned.
            Dim lowerbline As New Line(polyinside.GetPoint3dAt(lowerstart - 1), polyinside.GetPoint3dAt(lowerstart))
            If lowerbline.Angle <> -Math.PI / 2 Then
                polyinside = RotatePolyline(polyinside, lowerstart, -Math.PI / 2)
                polyoutside = RotatePolyline(polyoutside, lowerstart, -Math.PI / 2)
            End If


            Dim linelist As New List(Of Line)
            ' open gets the segment range from lowerstart to the second-to-last vertex. Besides
            ' returning newlist, whose items come in groups read by the loop below, it fills
            ' linelist with extra lines that are drawn straight away.
            Dim newlist As List(Of Object) = Rightopen.open(lowerstart, poly_outside2.NumberOfVertices - 2, polyinside, polyoutside, SM, linelist)
            For Each line As Line In linelist
                ' Local X becomes a downward offset and local Y a rightward one. With en = (100,
                ' 50), CC = 10 and a point (3, 4), the result is (100 + 4, 50 - 10 - 3) = (104,
                ' 37). Every point in this method is mapped the same way.
                Dim spt As Point3d = New Point3d(AllStpt.lower.en.X + line.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - line.StartPoint.X, 0)
                Dim ept As Point3d = New Point3d(AllStpt.lower.en.X + line.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - line.EndPoint.X, 0)
                Dim acLine As New Line(spt, ept)
                ' inherit gets the source line and the new one before the new line is appended, so
                ' whatever it sets is in place when the entity enters the database.
                inherit(line, acLine)
                acBlkTblRec.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)
            Next
            ' Four parallel lists with one entry per line group: a reference line for each side,
            ' then the right and left lines. The second pass indexes them together and rewrites
            ' the right and left lines in place. Curve groups add nothing to them.
            Dim ct_right_ref As New List(Of Entity)
            Dim ct_left_ref As New List(Of Entity)
            Dim ct_right As New List(Of Entity)
            Dim ct_left As New List(Of Entity)
            ' Number of newlist items per group: three, or four when SM.NOpc is set.
            Dim plinecount As Integer = 3
            If SM.NOpc Then
                plinecount = 4
            End If
            ' The type of a group's first item, Line or Point3dCollection, decides how the rest of
            ' that group is read.
            For i As Integer = 0 To newlist.Count - 1 Step plinecount
                If TypeOf (newlist.Item(i)) Is Line Then
                    ' Without SM.NOpc a group is three lines. The first line is the reference for
                    ' both sides, so it goes into both ref lists.
                    If Not SM.NOpc Then
                        Dim acLine As Line = newlist.Item(i)
                        Dim spt As Point3d = New Point3d(AllStpt.lower.en.X + acLine.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.StartPoint.X, 0)
                        Dim ept As Point3d = New Point3d(AllStpt.lower.en.X + acLine.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.EndPoint.X, 0)
                        Dim d1 As New Line(spt, ept)
                        inherit(acLine, d1)
                        acLine = d1
                        Dim acLine1 As Line = newlist.Item(i + 1)
                        Dim spt1 As Point3d = New Point3d(AllStpt.lower.en.X + acLine1.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine1.StartPoint.X, 0)
                        Dim ept1 As Point3d = New Point3d(AllStpt.lower.en.X + acLine1.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine1.EndPoint.X, 0)
                        Dim d2 As New Line(spt1, ept1)
                        inherit(acLine1, d2)
                        acLine1 = d2
                        Dim acLine2 As Line = newlist.Item(i + 2)
                        Dim spt2 As Point3d = New Point3d(AllStpt.lower.en.X + acLine2.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine2.StartPoint.X, 0)
                        Dim ept2 As Point3d = New Point3d(AllStpt.lower.en.X + acLine2.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine2.EndPoint.X, 0)
                        Dim d3 As New Line(spt2, ept2)
                        inherit(acLine2, d3)
                        acLine2 = d3
                        ' Only the first line's mapped start point goes to DIMlist, one point per
                        ' group.
                        DIMlist.Add(spt)
                        ct_right_ref.Add(acLine)
                        ct_left_ref.Add(acLine)
                        ct_right.Add(acLine1)
                        ct_left.Add(acLine2)
                        acBlkTblRec.AppendEntity(acLine)
                        trans.AddNewlyCreatedDBObject(acLine, True)
                        acBlkTblRec.AppendEntity(acLine1)
                        trans.AddNewlyCreatedDBObject(acLine1, True)
                        acBlkTblRec.AppendEntity(acLine2)
                        trans.AddNewlyCreatedDBObject(acLine2, True)
                        ' st12 receives only the first group, ordered right ref, left ref, right,
                        ' left. The first line is added twice so the layout matches a four-line
                        ' group.
                        If i = 0 Then
                            st12.Add(acLine)
                            st12.Add(acLine)
                            st12.Add(acLine1)
                            st12.Add(acLine2)
                        End If
                    End If
                    ' With SM.NOpc a group normally holds four lines. When i equals newlist.Count
                    ' - 3, only three items remain and that last group is read as three lines. For
                    ' example, Count 11 gives groups at 0, 4 and 8, and the last one covers items
                    ' 8 to 10.
                    If SM.NOpc Then
                        Dim acLine As Line = newlist.Item(i)
                        Dim spt As Point3d = New Point3d(AllStpt.lower.en.X + acLine.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.StartPoint.X, 0)
                        Dim ept As Point3d = New Point3d(AllStpt.lower.en.X + acLine.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.EndPoint.X, 0)
                        Dim d1 As New Line(spt, ept)
                        inherit(acLine, d1)
                        acLine = d1
                        Dim acLine1 As Line = newlist.Item(i + 1)
                        Dim spt1 As Point3d = New Point3d(AllStpt.lower.en.X + acLine1.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine1.StartPoint.X, 0)
                        Dim ept1 As Point3d = New Point3d(AllStpt.lower.en.X + acLine1.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine1.EndPoint.X, 0)
                        Dim d2 As New Line(spt1, ept1)
                        inherit(acLine1, d2)
                        acLine1 = d2
                        Dim acLine2 As Line = newlist.Item(i + 2)
                        Dim spt2 As Point3d = New Point3d(AllStpt.lower.en.X + acLine2.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine2.StartPoint.X, 0)
                        Dim ept2 As Point3d = New Point3d(AllStpt.lower.en.X + acLine2.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine2.EndPoint.X, 0)
                        Dim d3 As New Line(spt2, ept2)
                        inherit(acLine2, d3)
                        acLine2 = d3
                        DIMlist.Add(spt)
                        ' acLine3 is filled, drawn and stored only when a fourth item exists, that
                        ' is when i < newlist.Count - 3.
                        Dim acLine3 As Line
                        If i < newlist.Count - 3 Then
                            acLine3 = newlist.Item(i + 3)
                            Dim spt3 As Point3d = New Point3d(AllStpt.lower.en.X + acLine3.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine3.StartPoint.X, 0)
                            Dim ept3 As Point3d = New Point3d(AllStpt.lower.en.X + acLine3.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine3.EndPoint.X, 0)
                            Dim d4 As New Line(spt3, ept3)
                            inherit(acLine3, d4)
                            acLine3 = d4
                        End If

                        acBlkTblRec.AppendEntity(acLine)
                        trans.AddNewlyCreatedDBObject(acLine, True)
                        acBlkTblRec.AppendEntity(acLine1)
                        trans.AddNewlyCreatedDBObject(acLine1, True)
                        acBlkTblRec.AppendEntity(acLine2)
                        trans.AddNewlyCreatedDBObject(acLine2, True)
                        If i < newlist.Count - 3 Then
                            acBlkTblRec.AppendEntity(acLine3)
                            trans.AddNewlyCreatedDBObject(acLine3, True)
                        End If
                        ' A full group stores its four lines one per list. A short last group
                        ' falls back to the three-line layout, with its first line serving as both
                        ' references.
                        If i < newlist.Count - 3 Then
                            ct_right_ref.Add(acLine)
                            ct_left_ref.Add(acLine1)
                            ct_right.Add(acLine2)
                            ct_left.Add(acLine3)
                        End If
                        If i = newlist.Count - 3 Then
                            ct_right_ref.Add(acLine)
                            ct_left_ref.Add(acLine)
                            ct_right.Add(acLine1)
                            ct_left.Add(acLine2)
                        End If

                        ' For the first group st12 gets the four lines in list order. When the
                        ' first group is also the short last one (Count 3), it gets the three-line
                        ' layout instead.
                        If i = 0 And i < newlist.Count - 3 Then
                            st12.Add(acLine)
                            st12.Add(acLine1)
                            st12.Add(acLine2)
                            st12.Add(acLine3)
                        End If
                        If i = 0 And i = newlist.Count - 3 Then
                            st12.Add(acLine)
                            st12.Add(acLine)
                            st12.Add(acLine1)
                            st12.Add(acLine2)
                        End If

                    End If
                End If
                ' In a curve group, items i and i+1 are point collections drawn as splines and
                ' item i+2 is a line. With SM.NOpc, item i+3 is a second line.
                If TypeOf (newlist.Item(i)) Is Point3dCollection Then

                    Dim points As New Point3dCollection
                    For Each point1 As Point3d In newlist.Item(i)
                        points.Add(New Point3d(AllStpt.lower.en.X + point1.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - point1.X, 0))
                    Next
                    ' The spline is built from the mapped points. Colour index and the Continuous
                    ' linetype are set only when SM.Bylayer1 is false; otherwise only the layer is
                    ' set.
                    Using acSpline1 As New Spline(points, 0, 0)
                        acSpline1.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            acSpline1.ColorIndex = SM.acColor_JG
                            acSpline1.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(acSpline1)
                        trans.AddNewlyCreatedDBObject(acSpline1, True)
                    End Using
                    Dim points1 As New Point3dCollection
                    For Each point1 As Point3d In newlist.Item(i + 1)
                        points1.Add(New Point3d(AllStpt.lower.en.X + point1.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - point1.X, 0))
                    Next
                    Using acSpline1 As New Spline(points1, 0, 0)
                        acSpline1.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            acSpline1.ColorIndex = SM.acColor_JG
                            acSpline1.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(acSpline1)
                        trans.AddNewlyCreatedDBObject(acSpline1, True)
                    End Using
                    Dim acLine As Line = newlist.Item(i + 2)
                    Dim spt As Point3d = New Point3d(AllStpt.lower.en.X + acLine.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.StartPoint.X, 0)
                    Dim ept As Point3d = New Point3d(AllStpt.lower.en.X + acLine.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine.EndPoint.X, 0)
                    Dim d1 As New Line(spt, ept)
                    inherit(acLine, d1)
                    acLine = d1
                    acBlkTblRec.AppendEntity(acLine)
                    trans.AddNewlyCreatedDBObject(acLine, True)
                    ' The curve group's line also contributes a DIMlist point, so DIMlist gains
                    ' one entry per group of either kind.
                    DIMlist.Add(spt)
                    If SM.NOpc Then

                        Dim acLine3 As Line = newlist.Item(i + 3)
                        Dim spt3 As Point3d = New Point3d(AllStpt.lower.en.X + acLine3.StartPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine3.StartPoint.X, 0)
                        Dim ept3 As Point3d = New Point3d(AllStpt.lower.en.X + acLine3.EndPoint.Y, AllStpt.lower.en.Y - AllStpt.lower.CC - acLine3.EndPoint.X, 0)
                        Dim d4 As New Line(spt3, ept3)
                        inherit(acLine3, d4)
                        acLine3 = d4
                        acBlkTblRec.AppendEntity(acLine3)
                        trans.AddNewlyCreatedDBObject(acLine3, True)

                    End If
                End If
            Next

            ' The second pass walks the same segments again and edits the right and left lines
            ' stored above. ybh, the Y of the start vertex, is the start level used by the PCLP
            ' test.
            Dim p As New ROandSM
            Dim start_pt As Point3d = polyinside.GetPoint3dAt(lowerstart)
            Dim ybh As Double = start_pt.Y
            Dim THICKNESS1 As Double
            Dim ctcn As Integer
            ' This pass runs only when Aid_V or PCLP is set. i counts straight segments only and
            ' indexes the ct lists, so it relies on open having produced one line group per
            ' straight segment, in segment order.
            If Aid_V = True Or PCLP = True Then
                Dim i As Integer = 0
                For pointcount As Integer = lowerstart To polyinside.NumberOfVertices - 2
                    Dim start1 As Point3d = polyinside.GetPoint3dAt(pointcount)
                    Dim end1 As Point3d = polyinside.GetPoint3dAt(pointcount + 1)
                    ' THICKNESS1 is reset to Thickness on each segment, so a value chosen by the
                    ' PCLP tests does not carry over to the next segment.
                    THICKNESS1 = Thickness
                    ' Segments with a bulge (arcs) are skipped without advancing i.
                    If polyinside.GetBulgeAt(pointcount) = 0 Then
                        ' The value from GETctcn chooses the branch: -1 leads to the block below,
                        ' and 1 together with Aid_V leads to the later block.
                        ctcn = p.GETctcn(polyinside, polyoutside, 2, pointcount)
                        ' Endpoints are captured before any shift, so both offsets below start
                        ' from the unshifted line.
                        Dim xs1 As Point3d = CType(ct_right(i), Line).StartPoint
                        Dim xe1 As Point3d = CType(ct_right(i), Line).EndPoint
                        Dim xs2 As Point3d = CType(ct_left(i), Line).StartPoint
                        Dim xe2 As Point3d = CType(ct_left(i), Line).EndPoint
                        ' This block also runs whenever either DT type flag is set, whatever ctcn
                        ' is.
                        If ctcn = -1 Or Rightopen.DT.DT1type = True Or Rightopen.DT.DT2type = True Then
                            ' cat gates each side: 0 disables both, 1 allows the right only, 2 the
                            ' left only, and 3 both. For any other value a side runs when its
                            ' angle is not π/2 or its DT type flag is set.
                            If (Rightopen.DT.Angle1 <> Math.PI / 2 Or Rightopen.DT.DT1type = True Or cat = 1 Or cat = 3) And cat <> 2 And cat <> 0 Then
                                If PCLP = True Then
                                    ' A segment counts as on the start level when both its ends
                                    ' lie within 0.01 of ybh in Y. Such a segment takes the
                                    ' negated AllStpt.right.CC. Off that level it gets zero unless
                                    ' Aid_V is set, in which case Thickness stays.
                                    If Math.Abs(start1.Y - ybh) < 0.01 And Math.Abs(end1.Y - ybh) < 0.01 Then
                                        THICKNESS1 = -AllStpt.right.CC
                                    ElseIf Aid_V = False Then
                                        THICKNESS1 = 0
                                    End If
                                End If
                                If Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                    ' The right line moves by -THICKNESS1 in X. With PCLP on the
                                    ' start level that is +CC, so CC 5 moves X from 100 to 105.
                                    ' The line was already appended, so the drawn entity itself
                                    ' changes.
                                    CType(ct_right(i), Line).StartPoint = New Point3d(xs1.X - THICKNESS1, xs1.Y, 0)
                                    CType(ct_right(i), Line).EndPoint = New Point3d(xe1.X - THICKNESS1, xe1.Y, 0)
                                End If
                                ' Joining to the previous segment needs a previous entry, so the
                                ' first straight segment skips this step. ct_right(i - 1) was
                                ' shifted on an earlier pass, so the join sees it in its final
                                ' place. The helper lines are always computed but added only when
                                ' DT1type is false and Angle1 is not π/2.
                                If pointcount > lowerstart And i > 0 Then

                                    Dim bent_list_right As List(Of Line) = upst_CT_right(CType(ct_right(i), Line), CType(ct_right(i - 1), Line), CType(ct_right_ref(i - 1), Line), THICKNESS1)
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                        For Each acline As Line In bent_list_right
                                            acline.Layer = SM.layerName1
                                            acline.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(acline)
                                            trans.AddNewlyCreatedDBObject(acline, True)
                                        Next
                                    End If
                                End If
                                ' This test holds for every value in the loop range. On the last
                                ' segment there is no next entry, so a new default Line is passed
                                ' in its place. The next entry has not been shifted yet when it is
                                ' used here.
                                If pointcount <= polyinside.NumberOfVertices - 2 Then
                                    Dim bent_list_right As List(Of Line) = upen_CT_right(CType(ct_right(i), Line), If(pointcount < polyinside.NumberOfVertices - 2, CType(ct_right(i + 1), Line), New Line), CType(ct_right_ref(i), Line), THICKNESS1)
                                    If Rightopen.DT.DT1type = False And Rightopen.DT.Angle1 <> Math.PI / 2 Then
                                        For Each acline As Line In bent_list_right
                                            acline.Layer = SM.layerName1
                                            acline.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(acline)
                                            trans.AddNewlyCreatedDBObject(acline, True)
                                        Next
                                    End If
                                End If

                            End If
                            ' The left side mirrors the right, using Angle2, DT2type and
                            ' AllStpt.left.CC, and shifts by +THICKNESS1 in X.
                            If (Rightopen.DT.Angle2 <> Math.PI / 2 Or Rightopen.DT.DT2type = True Or cat = 2 Or cat = 3) And cat <> 1 And cat <> 0 Then
                                If PCLP = True Then
                                    ' As on the right side, a segment off the start level gets
                                    ' zero offset unless Aid_V is also set.
                                    If Math.Abs(start1.Y - ybh) < 0.01 And Math.Abs(end1.Y - ybh) < 0.01 Then
                                        THICKNESS1 = -AllStpt.left.CC
                                    ElseIf Aid_V = False Then
                                        THICKNESS1 = 0
                                    End If
                                End If
                                If Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                    CType(ct_left(i), Line).StartPoint = New Point3d(xs2.X + THICKNESS1, xs2.Y, 0)
                                    CType(ct_left(i), Line).EndPoint = New Point3d(xe2.X + THICKNESS1, xe2.Y, 0)
                                End If

                                ' As on the right, the join to the previous segment uses the
                                ' already shifted ct_left(i - 1), and the helper lines are added
                                ' only when DT2type is false and Angle2 is not π/2.
                                If pointcount > lowerstart And i > 0 Then
                                    Dim bent_list_left As List(Of Line) = upst_CT_left(CType(ct_left(i), Line), CType(ct_left(i - 1), Line), CType(ct_left_ref(i - 1), Line), THICKNESS1)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                        For Each acline As Line In bent_list_left
                                            acline.Layer = SM.layerName1
                                            acline.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(acline)
                                            trans.AddNewlyCreatedDBObject(acline, True)
                                        Next
                                    End If
                                End If
                                ' On the last segment a new default Line stands in for the missing
                                ' next entry. The next entry is still unshifted at this point.
                                If pointcount <= polyinside.NumberOfVertices - 2 Then
                                    Dim bent_list_left As List(Of Line) = upen_CT_left(CType(ct_left(i), Line), If(pointcount < polyinside.NumberOfVertices - 2, CType(ct_left(i + 1), Line), New Line), CType(ct_left_ref(i), Line), THICKNESS1)
                                    If Rightopen.DT.DT2type = False And Rightopen.DT.Angle2 <> Math.PI / 2 Then
                                        For Each acline As Line In bent_list_left
                                            acline.Layer = SM.layerName1
                                            acline.ColorIndex = SM.acColor_JG
                                            acBlkTblRec.AppendEntity(acline)
                                            trans.AddNewlyCreatedDBObject(acline, True)
                                        Next
                                    End If
                                End If

                            End If

                        End If
                        ' With ctcn 1 and Aid_V the shifts reverse sign and the joins come from
                        ' the CPT helpers. The helper lines are drawn without further checks,
                        ' because the side test already requires the DT type flag to be off and
                        ' the angle not to be π/2. THICKNESS1 is not reset between the blocks, so
                        ' if a DT type flag also sent control through the block above, the value
                        ' chosen there applies here.
                        If ctcn = 1 And Aid_V Then
                            If Rightopen.DT.Angle1 <> Math.PI / 2 And Rightopen.DT.DT1type = False Then
                                ' The right line moves +THICKNESS1 in X, the opposite of the -1
                                ' case.
                                CType(ct_right(i), Line).StartPoint = New Point3d(xs1.X + THICKNESS1, xs1.Y, 0)
                                CType(ct_right(i), Line).EndPoint = New Point3d(xe1.X + THICKNESS1, xe1.Y, 0)

                                If pointcount > lowerstart And i > 0 Then
                                    Dim bent_list_right As List(Of Line) = upst_CPT_right(CType(ct_right(i), Line), CType(ct_right(i - 1), Line), CType(ct_right_ref(i - 1), Line), THICKNESS1)
                                    For Each acline As Line In bent_list_right
                                        acline.Layer = SM.layerName1
                                        acline.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acline)
                                        trans.AddNewlyCreatedDBObject(acline, True)
                                    Next
                                End If
                                If pointcount <= polyinside.NumberOfVertices - 2 Then
                                    Dim bent_list_right As List(Of Line) = upen_CPT_right(CType(ct_right(i), Line), If(pointcount < polyinside.NumberOfVertices - 2, CType(ct_right(i + 1), Line), New Line), CType(ct_right_ref(i), Line), THICKNESS1)

                                    For Each acline As Line In bent_list_right
                                        acline.Layer = SM.layerName1
                                        acline.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acline)
                                        trans.AddNewlyCreatedDBObject(acline, True)
                                    Next

                                End If
                            End If

                            If Rightopen.DT.Angle2 <> Math.PI / 2 And Rightopen.DT.DT2type = False Then
                                ' The left line moves -THICKNESS1 in X, again the opposite of the
                                ' -1 case.
                                CType(ct_left(i), Line).StartPoint = New Point3d(xs2.X - THICKNESS1, xs2.Y, 0)
                                CType(ct_left(i), Line).EndPoint = New Point3d(xe2.X - THICKNESS1, xe2.Y, 0)

                                If pointcount > lowerstart And i > 0 Then
                                    ' The left side also goes through the _right CPT helpers,
                                    ' called with the left lines and left references.
                                    Dim bent_list_left As List(Of Line) = upst_CPT_right(CType(ct_left(i), Line), CType(ct_left(i - 1), Line), CType(ct_left_ref(i - 1), Line), THICKNESS1)
                                    For Each acline As Line In bent_list_left
                                        acline.Layer = SM.layerName1
                                        acline.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acline)
                                        trans.AddNewlyCreatedDBObject(acline, True)
                                    Next
                                End If
                                If pointcount <= polyinside.NumberOfVertices - 2 Then
                                    Dim bent_list_left As List(Of Line) = upen_CPT_right(CType(ct_left(i), Line), If(pointcount < polyinside.NumberOfVertices - 2, CType(ct_left(i + 1), Line), New Line), CType(ct_left_ref(i), Line), THICKNESS1)

                                    For Each acline As Line In bent_list_left
                                        acline.Layer = SM.layerName1
                                        acline.ColorIndex = SM.acColor_JG
                                        acBlkTblRec.AppendEntity(acline)
                                        trans.AddNewlyCreatedDBObject(acline, True)
                                    Next


                                End If
                            End If
                        End If
                        ' i advances only after a straight segment, keeping it in step with the ct
                        ' lists.
                        i += 1
                    End If
                Next
            End If
        End If
    End Sub

End Class
