Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace SoftKey
Partial Public Class Cabinet
    ' The flat panels bk draws. Every panel lies with its length running down from its start point (the
    ' top-left corner) and its section unfolded to the right: the outline on the laser layer (Layer1,
    ' Color1), bend grooves across it (forward bends Layer2/Color4, reverse bends Layer3/Color5), buckle
    ' slots, pin and wire holes in the hole colour (Color2), dimensions on Layer4. Each panel adds its
    ' area to Area, its grooves to ALLPClength, and widens the span GetText centres its note in.

    Private Const PanelGap As Double = 1000

    ''' <summary>
    ''' The slots cut for each buckle box() draws: Buckle1Data, LOWER_Buckle1Data, Buckle2Data,
    ''' LOWER_Buckle2Data. The lower buckle (the stored one mirrored top to bottom) holds the bottom end
    ''' of an upright part: on the bottom wall, at the side walls' bottom corners, at a vertical board's
    ''' bottom end and in the horizontal board it stands on.
    ''' </summary>
    Private ReadOnly Cut(3) As Double

    '左外框
    Public Sub leftWaiKuang()
        LeftPanel(False)
    End Sub
    Public Sub leftWaiKuang_A()
        LeftPanel(True)
    End Sub
    Public Sub rightWaiKuang()
        RightPanel(False)
    End Sub
    Public Sub rightWaiKuang_A()
        RightPanel(True)
    End Sub
    Public Sub lowerWaiKuang()
        LowerPanel(False)
    End Sub
    Public Sub lowerWaiKuang_A()
        LowerPanel(True)
    End Sub
    Public Sub upperWaiKuang()
        UpperPanel(False)
    End Sub
    Public Sub upperWaiKuang_A()
        UpperPanel(True)
    End Sub

    ''' <summary>
    ''' The left wall: left_points unfolded, as long as SideLength. Where a board meets the inner
    ''' outline's left side (left_kakoukong_*) it gets the buckle slots that line up with the transverse
    ''' board (T_and1_left, T_and2_left); the _A variant (Page5/@RM) sets pin holes (T_Hole) there
    ''' instead. Its ends get the corner slots of the top and bottom walls (UP_and*_Left,
    ''' Lower_and*_Left). Being the first panel, it also starts the span GetText reads and the slot counts.
    ''' </summary>
    Private Sub LeftPanel(withPins As Boolean)
        textstart_X = leftstartPoint.X
        textstart_Y = leftstartPoint.Y
        DvalueY = leftstartPoint.Y - height1
        maxBOX1 = leftstartPoint.X
        Array.Clear(Cut, 0, Cut.Length)
        Dim edge As Double = ComputeLeftEdgeOffset()
        Dim w As Double = WallPanel(leftstartPoint, left_points, left_DEEP, False, left_minY.Y, edge, SideLength(), If(F2checkbox13 = True, 0.0, valueD), left_kakoukong_up, left_kakoukong_lower, T_and1_left, T_and2_left, T_Hole, left_WireHole, withPins, False)
        WallEnd(leftstartPoint, left_points, False, left_minY.Y, edge, SideLength(), True, valueU, UP_and1_Left, UP_and2_Left, True, withPins)
        WallEnd(leftstartPoint, left_points, False, left_minY.Y, edge, SideLength(), False, valueD, Lower_and1_Left, Lower_and2_Left, False, withPins)
        rightstartPoint = New Point3d(leftstartPoint.X + w + PanelGap, leftstartPoint.Y, 0)
    End Sub

    Private Sub RightPanel(withPins As Boolean)
        Dim edge As Double = right()
        If F2checkbox7 = True Then
            ' 左右一体: the right wall starts where the back, joined to the left wall's end, ends (JoinSides).
            Dim bw, bh, btop As Double
            BackSize(bw, bh, btop)
            Dim u As List(Of Double) = Unfold(left_points, left_DEEP, False)
            rightstartPoint = New Point3d(leftstartPoint.X + u(u.Count - 1) + bw + 4 * ConcaveOffset(BaseOffset), leftstartPoint.Y, 0)
        End If
        Dim w As Double = WallPanel(rightstartPoint, right_points, right_DEEP, False, right_minY.Y, edge, SideLength(), If(F2checkbox13 = True, 0.0, valueD), right_kakoukong_up, right_kakoukong_lower, T_and1_right, T_and2_right, T_Hole, right_WireHole, withPins, False)
        WallEnd(rightstartPoint, right_points, False, right_minY.Y, edge, SideLength(), True, valueU, UP_and1_right, UP_and2_right, True, withPins)
        WallEnd(rightstartPoint, right_points, False, right_minY.Y, edge, SideLength(), False, valueD, Lower_and1_right, Lower_and2_right, False, withPins)
        lowerstartPoint = New Point3d(rightstartPoint.X + w + PanelGap, rightstartPoint.Y, 0)
    End Sub

    ''' <summary>
    ''' The bottom wall: lower_points unfolded, as long as the outer width (its bottom end is the cabinet's
    ''' left), with the vertical boards standing on it and the corner slots at both ends.
    ''' </summary>
    Private Sub LowerPanel(withPins As Boolean)
        Dim edge As Double = lower()
        Dim w As Double = WallPanel(lowerstartPoint, lower_points, lower_DEEP, True, lower_minX.X, edge, width1, valueL, lower_kakoukong_right, lower_kakoukong_left, V_and1_LOWER, V_and2_LOWER, V_Hole, lower_WireHole, withPins, True)
        WallEnd(lowerstartPoint, lower_points, True, lower_minX.X, edge, width1, False, valueL, Lower_and1_Left, Lower_and2_Left, False, withPins)
        WallEnd(lowerstartPoint, lower_points, True, lower_minX.X, edge, width1, True, valueR, Lower_and1_right, Lower_and2_right, False, withPins)
        upperstartPoint = New Point3d(lowerstartPoint.X + w + PanelGap, lowerstartPoint.Y, 0)
    End Sub

    Private Sub UpperPanel(withPins As Boolean)
        Dim edge As Double = ComputeUpperEdgeOffset()
        Dim w As Double = WallPanel(upperstartPoint, up_points, up_DEEP, True, up_minX.X, edge, width1, valueL, up_kakoukong_right, up_kakoukong_left, V_and1_UP, V_and2_UP, V_Hole, up_WireHole, withPins, False)
        WallEnd(upperstartPoint, up_points, True, up_minX.X, edge, width1, False, valueL, UP_and1_Left, UP_and2_Left, True, withPins)
        WallEnd(upperstartPoint, up_points, True, up_minX.X, edge, width1, True, valueR, UP_and1_right, UP_and2_right, True, withPins)
        BackboardPoint = New Point3d(upperstartPoint.X + w + PanelGap, upperstartPoint.Y, 0)
    End Sub

    ''' <summary>
    ''' The back panel (背板), as big as Page2/@Backsize says (BackSize). 平背板 (Back 3) is that plain sheet;
    ''' 四边扣背板 (Back 4) adds a flange of Back3size, corrected by 尺寸补正 (Back3sizeCT), on every side, each
    ''' with its bend groove and the corners cut out; 左右一体 (Back 2) is drawn as one sheet with the side
    ''' walls (JoinSides). With 无背板 (Back 1) bk does not call it.
    ''' </summary>
    Public Sub Backboard()
        Dim w, h, top As Double
        BackSize(w, h, top)
        If F2checkbox7 = True Then
            JoinSides(w, h, top)
            Return
        End If
        Dim f As Double = If(F2checkbox2 = True, F2textbox3 + F2textbox7, 0)
        Dim x0 As Double = BackboardPoint.X
        Dim y0 As Double = BackboardPoint.Y
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            If F2checkbox2 = True Then
                Dim a As Double = x0 + f, b As Double = x0 + f + w, c As Double = y0 - f, e As Double = y0 - f - h
                AddPoly(tr, btr, {New Point2d(a, y0), New Point2d(b, y0), New Point2d(b, c), New Point2d(b + f, c), New Point2d(b + f, e), New Point2d(b, e), New Point2d(b, e - f), New Point2d(a, e - f), New Point2d(a, e), New Point2d(x0, e), New Point2d(x0, c), New Point2d(a, c)}, True)
                Groove(tr, btr, New Point3d(a, c, 0), New Point3d(b, c, 0), True)
                Groove(tr, btr, New Point3d(b, c, 0), New Point3d(b, e, 0), True)
                Groove(tr, btr, New Point3d(b, e, 0), New Point3d(a, e, 0), True)
                Groove(tr, btr, New Point3d(a, e, 0), New Point3d(a, c, 0), True)
            Else
                AddRect(tr, btr, x0, y0 - h, w, h, acColor_JG, layerName1)
            End If
            PanelDims(tr, btr, BackboardPoint, w + 2 * f, h + 2 * f)
            Area += w * h + 2 * f * (w + h)
            Widen(BackboardPoint, w + 2 * f, h + 2 * f)
            tr.Commit()
        End Using
        If x0 + w + 2 * f > maxBOX1 Then maxBOX1 = x0 + w + 2 * f
    End Sub

    ''' <summary>
    ''' The back's width and height by Page2/@Backsize, and how far below the cabinet's top it starts: 外框内尺
    ''' (1, and the shipped setting) the inner outline, 外框外尺 (2) the outer, 外尺退一半 (3) the outer less
    ''' half of each wall, 自动 (4) the opening the walls' back flanges leave (leftboard, rightboard, upboard,
    ''' lowerboard: their lengths, which the edge-offset helpers measure as the walls are drawn).
    ''' </summary>
    Private Sub BackSize(ByRef w As Double, ByRef h As Double, ByRef top As Double)
        w = width1 - valueL - valueR : h = height1 - valueU - valueD : top = valueU
        If F2checkbox5 = True Then
            w = width1 : h = height1 : top = 0
        End If
        If F2checkbox8 = True Then
            w = width1 - (valueL + valueR) / 2 : h = height1 - (valueU + valueD) / 2 : top = valueU / 2
        End If
        If F2checkbox15 = True Then
            w = width1 - leftboard - rightboard : h = height1 - upboard - lowerboard : top = upboard
        End If
    End Sub

    ''' <summary>
    ''' 左右一体: the back w wide and h high, its top that far below the cabinet's top, joined to the left
    ''' section's last point and the right's first (the walls' back ends) by a concave bend each, as
    ''' ComputeLeftEdgeOffset counts the left one; RightPanel left the room. The walls' cuts stay open there
    ''' and close round the back here.
    ''' </summary>
    Private Sub JoinSides(w As Double, h As Double, top As Double)
        Dim off As Double = ConcaveOffset(BaseOffset)
        Dim u As List(Of Double) = Unfold(left_points, left_DEEP, False)
        Dim xL As Double = leftstartPoint.X + u(u.Count - 1)
        Dim xR As Double = rightstartPoint.X
        Dim length As Double = SideLength()
        Dim y0 As Double = leftstartPoint.Y + If(F2checkbox13 = True, valueU, 0) - top
        Dim yT As Double = leftstartPoint.Y
        Dim yB As Double = yT - length
        Dim dL As Double = Setback(left_points, False, True).Last()
        Dim dR As Double = Setback(right_points, False, True)(0)
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            AddPoly(tr, btr, {New Point2d(xL, yT - dL), New Point2d(xL + off, yT - dL), New Point2d(xL + off, y0), New Point2d(xR - off, y0), New Point2d(xR - off, yT - dR), New Point2d(xR, yT - dR)}, False)
            AddPoly(tr, btr, {New Point2d(xL, yB + dL), New Point2d(xL + off, yB + dL), New Point2d(xL + off, y0 - h), New Point2d(xR - off, y0 - h), New Point2d(xR - off, yB + dR), New Point2d(xR, yB + dR)}, False)
            Groove(tr, btr, New Point3d(xL + off, Math.Min(y0, yT - dL), 0), New Point3d(xL + off, Math.Max(y0 - h, yB + dL), 0), False)
            Groove(tr, btr, New Point3d(xR - off, Math.Min(y0, yT - dR), 0), New Point3d(xR - off, Math.Max(y0 - h, yB + dR), 0), False)
            PanelDims(tr, btr, New Point3d(xL + off, y0, 0), w + 2 * off, h)
            Area += 2 * off * length + (w + 2 * off) * h
            Widen(New Point3d(xL + off, y0, 0), w + 2 * off, h)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The side walls' length: the outer height, or with 上下直通（直拼） (Page2/@Splice 2) the height between
    ''' the top and bottom walls, which then run through; their ends, and so the inner outline, are there.
    ''' </summary>
    Private Function SideLength() As Double
        If F2checkbox13 = True Then Return height1 - valueU - valueD
        Return height1
    End Function

    ''' <summary>The groove offset of a concave square bend h deep (BendOffset's; at a 左右一体 joint h is BaseOffset).</summary>
    Private Function ConcaveOffset(h As Double) As Double
        If Material304 = True Then Return F6TextBox27
        Return Thickness - h
    End Function

    ''' <summary>
    ''' One horizontal board (横板): T_points unfolded, as long as the board (its top end is the board's
    ''' left end). Where a vertical board stands on it or hangs under it (T_kakoukong_UP_*, _LOWER_*,
    ''' from the vertical board's left to its right face) it gets, in the skin that board touches (top or
    ''' bottom), the slots of the vertical board's end (V_and1_T, V_and2_T) and its wire holes (T_WireHole,
    ''' measured from its left face). An end against a side wall (Lsaid/Rsaid) gets that wall's slots, an
    ''' end against another board (Tsaid_shang/Tsaid_xia) those that line up between the two (T_and1_V,
    ''' T_and2_V); with Page5/@RM all of these are pin holes, a crossing's at the middle of the board
    ''' crossing, and at a board only those both boards hold. The next board goes to its right.
    ''' </summary>
    Public Sub transverse()
        Dim o As Point3d = transversestartPoint
        Dim shift As Double = -FrameShift(True)
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            Dim w As Double = DrawPanel(tr, btr, o, T_points, T_DEEP, True, width)
            Number(tr, btr, o, w, width)
            For Each top As Boolean In {True, False}
                Dim wall As Boolean = If(top, Lsaid, Rsaid) = 1
                If Not wall AndAlso If(top, Tsaid_shang, Tsaid_xia) <> 1 Then Continue For
                Dim ref As Double = If(top, o.Y, o.Y - width)
                If F5Checkbox3 = True Then
                    Pins(tr, btr, o, T_points, T_DEEP, True, T_minX.X, If(wall, T_Hole, Held(T_Hole, V_points, False)), shift, 0, SlotY(ref, top, KaWei1, Buckle1_kong) + Buckle1_kong / 2)
                Else
                    Slots(tr, btr, o, T_points, T_DEEP, True, T_minX.X, If(wall, If(top, T_and1_left, T_and1_right), T_and1_V), TBuckle1ONList, If(wall, If(top, T_and2_left, T_and2_right), T_and2_V), TBuckle2ONList, shift, 0, ref, top, False)
                End If
            Next
            ' Vertical boards on top of it (side 1, its top skin) hold it with their bottom ends, so with the lower buckle.
            For Each v In T_kakoukong_UP_UP.Zip(T_kakoukong_UP_LOWER, Function(a, b) Tuple.Create(a, b, 1)).Concat(T_kakoukong_LOWER_UP.Zip(T_kakoukong_LOWER_LOWER, Function(a, b) Tuple.Create(a, b, -1)))
                If F5Checkbox3 = True Then
                    Pins(tr, btr, o, T_points, T_DEEP, True, T_minX.X, V_Hole, shift, 0, o.Y - (v.Item1 + v.Item2) / 2, v.Item3)
                Else
                    Slots(tr, btr, o, T_points, T_DEEP, True, T_minX.X, V_and1_T, VBuckle1ONList_T, V_and2_T, VBuckle2ONList_T, 0, 0, o.Y - v.Item2, False, v.Item3 = 1, v.Item3)
                End If
                WireHoles(tr, btr, o, T_points, T_DEEP, True, T_minX.X, T_WireHole, 0, o.Y - v.Item1, True, v.Item3)
            Next
            tr.Commit()
            transversestartPoint = New Point3d(o.X + w + PanelGap, o.Y, 0)
        End Using
    End Sub

    ''' <summary>
    ''' One vertical board (纵板): V_points unfolded, as long as the board (its top end is the board's top).
    ''' Horizontal boards meeting it from either side (V_kakoukong_*, from their top to their bottom face)
    ''' get, in the skin they touch (left or right), the slots of their ends (T_and1_V, T_and2_V) and their
    ''' wire holes (V_WireHole, measured from their bottom face). An end against the top or bottom wall
    ''' (Usaid/Dsaid) gets that wall's slots, an end against another board (Vsaid_shang/Vsaid_xia) those
    ''' that line up between the two (V_and1_T, V_and2_T), the bottom end with the lower buckle; with
    ''' Page5/@RM all of these are pin holes, a crossing's at the middle of the board meeting it, and at a
    ''' board only those both boards hold.
    ''' </summary>
    Public Sub Vertical()
        Dim o As Point3d = VerticalstartPoint
        Dim shift As Double = -FrameShift(False)
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            Dim w As Double = DrawPanel(tr, btr, o, V_points, V_DEEP, False, height)
            Number(tr, btr, o, w, height)
            For Each top As Boolean In {True, False}
                Dim wall As Boolean = If(top, Usaid, Dsaid) = 1
                If Not wall AndAlso If(top, Vsaid_shang, Vsaid_xia) <> 1 Then Continue For
                Dim ref As Double = If(top, o.Y, o.Y - height)
                If F5Checkbox3 = True Then
                    Pins(tr, btr, o, V_points, V_DEEP, False, V_minY.Y, If(wall, V_Hole, Held(V_Hole, T_points, True)), shift, 0, SlotY(ref, top, KaWei1, Buckle1_kong) + Buckle1_kong / 2)
                Else
                    Slots(tr, btr, o, V_points, V_DEEP, False, V_minY.Y, If(wall, If(top, V_and1_UP, V_and1_LOWER), V_and1_T), VBuckle1ONList, If(wall, If(top, V_and2_UP, V_and2_LOWER), V_and2_T), VBuckle2ONList, shift, 0, ref, top, Not top)
                End If
            Next
            For Each t In V_kakoukong_left_UP.Zip(V_kakoukong_left_LOWER, Function(a, b) Tuple.Create(a, b, -1)).Concat(V_kakoukong_right_UP.Zip(V_kakoukong_right_LOWER, Function(a, b) Tuple.Create(a, b, 1)))
                If F5Checkbox3 = True Then
                    Pins(tr, btr, o, V_points, V_DEEP, False, V_minY.Y, T_Hole, shift, 0, o.Y - (t.Item1 + t.Item2) / 2, t.Item3)
                Else
                    Slots(tr, btr, o, V_points, V_DEEP, False, V_minY.Y, T_and1_V, TBuckle1ONList_V, T_and2_V, TBuckle2ONList_V, 0, 0, o.Y - t.Item2, False, False, t.Item3)
                End If
                WireHoles(tr, btr, o, V_points, V_DEEP, False, V_minY.Y, V_WireHole, 0, o.Y - t.Item2, False, t.Item3)
            Next
            tr.Commit()
            VerticalstartPoint = New Point3d(o.X + w + PanelGap, o.Y, 0)
        End Using
    End Sub

    ''' <summary>
    ''' The buckles themselves (卡扣): each buckle profile slots were cut for (Cut), the lower ones too,
    ''' drawn once below the panels on the laser layer, with the number of its slots. Pin holes
    ''' (Page5/@RM) take no buckle.
    ''' </summary>
    Public Sub box()
        Dim x As Double = leftstartPoint.X
        Dim y As Double = DvalueY - PanelGap
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            Dim profiles = {Buckle1Data, LOWER_Buckle1Data, Buckle2Data, LOWER_Buckle2Data}
            For k As Integer = 0 To profiles.Length - 1
                Dim outlines = profiles(k)
                If Cut(k) = 0 OrElse outlines Is Nothing OrElse outlines.Count = 0 Then Continue For
                Dim all = outlines.SelectMany(Function(l) l).Select(Function(v) v.Item1).ToList()
                Dim minX As Double = all.Min(Function(p) p.X)
                Dim maxX As Double = all.Max(Function(p) p.X)
                Dim maxY As Double = all.Max(Function(p) p.Y)
                For Each outline In outlines
                    Dim pl As New Polyline()
                    For i As Integer = 0 To outline.Count - 1
                        pl.AddVertexAt(i, New Point2d(x + outline(i).Item1.X - minX, y + outline(i).Item1.Y - maxY), outline(i).Item2, 0, 0)
                    Next
                    Append(tr, btr, pl, acColor_JG, layerName1)
                Next
                Dim note As New MText()
                note.SetDatabaseDefaults()
                note.TextHeight = If(Label_TextH1 > 0, Label_TextH1, 2.5)
                note.Location = New Point3d(x, y + note.TextHeight * 3, 0)
                note.Contents = "数量: " & Cut(k)
                Append(tr, btr, note, acColor_BQ, layerName4)
                x += maxX - minX + PanelGap
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws one outer wall and returns its unfolded width. The slots and holes sit on the faces the
    ''' section runs along the depth on (Y for the side walls, X for top and bottom), at their plain
    ''' distance along the section less the edge offset its helper sums over the bends before that face
    ''' (signed along the section's X or Y, so a flange walked towards the face gives its bends negated).
    ''' The boards' slots take the lower buckle on the bottom wall (lower).
    ''' </summary>
    Private Function WallPanel(o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, depthMin As Double, edge As Double, length As Double, inner As Double, hi As List(Of Double), lo As List(Of Double), and1 As List(Of Double), and2 As List(Of Double), holes As List(Of Double), wires As List(Of obmelia.PrileNor.WireHole), withPins As Boolean, lower As Boolean) As Double
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            Dim w As Double = DrawPanel(tr, btr, o, pts, deep, swap, length, True)
            Dim bottom As Double = o.Y - length
            For j As Integer = 0 To Math.Min(hi.Count, lo.Count) - 1
                Dim y0 As Double = bottom + inner + Math.Min(hi(j), lo(j))
                If withPins Then
                    Pins(tr, btr, o, pts, Nothing, swap, depthMin, holes, 0, -edge, y0 + Math.Abs(hi(j) - lo(j)) / 2)
                Else
                    Slots(tr, btr, o, pts, Nothing, swap, depthMin, and1, If(swap, VBuckle1ONList, TBuckle1ONList), and2, If(swap, VBuckle2ONList, TBuckle2ONList), 0, -edge, y0, False, lower)
                End If
                WireHoles(tr, btr, o, pts, Nothing, swap, depthMin, wires, -edge, y0, False)
            Next
            tr.Commit()
            Return w
        End Using
    End Function

    ''' <summary>
    ''' The corner slots at one end of a wall (top: where its length starts), where the wall across it
    ''' (across thick) meets it: the indices that line up between the two (UP_and*/Lower_and*), at the top
    ''' or bottom wall's slot positions (the same at an index as the side walls'), KaWei in from the end,
    ''' with the lower buckle at the bottom wall's corners. With Page5/@RM, pin holes (T_Hole, as on the
    ''' side walls) at the middle of the wall across.
    ''' </summary>
    Private Sub WallEnd(o As Point3d, pts As List(Of Point3d), swap As Boolean, depthMin As Double, edge As Double, length As Double, top As Boolean, across As Double, and1 As List(Of Double), and2 As List(Of Double), upper As Boolean, withPins As Boolean)
        Using tr As Transaction = StartDrawing()
            Dim btr As BlockTableRecord = ModelSpace(tr)
            If withPins Then
                Pins(tr, btr, o, pts, Nothing, swap, depthMin, T_Hole, 0, -edge, If(top, o.Y - across / 2, o.Y - length + across / 2))
            Else
                Slots(tr, btr, o, pts, Nothing, swap, depthMin, and1, If(upper, UPBuckle1ONList, LoBuckle1ONList), and2, If(upper, UPBuckle2ONList, LoBuckle2ONList), 0, -edge, If(top, o.Y, o.Y - length), top, Not upper)
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Where the boards sit inside the wall sections (AA1 of Share_Buckle1 for the side walls, AA2 for
    ''' top and bottom): a slot position in a wall's frame less this is the same place on the board.
    ''' </summary>
    Private Function FrameShift(sideWall As Boolean) As Double
        Dim a As Double = 0
        If sideWall Then
            If F3checkbox1 = True Then a = left_maxY.Y - left_minY.Y - (T_maxX.X - T_minX.X) - Tbias
            If F3checkbox2 = True Then a = Tbias
            If F3checkbox7 = True Then a = (left_maxY.Y - left_minY.Y - (T_maxX.X - T_minX.X)) / 2
        Else
            If F3checkbox3 = True Then a = up_maxX.X - up_minX.X - (V_maxY.Y - V_minY.Y) - Vbias
            If F3checkbox4 = True Then a = Vbias
            If F3checkbox8 = True Then a = (up_maxX.X - up_minX.X - (V_maxY.Y - V_minY.Y)) / 2
        End If
        Return a
    End Function

    ''' <summary>The lower edge of a slot high across and kaWei in from the line ref: above it, or below it when down.</summary>
    Private Function SlotY(ref As Double, down As Boolean, kaWei As Double, high As Double) As Double
        Return If(down, ref - kaWei - high, ref + kaWei)
    End Function

    ''' <summary>
    ''' Slots for the indices that line up (idx) at positions pos (from depthMin, moved by posShift into
    ''' this panel's frame), each Width long along the depth (ending at the position, or starting there
    ''' when the buckle is turned) and high across the panel from y0. Returns how many were cut.
    ''' </summary>
    Private Function BoardSlots(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, depthMin As Double, idx As List(Of Double), pos As List(Of Double), posShift As Double, xShift As Double, slotW As Double, turned As String, y0 As Double, high As Double, side As Integer) As Double
        Dim n As Double = 0
        If idx Is Nothing Then Return 0
        For Each k As Double In idx
            If k < 0 OrElse k >= pos.Count Then Continue For
            Dim p As Double = depthMin + pos(CInt(k)) + posShift
            Dim a As Double = If(CBool(turned), p, p - slotW)
            Dim u0 As Double = UAt(pts, deep, swap, a, side)
            Dim u1 As Double = UAt(pts, deep, swap, a + slotW, side)
            If Double.IsNaN(u0) OrElse Double.IsNaN(u1) Then Continue For
            AddRect(tr, btr, o.X + Math.Min(u0, u1) + xShift, y0, Math.Abs(u1 - u0), high, acColor_KKK, layerName1)
            n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' The slots of both buckles (their own indices and positions), KaWei in from the line ref: above
    ''' it, or below it when down. Counted for box() under the buckle (the lower one with lower).
    ''' </summary>
    Private Sub Slots(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, depthMin As Double, idx1 As List(Of Double), pos1 As List(Of Double), idx2 As List(Of Double), pos2 As List(Of Double), posShift As Double, xShift As Double, ref As Double, down As Boolean, lower As Boolean, Optional side As Integer = 0)
        Dim n1 As Double = BoardSlots(tr, btr, o, pts, deep, swap, depthMin, idx1, pos1, posShift, xShift, Buckle1_Width, Buckle1J_direction, SlotY(ref, down, KaWei1, Buckle1_kong), Buckle1_kong, side)
        Dim n2 As Double = BoardSlots(tr, btr, o, pts, deep, swap, depthMin, idx2, pos2, posShift, xShift, Buckle2_Width, Buckle2J_direction, SlotY(ref, down, KaWei2, Buckle2_kong), Buckle2_kong, side)
        Cut(If(lower, 1, 0)) += n1
        Cut(If(lower, 3, 2)) += n2
    End Sub

    ''' <summary>Pin holes (销孔, diameter Page5/Hole/@D) at the hole positions, on the line y.</summary>
    Private Sub Pins(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, depthMin As Double, holes As List(Of Double), posShift As Double, xShift As Double, y As Double, Optional side As Integer = 0)
        For Each h As Double In holes
            Dim x As Double = UAt(pts, deep, swap, depthMin + h + posShift, side)
            If Double.IsNaN(x) Then Continue For
            Append(tr, btr, New Circle(New Point3d(o.X + x + xShift, y, 0), Vector3d.ZAxis, hole_D / 2), acColor_KKK, layerName1)
        Next
    End Sub

    ''' <summary>
    ''' The wire holes (线孔) of the part meeting this one, as stored with its section: along the depth
    ''' from depthMin, across from its face at y0 (upwards, or downwards when down); round ones (shape 0)
    ''' as circles W across, the others as rectangles.
    ''' </summary>
    Private Sub WireHoles(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, depthMin As Double, wires As List(Of obmelia.PrileNor.WireHole), xShift As Double, y0 As Double, down As Boolean, Optional side As Integer = 0)
        For Each wh In wires
            Dim u0 As Double = UAt(pts, deep, swap, depthMin + wh.X, side)
            Dim u1 As Double = UAt(pts, deep, swap, depthMin + wh.X + wh.W, side)
            If Double.IsNaN(u0) OrElse Double.IsNaN(u1) Then Continue For
            Dim x As Double = o.X + Math.Min(u0, u1) + xShift
            Dim y As Double = If(down, y0 - wh.Y - wh.H, y0 + wh.Y)
            If wh.shape = 0 Then
                Append(tr, btr, New Circle(New Point3d(x + wh.W / 2, y + wh.H / 2, 0), Vector3d.ZAxis, wh.W / 2), acColor_KKK, layerName1)
            Else
                AddRect(tr, btr, x, y, wh.W, wh.H, acColor_KKK, layerName1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Outline, bend grooves and dimensions of a panel whose section is pts; returns the unfolded width. A
    ''' groove runs across the whole length (less a wall's end cuts) at every square bend: forward for a
    ''' convex bend, reverse for a concave one.
    ''' </summary>
    Private Function DrawPanel(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, length As Double, Optional wall As Boolean = False) As Double
        Dim u As List(Of Double) = Unfold(pts, deep, swap)
        Dim w As Double = If(u.Count > 0, u(u.Count - 1), 0)
        Dim d As List(Of Double) = Setback(pts, swap, wall)
        Dim joined As Boolean = wall AndAlso F2checkbox7 = True
        CutOutline(tr, btr, o, pts, u, d, length, joined AndAlso pts Is right_points, joined AndAlso pts Is left_points)
        For i As Integer = 1 To pts.Count - 2
            Dim turn As Integer = Bend(pts, i)
            If turn = 0 Then Continue For
            Groove(tr, btr, New Point3d(o.X + u(i), o.Y - d(i), 0), New Point3d(o.X + u(i), o.Y - length + d(i), 0), turn > 0 Xor swap)
        Next
        PanelDims(tr, btr, o, w, length)
        Area += w * length
        Widen(o, w, length)
        If o.X + w > maxBOX1 Then maxBOX1 = o.X + w
        Return w
    End Function

    ''' <summary>
    ''' The cut outline of a panel: along the top through the unfolded section points, back along the bottom,
    ''' each point set back from both ends by d. When the first and last section segments are both shorter
    ''' than Page6/EXlength/@Value1, 加单头 (STEN 1) lengthens the end and 加双头 (STEN 2) both ends by
    ''' Value2, each with its cut line (剪断线, Color6) where the panel ends when @Cut is on, as JM does. With
    ''' 左右一体 a side wall stays open at the end the back joins (jointAtStart/jointAtEnd).
    ''' </summary>
    Private Sub CutOutline(tr As Transaction, btr As BlockTableRecord, o As Point3d, pts As List(Of Point3d), u As List(Of Double), d As List(Of Double), length As Double, jointAtStart As Boolean, jointAtEnd As Boolean)
        Dim n As Integer = pts.Count
        Dim exS As Double = 0, exE As Double = 0
        If n > 1 AndAlso pts(0).DistanceTo(pts(1)) < Getthening AndAlso pts(n - 2).DistanceTo(pts(n - 1)) < Getthening Then
            If Onethening = True OrElse Twothening = True Then exE = lengthening
            If Twothening = True Then exS = lengthening
        End If
        If jointAtStart Then exS = 0
        If jointAtEnd Then exE = 0
        Dim top As New List(Of Point2d)
        Dim bottom As New List(Of Point2d)
        Dim mitred As Boolean = d.Any(Function(v) v <> 0)
        For i As Integer = 0 To n - 1
            If Not mitred AndAlso i > 0 AndAlso i < n - 1 Then Continue For
            Dim x As Double = o.X + u(i) - If(i = 0, exS, 0) + If(i = n - 1, exE, 0)
            top.Add(New Point2d(x, o.Y - d(i)))
            bottom.Add(New Point2d(x, o.Y - length + d(i)))
        Next
        bottom.Reverse()
        AddPoly(tr, btr, If(jointAtEnd, bottom.Concat(top), top.Concat(bottom)), Not (jointAtStart OrElse jointAtEnd))
        If JD_thening = False Then Return
        For Each i As Integer In {0, n - 1}
            If If(i = 0, exS, exE) = 0 Then Continue For
            Dim cut As New Line(New Point3d(o.X + u(i), o.Y - d(i) + 5, 0), New Point3d(o.X + u(i), o.Y - length + d(i) - 5, 0))
            cut.Linetype = "Continuous"
            Append(tr, btr, cut, acColor_JD, layerName2)
        Next
    End Sub

    ''' <summary>
    ''' How far each point of a wall's section is set back from the wall's ends: with 角度拼接 (Page2/@Splice
    ''' 1) its distance from the wall's face (the longest segment along the depth), the 45° cut where two
    ''' walls meet; otherwise, and on the boards, 0.
    ''' </summary>
    Private Function Setback(pts As List(Of Point3d), swap As Boolean, wall As Boolean) As List(Of Double)
        Dim face As Double = 0
        Dim longest As Double = -1
        For i As Integer = 1 To pts.Count - 1
            If Math.Abs(If(swap, pts(i).Y - pts(i - 1).Y, pts(i).X - pts(i - 1).X)) < valueRCha AndAlso pts(i - 1).DistanceTo(pts(i)) > longest Then
                longest = pts(i - 1).DistanceTo(pts(i))
                face = If(swap, pts(i).Y, pts(i).X)
            End If
        Next
        Return pts.Select(Function(p) If(wall AndAlso F2checkbox14 = True, Math.Abs(If(swap, p.Y, p.X) - face), 0.0)).ToList()
    End Function

    ''' <summary>A bend groove from p1 to p2: forward on Layer2, reverse on Layer3, dashed with Page6/@Dottedline (as JM).</summary>
    Private Sub Groove(tr As Transaction, btr As BlockTableRecord, p1 As Point3d, p2 As Point3d, forward As Boolean)
        Dim g As New Line(p1, p2)
        g.Linetype = If(Dash = True, "ACAD_ISO03W100", "Continuous")
        If forward Then
            Append(tr, btr, g, acColor_PC, layerName2)
        Else
            Append(tr, btr, g, acColor_PC_fan, layerName3)
        End If
        ALLPClength += p1.DistanceTo(p2)
    End Sub

    ''' <summary>
    ''' A board's number (Page5/NUM, with ONnum on: the prefix and the number bk gave the board) on its panel,
    ''' Texthight high, placed as bk places it on the board it was picked from, moved by Px and Py.
    ''' </summary>
    Private Sub Number(tr As Transaction, btr As BlockTableRecord, o As Point3d, w As Double, length As Double)
        If GetLabel_Text = False Then Return
        Dim t As New MText()
        t.SetDatabaseDefaults()
        t.TextHeight = Label_TextH
        t.Location = New Point3d(o.X + w / 2 - Label_TextH + Label_Text_X, o.Y - length / 2 + Label_TextH / 2 + Label_Text_Y, 0)
        t.Contents = Label_Text & Label_Value
        Append(tr, btr, t, Label_Color, layerName4)
    End Sub

    ''' <summary>The width along the top and the length down the left side, in the current (CalbeTor) style.</summary>
    Private Sub PanelDims(tr As Transaction, btr As BlockTableRecord, o As Point3d, w As Double, length As Double)
        Dim style As ObjectId = btr.Database.Dimstyle
        Dim across As New RotatedDimension()
        across.XLine1Point = o
        across.XLine2Point = New Point3d(o.X + w, o.Y, 0)
        across.DimLinePoint = New Point3d(o.X + w / 2, o.Y + 100, 0)
        across.DimensionStyle = style
        Append(tr, btr, across, acColor_BZX, layerName4)
        Dim down As New RotatedDimension()
        down.XLine1Point = o
        down.XLine2Point = New Point3d(o.X, o.Y - length, 0)
        down.DimLinePoint = New Point3d(o.X - 100, o.Y - length / 2, 0)
        down.Rotation = Math.PI / 2
        down.DimensionStyle = style
        Append(tr, btr, down, acColor_BZX, layerName4)
    End Sub

    ''' <summary>Widens the span of the drawing GetText places its note beside.</summary>
    Private Sub Widen(o As Point3d, w As Double, length As Double)
        If o.X + w > textstart_X Then textstart_X = o.X + w
        If o.Y > textstart_Y Then textstart_Y = o.Y
        If o.Y - length < DvalueY Then DvalueY = o.Y - length
    End Sub

    ''' <summary>
    ''' The unfolded position of every section point: each segment's length plus the groove offsets of the
    ''' square bends at its two ends, by the rules of the edge-offset helpers (side walls and vertical
    ''' boards as left/right; top, bottom and horizontal boards swapped, as lower/upper).
    ''' </summary>
    Private Function Unfold(pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean) As List(Of Double)
        Dim u As New List(Of Double)
        If pts.Count = 0 Then Return u
        u.Add(0)
        For i As Integer = 1 To pts.Count - 1
            u.Add(u(i - 1) + pts(i - 1).DistanceTo(pts(i)) + BendOffset(pts, deep, swap, i - 1) + BendOffset(pts, deep, swap, i))
        Next
        Return u
    End Function

    Private Function BendOffset(pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, i As Integer) As Double
        Dim turn As Integer = Bend(pts, i)
        If turn = 0 Then Return 0
        Dim h As Double = BaseOffset
        For Each d As DEEP In deep
            If i = d.position Then h = BaseOffset + d.value
        Next
        If turn > 0 Xor swap Then Return -h
        Return ConcaveOffset(h)
    End Function

    ''' <summary>+1 for a square counter-clockwise bend at point i, -1 for a clockwise one, 0 otherwise.</summary>
    Private Function Bend(pts As List(Of Point3d), i As Integer) As Integer
        If i < 1 OrElse i > pts.Count - 2 Then Return 0
        Dim v1 As Vector3d = pts(i) - pts(i - 1)
        Dim v2 As Vector3d = pts(i + 1) - pts(i)
        If v1.Length = 0 OrElse v2.Length = 0 Then Return 0
        Dim angle As Double = Math.Round(Math.Acos(Math.Max(-1, Math.Min(1, v1.DotProduct(v2) / (v1.Length * v2.Length)))) * 180 / Math.PI, 2)
        If angle <> 90 Then Return 0
        Return If(v1.X * v2.Y - v1.Y * v2.X > 0, 1, -1)
    End Function

    ''' <summary>
    ''' The unfolded position of the depth coordinate p on the first section segment running along the depth
    ''' (Y, or X for the swapped sections) that holds it, or NaN. With deep it counts the bend offsets as Unfold does; without, the
    ''' plain length along the section. With side 1 or -1 it takes, of the segments holding p, the one furthest
    ''' across to that side: a board's top (or right) skin, or its bottom (or left) one.
    ''' </summary>
    Private Function UAt(pts As List(Of Point3d), deep As List(Of DEEP), swap As Boolean, p As Double, Optional side As Integer = 0) As Double
        Dim run As Double = 0
        Dim found As Double = Double.NaN, skin As Double
        For i As Integer = 1 To pts.Count - 1
            Dim a As Double = If(swap, pts(i - 1).X, pts(i - 1).Y)
            Dim b As Double = If(swap, pts(i).X, pts(i).Y)
            Dim across As Double = If(swap, pts(i).Y - pts(i - 1).Y, pts(i).X - pts(i - 1).X)
            Dim start As Double = run
            If deep IsNot Nothing Then start += BendOffset(pts, deep, swap, i - 1)
            If Math.Abs(across) < valueRCha AndAlso p >= Math.Min(a, b) AndAlso p <= Math.Max(a, b) Then
                If side = 0 Then Return start + Math.Abs(p - a)
                Dim c As Double = If(swap, pts(i).Y, pts(i).X)
                If Double.IsNaN(found) OrElse side * c > side * skin Then found = start + Math.Abs(p - a) : skin = c
            End If
            run += pts(i - 1).DistanceTo(pts(i))
            If deep IsNot Nothing Then run += BendOffset(pts, deep, swap, i - 1) + BendOffset(pts, deep, swap, i)
        Next
        Return found
    End Function

    ''' <summary>
    ''' The pin holes (in the walls' frame, as T_Hole and V_Hole) the board with the section pts holds too: at a
    ''' board's end against another board only these are drilled, so each has its partner on the other part.
    ''' </summary>
    Private Function Held(holes As List(Of Double), pts As List(Of Point3d), swap As Boolean) As List(Of Double)
        Return holes.Where(Function(h) Not Double.IsNaN(UAt(pts, Nothing, swap, If(swap, T_minX.X, V_minY.Y) + h - FrameShift(swap)))).ToList()
    End Function

    Private Function StartDrawing() As Transaction
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
    End Function

    Private Function ModelSpace(tr As Transaction) As BlockTableRecord
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Return tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
    End Function

    Private Sub Append(tr As Transaction, btr As BlockTableRecord, e As Entity, color As Integer, layer As String)
        e.ColorIndex = color
        If Not String.IsNullOrEmpty(layer) Then e.Layer = layer
        btr.AppendEntity(e)
        tr.AddNewlyCreatedDBObject(e, True)
    End Sub

    Private Sub AddPoly(tr As Transaction, btr As BlockTableRecord, pts As IEnumerable(Of Point2d), closed As Boolean)
        Dim p As New Polyline()
        For Each v As Point2d In pts
            p.AddVertexAt(p.NumberOfVertices, v, 0, 0, 0)
        Next
        p.Closed = closed
        Append(tr, btr, p, acColor_JG, layerName1)
    End Sub

    Private Sub AddRect(tr As Transaction, btr As BlockTableRecord, x As Double, y As Double, w As Double, h As Double, color As Integer, layer As String)
        Dim p As New Polyline()
        p.AddVertexAt(0, New Point2d(x, y), 0, 0, 0)
        p.AddVertexAt(1, New Point2d(x + w, y), 0, 0, 0)
        p.AddVertexAt(2, New Point2d(x + w, y + h), 0, 0, 0)
        p.AddVertexAt(3, New Point2d(x, y + h), 0, 0, 0)
        p.Closed = True
        Append(tr, btr, p, color, layer)
    End Sub
End Class
End Namespace
