' Unfolds a bent profile into a flat pattern: open_p walks the vertices of poly.Poly_red segment
' by segment and draws into model space of the active drawing the outline edges, bend or cut
' lines, optional start and end extensions, per-segment and overall dimensions, an area note and a
' label. Two cursor points (Bt_hz and Bt_line2_last_line2) and two running positions (PC_JZ1 and
' PC_JZ2) advance along X by each segment's flat length. Values such as tyvalue3, last_bulg and
' the n_PCmove flags carry one segment's result into the next. Straight segments and arc segments
' take separate branches, each passing the running points and output variables to helper methods
' of the class. Everything is added in one transaction committed as the last step, by which time
' the shared totals AllPCL, AllArea, Snum, jianju_X and jianju_Y have been updated.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports obmelia.PrileNor

Partial Public Class Sheet_Metal


#Region "展开"
    ''' <summary>
    ''' poly supplies the red and white polylines, thicknesses, end angles, part count and label
    ''' text. Deepen is only forwarded to GETcc. section = 2 turns on the per-segment dimensions,
    ''' the overall width dimension and the entities from indicate or newindicate. The method writes
    ''' only to the active document's model space and to shared fields.
    ''' </summary>
    Public Sub open_p(poly As PolyPT, Deepen As List(Of Line), section As Integer)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim shangkuandu_X As Double
        Dim shangkuandu_Y As Double
        Dim leftover As Double
        Dim thickness As Double
        Dim PCBJ As Double
        ' This call is the only place shangkuandu_X and shangkuandu_Y are given values before they
        ' are read, and its return value sets the vertical gap between the two starting points.
        ' PCBJ starts at zero and sums the lengths of the counted bend lines drawn below.
        thickness = GETfirst(poly, shangkuandu_X, shangkuandu_Y)
        PCBJ = 0
        ' leftover, from GETAN, scales the per-segment dimension layout: spt sits 3 × leftover
        ' left of the profile start and ipt sits leftover below it. With a start of (100, 50) and
        ' leftover 2, spt is (94, 50) and ipt is (100, 48); ipt then drops another 3 × leftover
        ' after every segment so the dimension rows stack downward.
        leftover = GETAN(poly, thickness)
        Dim spt As New Point3d(poly.StartPoint.X - leftover * 3, poly.StartPoint.Y, 0)
        Dim ipt As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - leftover, 0)
        ' The guard compares shangkuandu_X with poly.Thickness, not with the thickness returned
        ' above. It runs before any transaction is started, so on failure only the message is
        ' written: nothing is drawn and none of the shared totals or counters change.
        If (shangkuandu_X <= poly.Thickness) Then
            ed.WriteMessage("料长不合理，请调整长度 ")
            Exit Sub
        End If
        ' Every entity of this call is added through this one transaction, and it is committed
        ' only as the last step. If an exception leaves the Using block first, the transaction is
        ' disposed without a commit and AutoCAD rolls back everything appended here.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' The loop walks the vertices and bulges of the red polyline. The white polyline is
            ' only read to compare arc radii and to pass matching vertices to GETcc and GETARCcc.
            Dim poly1 As Polyline = poly.Poly_red
            Dim qzx As Double
            ' The two starting points are thickness apart vertically: with a start of (0, 0),
            ' shangkuandu_Y 30 and thickness 2 they are (0, -30) and (0, -32). Both act as cursors
            ' that move to each segment's end points at the bottom of the loop.
            Dim Bt_hz As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - shangkuandu_Y, 0)
            Dim Btys_line1 As New Point3d
            Dim Bt_line2_last_line2 As New Point3d(Bt_hz.X, Bt_hz.Y - thickness, 0)
            Dim Btys_line2 As New Point3d

            Dim ExF_1down As Boolean = False
            Dim ExF_last As Boolean = False
            ' When NOpc is True, GETEXlen is not called, so both extension flags stay False and
            ' neither the start extension nor the end extension is drawn.
            If NOpc = False Then
                GETEXlen(poly1, ExF_1down, ExF_last)
            End If

            ' For the start extension, two horizontal lines EXvalue2 long leave both starting
            ' points, a short line joins their starts, and with EXlineK a marker line is added
            ' across their far ends.
            If ExF_1down = True Then

                Dim line0 As New Line(Bt_hz, New Point3d(Bt_hz.X + EXvalue2, Bt_hz.Y, 0))
                Dim line1 As New Line(Bt_line2_last_line2, New Point3d(Bt_line2_last_line2.X + EXvalue2, Bt_line2_last_line2.Y, 0))
                line0.Layer = layerName1
                line1.Layer = layerName1
                ' With Bylayer1 False, the outline colour acColor_JG and the Continuous linetype
                ' are set explicitly; with True only the layer is set, and colour and linetype
                ' come from it. The same rule holds for every entity on layerName1 below.
                If Bylayer1 = False Then
                    line0.ColorIndex = acColor_JG
                    line1.ColorIndex = acColor_JG
                    line0.Linetype = "Continuous"
                    line1.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(line0)
                trans.AddNewlyCreatedDBObject(line0, True)
                acBlkTblRec.AppendEntity(line1)
                trans.AddNewlyCreatedDBObject(line1, True)

                Dim line2 As New Line(line0.StartPoint, line1.StartPoint)
                line2.Layer = layerName1
                If Bylayer1 = False Then
                    line2.ColorIndex = acColor_JG
                    line2.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(line2)
                trans.AddNewlyCreatedDBObject(line2, True)

                If EXlineK = True Then
                    ' The marker runs from 5 units above line0's end to 5 units below line1's end,
                    ' so it overshoots the extension ends by a fixed 5 drawing units, whatever the
                    ' thickness or leftover.
                    Dim line3 As New Line(New Point3d(line0.EndPoint.X, line0.EndPoint.Y + 5, 0), New Point3d(line1.EndPoint.X, line1.EndPoint.Y - 5, 0))
                    line3.Layer = layerName2
                    If Bylayer2 = False Then
                        line3.ColorIndex = acColor_JD
                        line3.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(line3)
                    trans.AddNewlyCreatedDBObject(line3, True)
                End If
                ' Moving the cursors here makes PC_JZ1 to PC_JZ4, the dimVertex points and every
                ' later segment start at the extension's far end, shifting the whole flat pattern
                ' EXvalue2 to the right.
                Bt_hz = line0.EndPoint
                Bt_line2_last_line2 = line1.EndPoint
            End If

            If ExF_1down = False Then

                ' Without a start extension, the pattern begins with a single line closing the gap
                ' between the two starting points.
                Dim line1 As New Line(Bt_hz, Bt_line2_last_line2)
                line1.Layer = layerName1
                If Bylayer1 = False Then
                    line1.ColorIndex = acColor_JG
                    line1.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(line1)
                trans.AddNewlyCreatedDBObject(line1, True)
            End If
            ' PC_JZ1 and PC_JZ2 advance with each segment, while PC_JZ3 and PC_JZ4 keep the
            ' starting positions for the straight edges and the overall width dimension after the
            ' loop. The dimVertex points are refreshed by GETANhightandlow on every pass and later
            ' decide where the vertical dimensions go.
            Dim PC_JZ1 As Point3d = Bt_hz
            Dim PC_JZ2 As Point3d = Bt_line2_last_line2
            Dim PC_JZ3 As Point3d = Bt_hz
            Dim PC_JZ4 As Point3d = Bt_line2_last_line2
            Dim dimVertex1 As Point3d = Bt_hz
            Dim dimVertex2 As Point3d = Bt_line2_last_line2
            Dim dimVertex3 As Point3d = Bt_hz
            Dim dimVertex4 As Point3d = Bt_line2_last_line2
            ' These values survive between passes. On one straight segment, GETlineEN1 and
            ' GETlineEN2 can raise the n_PCmove flags and set the n_PCstartPT points. The next
            ' straight segment then draws the matching connecting line and lowers the flag again.
            Dim n_PCmove1 As Boolean = False
            Dim n_PCmove2 As Boolean = False
            Dim n_PCstartPT1 As New Point3d
            Dim n_PCstartPT2 As New Point3d
            Dim n_arcL1 As Boolean = False
            Dim n_arcL2 As Boolean = False
            Dim n1 As Integer = 0
            Dim tyvalue3 As Double '切割给下限差
            ' nextbulge is refreshed only while a following segment exists. On the last pass it
            ' still holds the value read one pass earlier, which is the last segment's own bulge,
            ' or 0 when the polyline has just two vertices. last_bulg records the previous
            ' segment's bulge.
            Dim nextbulge As Double
            Dim last_bulg As Double
            Dim Bt_line1_last_line1 As New Point3d
            Dim Bt_line1_last_line2 As New Point3d
            ' An open polyline with N vertices has N - 1 segments, one per pass here; with fewer
            ' than two vertices the loop body never runs.
            For i As Integer = 0 To poly1.NumberOfVertices - 2
                Dim point1 As Point3d = poly1.GetPoint3dAt(i)
                Dim point2 As Point3d = poly1.GetPoint3dAt(i + 1)
                Dim bulge As Double = poly1.GetBulgeAt(i)
                If i < poly1.NumberOfVertices - 2 Then
                    nextbulge = poly1.GetBulgeAt(i + 1)
                End If
                Dim jzty_baozhengdian As New Point3d

                ' For a straight segment, the flat length is the chord between the two vertices,
                ' corrected by qzx for this bend and by tyvalue3, which carries the most recent
                ' straight segment's qzx.
                If bulge = 0 Then
                    Dim pochang As Double = New Line(point1, point2).Length
                    ' With PrecisionINL = -1 the length is rounded to Precision + 1 decimals; for
                    ' example, Precision 2 turns 12.34567 into 12.346.
                    If PrecisionINL = -1 Then
                        pochang = Math.Round(pochang, Precision + 1)
                    End If
                    Dim Dv2 As Double = 0
                    Dim FZDircstring As String = "无"
                    ' direction fills Dv2 and FZDircstring only when a vertex i + 2 exists;
                    ' otherwise they keep 0 and "无".
                    If i + 1 <= poly1.NumberOfVertices - 2 Then
                        direction(point1, point2, poly1.GetPoint3dAt(i + 2), Dv2, FZDircstring)
                    End If

                    ' qzx is cleared for every straight segment. It is then passed to GETcc when a
                    ' straight segment follows, or set by projecting the offset arc's start onto
                    ' this segment when an arc follows.
                    qzx = 0
                    Dim Dv As Double
                    Dim FZDirc As String
                    ' When a straight segment follows, n1 is cleared before GETcc, which receives
                    ' the fold direction, Dv2, both thicknesses, Deepen and the matching red and
                    ' white vertices. n1 afterwards picks the DP layer branch for this segment's
                    ' line.
                    If nextbulge = 0 Then
                        n1 = 0
                        GETcc(FZDircstring, Dv2, qzx, poly.Thickness, poly.RMthickness, Deepen, point2, poly.Poly_white.GetPoint3dAt(i + 1), n1)
                    Else
                        ' When an arc follows, P records whether the red arc at i + 1 is tighter
                        ' than the white one. Together with NOpc, M201 and M304, P decides how far
                        ' the whole red polyline is offset, and only the first resulting curve is
                        ' read as R_pl.
                        Dim PCArc As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i + 1)
                        Dim PCArc1 As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i + 1)

                        Dim P As Boolean = False
                        If PCArc.Radius < PCArc1.Radius Then
                            P = True
                        End If
                        Dim line_clps As DBObjectCollection
                        Dim R_pl As Polyline
                        ' With NOpc False and P True, both M201 and M304 use -RMthickness. With P
                        ' False, M201 uses -(Thickness - RMthickness) and M304 uses -RMthickness,
                        ' and the M304 assignment wins when both flags are set. With NOpc True, P
                        ' True uses -(Thickness - RMthickness) and P False uses -RMthickness.
                        If NOpc = False Then
                            If P = True Then
                                If M201 = True Then
                                    Dim RCC = CType(poly.Poly_red, Curve)
                                    line_clps = RCC.GetOffsetCurves(-poly.RMthickness)
                                End If
                                If M304 = True Then
                                    Dim RCC = CType(poly.Poly_red, Curve)
                                    line_clps = RCC.GetOffsetCurves(-poly.RMthickness)
                                End If
                            End If
                            If P = False Then
                                If M201 = True Then
                                    Dim RCC = CType(poly.Poly_red, Curve)
                                    line_clps = RCC.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                                End If
                                If M304 = True Then
                                    Dim RCC = CType(poly.Poly_red, Curve)
                                    line_clps = RCC.GetOffsetCurves(-poly.RMthickness)
                                End If
                            End If

                        End If
                        If NOpc = True Then
                            If P = True Then
                                Dim RCC = CType(poly.Poly_red, Curve)
                                line_clps = RCC.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                            End If
                            If P = False Then
                                Dim RCC = CType(poly.Poly_red, Curve)
                                line_clps = RCC.GetOffsetCurves(-poly.RMthickness)
                            End If
                        End If
                        If line_clps.Count > 0 Then
                            R_pl = TryCast(line_clps.Item(0), Polyline)
                        End If
                        ' Vertex i + 1 of the offset polyline is read as the start of the offset
                        ' counterpart of the following arc, so the offset is expected to keep the
                        ' red polyline's vertex numbering.
                        Dim Rarc_p As CircularArc2d = R_pl.GetArcSegment2dAt(i + 1)
                        Dim R_pl_start As Point3d = R_pl.GetPoint3dAt(i + 1)
                        Dim R_pl_end As Point3d = R_pl.GetPoint3dAt(i + 2)
                        Dim Rarc_startangle1 As Double = Math.Atan2(R_pl_start.Y - Rarc_p.Center.Y, R_pl_start.X - Rarc_p.Center.X)
                        Dim Rarc_startangle2 As Double = Math.Atan2(R_pl_end.Y - Rarc_p.Center.Y, R_pl_end.X - Rarc_p.Center.X)
                        Dim Rarc_length As Double = 0
                        If i < poly.Poly_red.NumberOfVertices - 2 Then
                            ' The distance from point2 to that offset start is projected onto this
                            ' segment: Rlineout × sin(90 - Dv) equals Rlineout × cos(Dv), with Dv
                            ' in degrees. With Rlineout 2 and Dv 60 the projection is 1 and qzx
                            ' becomes 1. With Dv 120 it is again 1 but qzx becomes -1. Exactly 90
                            ' leaves qzx at 0.
                            Dim Rlineout As Double = New Line(point2, R_pl_start).Length

                            direction(point1, point2, R_pl_start, Dv, FZDirc)
                            If Dv < 90 Then
                                Rarc_length = Rlineout * Math.Sin((90 - Dv) * Math.PI / 180)
                                qzx = Rarc_length
                            End If
                            If Dv > 90 Then
                                Rarc_length = Rlineout * Math.Sin((Dv - 90) * Math.PI / 180)
                                qzx = -Rarc_length
                            End If
                        End If
                        ' DisposeCurves receives the whole offset collection after R_pl has been
                        ' read. R_pl is one of its items, so it is not used after this point.
                        DisposeCurves(line_clps)

                    End If
                    '切割下限
                    tyvalue3 = Math.Round(tyvalue3, Precision + 1)
                    ' qzx here and tyvalue3 on the line above are rounded to Precision + 1
                    ' decimals before they enter the X advance, matching the rounding applied to
                    ' pochang under PrecisionINL = -1.
                    qzx = Math.Round(qzx, Precision + 1)

                    Dim yjtySling As Double = 0
                    Dim ytySling2 As Double = 0
                    Dim yjtySling_D As Double = 0
                    Dim ytySling2_D As Double = 0
                    Dim pochang_D As Double = 0
                    ' GETYlenght fills the two vertical shifts for this segment. When a next
                    ' segment exists, the same call fills the _D values for it, and pochang_D is
                    ' that segment's chord length, measured straight even when it is an arc. On
                    ' the last segment all _D values stay 0.
                    GETYlenght(point1, point2, poly, yjtySling, ytySling2)
                    If i < poly1.NumberOfVertices - 2 Then
                        Dim point3 As Point3d = poly1.GetPoint3dAt(i + 2)
                        GETYlenght(point2, point3, poly, yjtySling_D, ytySling2_D)
                        pochang_D = New Line(point2, point3).Length
                    End If
                    Dim Dy11 As Double = 0
                    Dim Dy12 As Double = 0
                    ' GETYstart receives the current and next segment's shifts, both corrections,
                    ' the cursors, PC_JZ1 and nextbulge. Dy11 and Dy12 from it are consumed later
                    ' by GETYend.
                    GETYstart(yjtySling, yjtySling_D, ytySling2, ytySling2_D, tyvalue3, qzx, Dy11, Dy12, Bt_hz, Bt_line2_last_line2, PC_JZ1, nextbulge)


                    Dim BZY1 As Double = 0
                    Dim BZY2 As Double = 0
                    ' BZY1 and BZY2 from GETpcbuzheng move only the ends of this segment's bend
                    ' line (PCzx1 and PCzx2); they do not change PC_JZ1 or PC_JZ2.
                    GETpcbuzheng(poly, yjtySling, ytySling2, yjtySling_D, ytySling2_D, pochang, pochang_D, BZY1, BZY2, qzx)
                    Dim PC_ZX1 As New Point3d '偏差重合
                    Dim PC_ZX2 As New Point3d '偏差重合
                    If n_arcL1 = True Then
                        PC_ZX1 = PC_JZ1

                    End If
                    If n_arcL2 = True Then
                        PC_ZX2 = PC_JZ2
                    End If
                    ' X advances by the chord plus this bend's qzx plus tyvalue3 from the previous
                    ' straight segment, so each correction is added on both sides of its bend.
                    ' With PC_JZ1 at (0, -30), pochang 100, qzx 1.5, tyvalue3 -0.5 and yjtySling
                    ' 0.2, PC_JZ1 becomes (101, -30.2). PC_JZ2 moves up by ytySling2 instead of
                    ' down.
                    PC_JZ1 = New Point3d(PC_JZ1.X + pochang + qzx + tyvalue3, PC_JZ1.Y - yjtySling, 0) '下限标注
                    PC_JZ2 = New Point3d(PC_JZ2.X + pochang + qzx + tyvalue3, PC_JZ2.Y + ytySling2, 0) '下限
                    ' PCzx1 is raised by BZY1 and PCzx2 is lowered by BZY2; with BZY1 0.3 and
                    ' PC_JZ1 at (101, -30.2), PCzx1 is (101, -29.9).
                    Dim PCzx1 As New Point3d(PC_JZ1.X, PC_JZ1.Y + BZY1, 0) '切割偏差
                    Dim PCzx2 As New Point3d(PC_JZ2.X, PC_JZ2.Y - BZY2, 0) '切割偏差

                    ' The line between PCzx1 and PCzx2 is drawn for every segment when NOpc is
                    ' False, but only for the last segment when NOpc is True. On the last segment
                    ' it is skipped when an end extension exists, because the extension block
                    ' below then closes the pattern at the extension's far end.
                    If (NOpc = False Or i = poly1.NumberOfVertices - 2) AndAlso (i < poly1.NumberOfVertices - 2 Or ExF_last = False) Then
                        Dim CTPCBZ_line As New Line(PCzx1, PCzx2)
                        ' The last segment's line is the closing edge of the outline, so it takes
                        ' the outline layer and colour; every earlier one is a bend line on a fold
                        ' layer.
                        If i = poly1.NumberOfVertices - 2 Then
                            CTPCBZ_line.Layer = layerName1
                            If Bylayer1 = False Then
                                CTPCBZ_line.ColorIndex = acColor_JG
                                CTPCBZ_line.Linetype = "Continuous"
                            End If
                        Else

                            ' With n1 = 0 the layer follows the fold direction only; if
                            ' FZDircstring is neither "左折" nor "右折", Layer is not assigned here.
                            If n1 = 0 Then
                                If FZDircstring = "左折" Then
                                    CTPCBZ_line.Layer = layerName2
                                End If
                                If FZDircstring = "右折" Then
                                    CTPCBZ_line.Layer = layerName3
                                End If

                            Else
                                ' For n1 from 1 to 3, the matching DP layer and colour replace the
                                ' fold-direction layer only when that DP layer name is not empty.
                                ' Otherwise the left or right fold layer is used as for n1 = 0.
                                Select Case n1
                                    Case 1
                                        If DPlayerName1 = "" Then
                                            If FZDircstring = "左折" Then
                                                CTPCBZ_line.Layer = layerName2
                                            End If
                                            If FZDircstring = "右折" Then
                                                CTPCBZ_line.Layer = layerName3
                                            End If
                                        Else
                                            CTPCBZ_line.Layer = DPlayerName1
                                            CTPCBZ_line.ColorIndex = DPColor1
                                        End If

                                    Case 2
                                        If DPlayerName2 = "" Then
                                            If FZDircstring = "左折" Then
                                                CTPCBZ_line.Layer = layerName2
                                            End If
                                            If FZDircstring = "右折" Then
                                                CTPCBZ_line.Layer = layerName3
                                            End If
                                        Else
                                            CTPCBZ_line.Layer = DPlayerName2
                                            CTPCBZ_line.ColorIndex = DPColor2
                                        End If

                                    Case 3
                                        If DPlayerName3 = "" Then
                                            If FZDircstring = "左折" Then
                                                CTPCBZ_line.Layer = layerName2
                                            End If
                                            If FZDircstring = "右折" Then
                                                CTPCBZ_line.Layer = layerName3
                                            End If
                                        Else
                                            CTPCBZ_line.Layer = DPlayerName3
                                            CTPCBZ_line.ColorIndex = DPColor3
                                        End If

                                End Select
                            End If

                            ' When a straight segment follows and Bylayer2 is False, the fold
                            ' colour is applied (for n1 = 0 only, so a DP colour set above is
                            ' kept), along with the dashed or Continuous linetype. The length is
                            ' added to PCBJ whatever Bylayer2 is. When an arc follows, the line
                            ' gets colour 8 even with Bylayer2 True and is not counted.
                            If nextbulge = 0 Then
                                If Bylayer2 = False Then
                                    If n1 = 0 Then
                                        If FZDircstring = "左折" Then
                                            CTPCBZ_line.ColorIndex = acColor_PC
                                        End If
                                        If FZDircstring = "右折" Then
                                            CTPCBZ_line.ColorIndex = acColor_PC_fan
                                        End If
                                    End If
                                    '折弯偏差层
                                    If Dash = True Then
                                        CTPCBZ_line.Linetype = "ACAD_ISO03W100"
                                    End If
                                    If Dash = False Then
                                        CTPCBZ_line.Linetype = "Continuous"
                                    End If

                                End If
                                '切割偏差层
                                PCBJ = PCBJ + CTPCBZ_line.Length
                            Else
                                CTPCBZ_line.ColorIndex = 8

                            End If
                        End If
                        acBlkTblRec.AppendEntity(CTPCBZ_line)
                        trans.AddNewlyCreatedDBObject(CTPCBZ_line, True)
                    End If
                    Dim R As Double
                    Dim D As Double
                    ' With NOpc True, the full bend line is replaced by two short ticks on every
                    ' segment but the last. One runs downward, starting R below PCzx1, for length
                    ' D; the other runs upward, starting R above PCzx2. With R 3, D 5 and PCzx1 at
                    ' (101, -30), the first tick runs from (101, -33) to (101, -38).
                    If NOpc = True And i < (poly1.NumberOfVertices - 2) Then
                        ' Right folds use FDBbj and FDBlength, and left folds use ZDBbj and
                        ' ZDBlength. R and D are declared without an initializer inside the loop
                        ' body, and a VB local of that kind keeps its value from the previous
                        ' pass, so a segment whose direction is neither fold reuses the previous
                        ' values.
                        If FZDircstring = "右折" Then
                            R = FDBbj
                            D = FDBlength
                        End If
                        If FZDircstring = "左折" Then
                            R = ZDBbj
                            D = ZDBlength
                        End If

                        Dim line0 As New Line(New Point3d(PCzx1.X, PCzx1.Y - R, 0), New Point3d(PCzx1.X, PCzx1.Y - R - D, 0))
                        Dim line1 As New Line(New Point3d(PCzx2.X, PCzx2.Y + R, 0), New Point3d(PCzx2.X, PCzx2.Y + R + D, 0))

                        If FZDircstring = "左折" Then
                            line0.Layer = layerName2
                        End If
                        If FZDircstring = "左折" Then
                            line1.Layer = layerName2
                        End If
                        If FZDircstring = "右折" Then
                            line0.Layer = layerName3
                        End If
                        If FZDircstring = "右折" Then
                            line1.Layer = layerName3
                        End If
                        ' Unless Bylayer2 is True, the ticks take the fold colour when a straight
                        ' segment follows and colour 8 when an arc follows, in both cases with the
                        ' Continuous linetype.
                        If Bylayer2 = False Then

                            If nextbulge = 0 Then
                                If FZDircstring = "左折" Then
                                    line0.ColorIndex = acColor_PC
                                    line1.ColorIndex = acColor_PC
                                End If
                                If FZDircstring = "右折" Then
                                    line0.ColorIndex = acColor_PC_fan
                                    line1.ColorIndex = acColor_PC_fan
                                End If
                            Else
                                line0.ColorIndex = 8
                                line1.ColorIndex = 8
                            End If
                            line1.Linetype = "Continuous"
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                        acBlkTblRec.AppendEntity(line1)
                        trans.AddNewlyCreatedDBObject(line1, True)
                    End If
                    ' For the end extension on the last segment (only when NOpc is False),
                    ' horizontal lines EXvalue2 long leave PCzx1 and PCzx2, one line joins their
                    ' far ends, and with EXlineK a marker is drawn 5 units beyond the near ends.
                    ' The far end of Ex1 is kept in jzty_baozhengdian so that the last per-segment
                    ' dimension measures to it.
                    If ExF_last = True And i = poly1.NumberOfVertices - 2 And NOpc = False Then
                        Dim Ex1 As New Line(New Point3d(PCzx1.X, PCzx1.Y, 0), New Point3d(PCzx1.X + EXvalue2, PCzx1.Y, 0))
                        Dim Ex2 As New Line(New Point3d(PCzx2.X, PCzx2.Y, 0), New Point3d(PCzx2.X + EXvalue2, PCzx2.Y, 0))

                        Ex1.Layer = layerName1
                        Ex2.Layer = layerName1
                        If Bylayer1 = False Then
                            Ex1.ColorIndex = acColor_JG
                            Ex1.Linetype = "Continuous"
                            Ex2.ColorIndex = acColor_JG
                            Ex2.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(Ex1)
                        trans.AddNewlyCreatedDBObject(Ex1, True)
                        acBlkTblRec.AppendEntity(Ex2)
                        trans.AddNewlyCreatedDBObject(Ex2, True)
                        Dim line0 As New Line(Ex1.EndPoint, Ex2.EndPoint)
                        line0.Layer = layerName1

                        If Bylayer1 = False Then
                            line0.ColorIndex = acColor_JG
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                        If EXlineK = True Then
                            Dim line3 As New Line(New Point3d(Ex1.StartPoint.X, Ex1.StartPoint.Y + 5, 0), New Point3d(Ex2.StartPoint.X, Ex2.StartPoint.Y - 5, 0))
                            line3.Layer = layerName2
                            If Bylayer2 = False Then
                                line3.ColorIndex = acColor_JD
                                line3.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(line3)
                            trans.AddNewlyCreatedDBObject(line3, True)
                        End If

                        jzty_baozhengdian = Ex1.EndPoint
                    End If
                    ' GETYend receives the cursors, PC_JZ1, Dy11 and Dy12, the vertical shifts and
                    ' nextbulge along with Btys_line1 and Btys_line2, which become the next
                    ' cursors at the bottom of the loop.
                    GETYend(Btys_line1, Btys_line2, PC_JZ1, Bt_hz, Bt_line2_last_line2, Dy11, Dy12, yjtySling, ytySling2, nextbulge)

                    ' QDzx1 and QDzx2 are the start of this segment's sloped edges. Btys_line11
                    ' and Btys_21 copy the end points here, before GETlineEN1/2 or their arc
                    ' variants, which receive both the end point and its copy.
                    Dim QDzx1 As Point3d = Bt_hz
                    Dim QDzx2 As Point3d = Bt_line2_last_line2 '切割重合
                    Dim Btys_line11 As Point3d = Btys_line1
                    Dim Btys_21 As Point3d = Btys_line2
                    ' A connection armed on the previous straight segment is drawn now, from this
                    ' segment's start to n_PCstartPT1, and the flag is cleared so it is drawn only
                    ' once. A negative tyvalue3 first moves the start right by 2 × |tyvalue3| and
                    ' along the slope yjtySling / pochang: with tyvalue3 -0.5, yjtySling 2 and
                    ' pochang 100 it moves by (+1, -0.02).
                    If n_PCmove1 = True Then


                        If tyvalue3 < 0 Then
                            Dim tyjiaodu As Double = Math.Atan(yjtySling / pochang)
                            Dim tyYL As Double = tyvalue3 * 2 * Math.Tan(tyjiaodu)
                            QDzx1 = New Point3d(Bt_hz.X - tyvalue3 * 2, Bt_hz.Y + tyYL, 0)
                        End If
                        Dim tyline As New Line(QDzx1, n_PCstartPT1)
                        tyline.Layer = layerName1
                        If Bylayer1 = False Then
                            tyline.ColorIndex = acColor_JG
                            tyline.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(tyline)
                        trans.AddNewlyCreatedDBObject(tyline, True)
                        n_PCmove1 = False
                    End If
                    ' This works as above for the second edge, except that the Y shift is
                    ' subtracted: with the same numbers, QDzx2 moves by (+1, +0.02).
                    If n_PCmove2 = True Then


                        If tyvalue3 < 0 Then
                            Dim tyjiaodu As Double = Math.Atan(ytySling2 / pochang)
                            Dim tyYL As Double = tyvalue3 * 2 * Math.Tan(tyjiaodu)
                            QDzx2 = New Point3d(Bt_line2_last_line2.X - tyvalue3 * 2, Bt_line2_last_line2.Y - tyYL, 0)
                        End If
                        Dim tyline As New Line(QDzx2, n_PCstartPT2)
                        tyline.Layer = layerName1
                        If Bylayer1 = False Then
                            tyline.ColorIndex = acColor_JG
                            tyline.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(tyline)
                        trans.AddNewlyCreatedDBObject(tyline, True)
                        n_PCmove2 = False
                    End If
                    ' GETlineEN1 and GETlineEN2 are the only calls that receive n_PCstartPT and
                    ' the n_PCmove flags, so connections are armed only when a straight segment
                    ' follows. The arc variants used before an arc do not receive them.
                    If nextbulge = 0 Then
                        GETlineEN1(poly, yjtySling, yjtySling_D, pochang, qzx, Btys_line1, Btys_line11, n_PCstartPT1, n_PCmove1)
                        GETlineEN2(poly, ytySling2, ytySling2_D, pochang, qzx, Btys_line2, Btys_21, n_PCstartPT2, n_PCmove2)
                    Else
                        GETlineEN1_ARC(poly, yjtySling, pochang, qzx, Btys_line1, Btys_line11)
                        GETlineEN2_ARC(poly, ytySling2, pochang, qzx, Btys_line2, Btys_21)

                    End If
                    If n_arcL1 = True And tyvalue3 < 0 Then
                        Dim tyjiaodu1 As Double = Math.Atan(yjtySling / pochang)
                        Dim tyYL1 As Double = tyvalue3 * Math.Tan(tyjiaodu1)
                        QDzx1 = New Point3d(Bt_hz.X - tyvalue3, Bt_hz.Y + tyYL1, 0)

                    End If
                    If n_arcL2 = True And tyvalue3 < 0 Then
                        Dim tyjiaodu2 As Double = Math.Atan(ytySling2 / pochang)
                        Dim tyYL2 As Double = tyvalue3 * Math.Tan(tyjiaodu2)
                        QDzx2 = New Point3d(Bt_line2_last_line2.X - tyvalue3, Bt_line2_last_line2.Y - tyYL2, 0)

                    End If
                    ' When the previous segment was an arc, its end point saved in
                    ' Bt_line1_last_line1/2 is joined to this segment's start on each sloped edge.
                    ' The join is skipped when the two points are equal, so no zero-length line is
                    ' added.
                    If last_bulg <> 0 Then
                        If poly.Angle1 <> 90 And QDzx1 <> Bt_line1_last_line1 Then
                            Dim line0 As New Line(Bt_line1_last_line1, QDzx1)
                            line0.Layer = layerName1
                            If Bylayer1 = False Then
                                line0.ColorIndex = acColor_JG
                                line0.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(line0)
                            trans.AddNewlyCreatedDBObject(line0, True)
                        End If
                        If poly.Angle2 <> 90 And QDzx2 <> Bt_line1_last_line2 Then
                            Dim line0 As New Line(Bt_line1_last_line2, QDzx2)
                            line0.Layer = layerName1
                            If Bylayer1 = False Then
                                line0.ColorIndex = acColor_JG
                                line0.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(line0)
                            trans.AddNewlyCreatedDBObject(line0, True)
                        End If
                    End If
                    ' Edges whose end angle is 90 are not drawn segment by segment; each is drawn
                    ' once after the loop as one straight line from PC_JZ3 or PC_JZ4 to the final
                    ' PC_JZ1 or PC_JZ2.
                    If poly.Angle1 <> 90 Then
                        Dim line0 As New Line(QDzx1, Btys_line11)
                        line0.Layer = layerName1
                        If Bylayer1 = False Then
                            line0.ColorIndex = acColor_JG
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                    End If
                    If poly.Angle2 <> 90 Then
                        Dim line0 As New Line(QDzx2, Btys_21)
                        line0.Layer = layerName1
                        If Bylayer1 = False Then
                            line0.ColorIndex = acColor_JG
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                    End If
                    If n_arcL1 = True And QDzx1 <> PC_ZX1 Then
                        Dim line0 As New Line(QDzx1, PC_ZX1)
                        line0.Layer = layerName1
                        If Bylayer1 = False Then
                            line0.ColorIndex = acColor_JG
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                        n_arcL1 = False
                    End If
                    If n_arcL2 = True And QDzx2 <> PC_ZX2 Then
                        Dim line0 As New Line(QDzx2, PC_ZX2)
                        line0.Layer = layerName1
                        If Bylayer1 = False Then
                            line0.ColorIndex = acColor_JG
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                        n_arcL2 = False
                    End If

                    ' Before an arc, each edge's end is joined to PC_JZ1 or PC_JZ2, where that
                    ' arc's spline begins, provided the two points differ.
                    If nextbulge <> 0 Then
                        If Btys_line11 <> PC_JZ1 Then
                            Dim tyline As New Line(Btys_line11, PC_JZ1)
                            tyline.Layer = layerName1
                            If Bylayer1 = False Then
                                tyline.ColorIndex = acColor_JG
                                tyline.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(tyline)
                            trans.AddNewlyCreatedDBObject(tyline, True)
                        End If
                        If Btys_21 <> PC_JZ2 Then
                            Dim tyline As New Line(Btys_21, PC_JZ2)
                            tyline.Layer = layerName1
                            If Bylayer1 = False Then
                                tyline.ColorIndex = acColor_JG
                                tyline.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(tyline)
                            trans.AddNewlyCreatedDBObject(tyline, True)
                        End If
                        n_arcL2 = True
                        n_arcL1 = True
                    End If
                    ' The rounded qzx becomes tyvalue3, so the next straight segment also adds
                    ' this bend's correction to its own X advance.
                    tyvalue3 = 0
                    tyvalue3 = qzx
                    last_bulg = bulge
                Else
                    ' For an arc segment, the red and white arcs at i are compared (P). The angles
                    ' of point1 and point2 around the red arc's centre are taken with Atan2, in
                    ' radians between -π and π, and passed to GETARC1.
                    n_arcL1 = False
                    n_arcL2 = False
                    Dim arc As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i)
                    Dim arc1 As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i)

                    Dim P As Boolean = False
                    If arc.Radius < arc1.Radius Then
                        P = True
                    End If
                    Dim YJarcP As New Point3d(arc.Center.X, arc.Center.Y, 0)
                    ' Dv starts at 90, so the first segment, which has no previous vertex for
                    ' direction, gets no fold direction from this test. After direction, any Dv
                    ' above 90 forces "左折" and any Dv below 90 forces "右折", whatever string
                    ' direction produced; exactly 90 keeps that string.
                    Dim Dv As Double = 90
                    Dim FZDircstring As String = "无"
                    Dim RDalf As Double = Math.Atan2(point1.Y - YJarcP.Y, point1.X - YJarcP.X)
                    Dim R_Ealf As Double = Math.Atan2(point2.Y - YJarcP.Y, point2.X - YJarcP.X)
                    Dim Rarc_startangle As Double
                    Dim Rarc_endangle As Double
                    GETARC1(arc, RDalf, R_Ealf, arc.Radius, Rarc_startangle, Rarc_endangle)
                    If i > 0 Then
                        direction(poly1.GetPoint3dAt(i - 1), point1, YJarcP, Dv, FZDircstring)
                    End If
                    If Dv > 90 Then
                        FZDircstring = "左折"
                    End If
                    If Dv < 90 Then
                        FZDircstring = "右折"
                    End If
                    Dim Dv2 As Double = 90
                    Dim FZDirc As String = "无"
                    ' Dv2 is measured from the arc centre through point2 to the next vertex, only
                    ' when that vertex exists; otherwise it stays 90.
                    If i < poly1.NumberOfVertices - 2 Then
                        direction(YJarcP, point2, poly1.GetPoint3dAt(i + 2), Dv2, FZDirc)
                    End If
                    Dim RSlingFZ As Double
                    Dim RSlingFZ2 As Double
                    ' GETARCcc and GETLenghtCC produce Rwhat, the X advance for this arc.
                    ' GETLenghtCC also receives tyvalue3, the most recent straight segment's
                    ' correction, and the fold direction.
                    GETARCcc(poly, Dv, Dv2, RSlingFZ, RSlingFZ2, point1, poly.Poly_white.GetPoint3dAt(i), YJarcP, P)
                    Dim Rwhat As Double = GETLenghtCC(poly, point1, point2, YJarcP, i, RSlingFZ, RSlingFZ, tyvalue3, arc, P, FZDircstring)
                    Dim yjtySling_2 As Double
                    Dim ytySling2_2 As Double
                    GETYlenght(point1, point2, poly, yjtySling_2, ytySling2_2)
                    Dim RZXarcPT As New List(Of Point3d)
                    Dim RZXarcPT2 As New List(Of Point3d)
                    ' GETarcPT fills two lists of offsets relative to PC_JZ1 and PC_JZ2 for the
                    ' two sloped edges across the arc. Each list, translated by its running
                    ' position, becomes a fit-point spline, drawn only when that edge's angle is
                    ' not 90.
                    GETarcPT(arc, GETarcPTposition(arc, RDalf, R_Ealf, Rarc_endangle), Rarc_endangle, Rwhat, poly, RZXarcPT, RZXarcPT2)
                    Dim RCTpcPT_C As New Point3dCollection
                    Dim RCTpcPT_C2 As New Point3dCollection
                    If poly.Angle1 <> 90 Then
                        For Each arcPT As Point3d In RZXarcPT
                            Dim RCTpcPT As New Point3d(PC_JZ1.X + arcPT.X, PC_JZ1.Y + arcPT.Y, 0)
                            RCTpcPT_C.Add(RCTpcPT)
                        Next
                        Using RCTpcPT As New Spline(RCTpcPT_C, 0, 0)
                            RCTpcPT.Layer = layerName1
                            If Bylayer1 = False Then
                                RCTpcPT.ColorIndex = acColor_JG
                                RCTpcPT.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(RCTpcPT)
                            trans.AddNewlyCreatedDBObject(RCTpcPT, True)
                        End Using
                    End If
                    If poly.Angle2 <> 90 Then
                        For Each arcPT As Point3d In RZXarcPT2
                            Dim RCTpcPT As New Point3d(PC_JZ2.X + arcPT.X, PC_JZ2.Y + arcPT.Y, 0)
                            RCTpcPT_C2.Add(RCTpcPT)
                        Next
                        Using RCTpcPT As New Spline(RCTpcPT_C2, 0, 0)
                            RCTpcPT.Layer = layerName1
                            If Bylayer1 = False Then
                                RCTpcPT.ColorIndex = acColor_JG
                                RCTpcPT.Linetype = "Continuous"
                            End If
                            acBlkTblRec.AppendEntity(RCTpcPT)
                            trans.AddNewlyCreatedDBObject(RCTpcPT, True)
                        End Using
                    End If
                    ' Both running positions advance by Rwhat in X and by the arc's vertical
                    ' shifts: with PC_JZ1 at (101, -30.2), Rwhat 6.28 and yjtySling_2 0.1, PC_JZ1
                    ' becomes (107.28, -30.3).
                    PC_JZ1 = New Point3d(PC_JZ1.X + Rwhat, PC_JZ1.Y - yjtySling_2, 0)
                    PC_JZ2 = New Point3d(PC_JZ2.X + Rwhat, PC_JZ2.Y + ytySling2_2, 0)

                    Dim Bt_arc1 As New Point3d(PC_JZ1.X, PC_JZ1.Y, 0)
                    Dim Bt_arc2 As New Point3d(PC_JZ2.X, PC_JZ2.Y, 0)
                    ' With NOpc False, a full line marks the arc's end on layerName2 in colour 8;
                    ' its colour and linetype here follow Bylayer1, not Bylayer2.
                    If NOpc = False Then
                        Dim line0 As New Line(Bt_arc1, Bt_arc2)
                        line0.Layer = layerName2
                        If Bylayer1 = False Then
                            line0.ColorIndex = 8
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                    End If
                    ' With NOpc True, the arc end gets the two ticks instead, never on the last
                    ' segment. They always use ZDBbj and ZDBlength, on layerName2, in colour 8
                    ' unless Bylayer2 is True.
                    If NOpc = True And i < (poly1.NumberOfVertices - 2) Then
                        Dim R As Double = ZDBbj
                        Dim D As Double = ZDBlength

                        Dim line0 As New Line(New Point3d(Bt_arc1.X, Bt_arc1.Y - R, 0), New Point3d(Bt_arc1.X, Bt_arc1.Y - R - D, 0))
                        Dim line1 As New Line(New Point3d(Bt_arc2.X, Bt_arc2.Y + R, 0), New Point3d(Bt_arc2.X, Bt_arc2.Y + R + D, 0))
                        line0.Layer = layerName2
                        line1.Layer = layerName2
                        If Bylayer2 = False Then

                            line0.ColorIndex = 8
                            line1.ColorIndex = 8
                            line1.Linetype = "Continuous"
                            line0.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(line0)
                        trans.AddNewlyCreatedDBObject(line0, True)
                        acBlkTblRec.AppendEntity(line1)
                        trans.AddNewlyCreatedDBObject(line1, True)
                    End If
                    ' The arc's end points are the cursors plus the last offset of each list, so
                    ' both lists must be non-empty even when an edge's angle is 90. They are also
                    ' saved in Bt_line1_last_line1/2 for the join drawn at the start of the next
                    ' straight segment.
                    Btys_line1 = New Point3d(Bt_hz.X + RZXarcPT(RZXarcPT.Count - 1).X, Bt_hz.Y + RZXarcPT(RZXarcPT.Count - 1).Y, 0)
                    Btys_line2 = New Point3d(Bt_line2_last_line2.X + RZXarcPT2(RZXarcPT2.Count - 1).X, Bt_line2_last_line2.Y + RZXarcPT2(RZXarcPT2.Count - 1).Y, 0)
                    Bt_line1_last_line1 = Btys_line1
                    Bt_line1_last_line2 = Btys_line2
                    last_bulg = bulge
                End If
                ' GETANhightandlow receives the cursors, this segment's end points and all four
                ' dimVertex points after every segment, whichever branch ran.
                GETANhightandlow(Bt_hz, Bt_line2_last_line2, Btys_line1, Btys_line2, dimVertex1, dimVertex2, dimVertex3, dimVertex4)
                ' The per-segment dimension ends at the running position, or, on the last segment
                ' with an end extension, at the extension's far end.
                Dim BZXvalue As Double = PC_JZ1.X
                If ExF_last = True And i = poly1.NumberOfVertices - 2 Then

                    BZXvalue = jzty_baozhengdian.X
                End If
                Dim dim_zl11, dim_zl21, dim_zl31 As New Point3d
                ' DIMdz picks the first extension point. True always measures from
                ' poly.StartPoint.X; False measures from ipt.X, which after the first pass holds
                ' the previous PC_JZ1.X. From a start at X 0 with running positions 101 and 151,
                ' True gives 0 to 101 and 0 to 151, while False gives 0 to 101 and 101 to 151.
                If DIMdz = True Then

                    dim_zl11 = New Point3d(poly.StartPoint.X, ipt.Y, 0)
                    dim_zl21 = New Point3d(BZXvalue, ipt.Y, 0)
                    dim_zl31 = New Point3d(spt.X, ipt.Y, 0)
                End If
                If DIMdz = False Then
                    dim_zl11 = New Point3d(ipt.X, ipt.Y, 0)
                    dim_zl21 = New Point3d(BZXvalue, ipt.Y, 0)
                    dim_zl31 = New Point3d(spt.X, ipt.Y, 0)
                End If
                ' Only with section = 2 is a horizontal dimension added per segment. Its text and
                ' dimension line sit at spt.X on the current row, with text height leftover and
                ' arrows half of that.
                If (section = 2) Then
                    Dim RotDim111 As New RotatedDimension()
                    GETdimStyle_Layer(RotDim111, trans, db, 2)

                    RotDim111.XLine1Point = dim_zl11
                    RotDim111.TextPosition = dim_zl31
                    RotDim111.XLine2Point = dim_zl21
                    RotDim111.DimLinePoint = dim_zl31
                    RotDim111.Dimasz = leftover / 2
                    RotDim111.Dimtxt = leftover
                    acBlkTblRec.AppendEntity(RotDim111)
                    trans.AddNewlyCreatedDBObject(RotDim111, True)
                End If
                ' Each segment's dimension row drops by 3 × leftover, and ipt.X moves to this
                ' segment's end for the chained case.
                ipt = New Point3d(PC_JZ1.X, ipt.Y - leftover * 3, 0)
                Bt_hz = Btys_line1
                Bt_line2_last_line2 = Btys_line2


            Next
            ' For ends at 90, the straight edges join the starting positions to the final running
            ' positions.
            If poly.Angle1 = 90 Then
                Dim line0 As New Line(PC_JZ3, PC_JZ1)
                line0.Layer = layerName1
                If Bylayer1 = False Then
                    line0.ColorIndex = acColor_JG
                    line0.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(line0)
                trans.AddNewlyCreatedDBObject(line0, True)
            End If
            If poly.Angle2 = 90 Then
                Dim line0 As New Line(PC_JZ4, PC_JZ2)
                line0.Layer = layerName1
                If Bylayer1 = False Then
                    line0.ColorIndex = acColor_JG
                    line0.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(line0)
                trans.AddNewlyCreatedDBObject(line0, True)
            End If
            ' Lmax is the higher Y of PC_JZ3 and PC_JZ1, so the overall dimension's text clears
            ' both ends of the first edge.
            Dim Lmax As Double
            If PC_JZ3.Y > PC_JZ1.Y Then
                Lmax = PC_JZ3.Y
            Else
                Lmax = PC_JZ1.Y
            End If
            ' The overall width dimension scales with the width: for a width of 250, the text
            ' height is 25, arrows 12.5, extension 25 beyond and offset 75, and the text sits
            ' midway, 100 above Lmax. It is appended only with section = 2, but its TextPosition
            ' and Dimtxt are used below either way.
            Dim RotDim1 As New RotatedDimension()
            GETdimStyle_Layer(RotDim1, trans, db, 1)
            RotDim1.Dimtxt = (PC_JZ1.X - PC_JZ3.X) / 10
            RotDim1.XLine1Point = PC_JZ3
            RotDim1.XLine2Point = PC_JZ1
            RotDim1.TextPosition = New Point3d(PC_JZ3.X + (PC_JZ1.X - PC_JZ3.X) / 2, Lmax + RotDim1.Dimtxt * 4, 0)
            RotDim1.DimLinePoint = PC_JZ3
            RotDim1.Dimasz = RotDim1.Dimtxt / 2
            RotDim1.Dimexe = RotDim1.Dimtxt
            RotDim1.Dimexo = RotDim1.Dimtxt * 3
            If (section = 2) Then
                acBlkTblRec.AppendEntity(RotDim1)
                trans.AddNewlyCreatedDBObject(RotDim1, True)
            End If
            ' LJlength spans from the overall dimension text down to dimVertex2.Y, and jianju_Y is
            ' compared with twice this value below.
            Dim LJlength As Double = RotDim1.TextPosition.Y - dimVertex2.Y
            Dim DimLinePoint_1 As New Point3d
            Dim DimLinePoint_2 As New Point3d
            Dim Dimasz As Double

            ' Dimasz is the larger of the overall text height and leftover, so the vertical
            ' dimensions never get smaller text than the per-segment ones.
            Dimasz = RotDim1.Dimtxt
            If Dimasz < leftover Then
                Dimasz = leftover
            End If
            Dim centerpt2 As New Point3d
            Dim Chiju2 As Double

            ' The vertical dimensions are placed 4 × Dimasz beyond the final PC_JZ1.X and 4 ×
            ' Dimasz left of spt, each halfway up its own pair of dimVertex points. The pair with
            ' the larger X goes to the right side.
            If dimVertex1.X > dimVertex3.X Then
                DimLinePoint_1 = New Point3d(PC_JZ1.X + Dimasz * 4, dimVertex1.Y - (dimVertex1.Y - dimVertex2.Y) / 2, 0)
                DimLinePoint_2 = New Point3d(spt.X - Dimasz * 4, dimVertex3.Y - (dimVertex3.Y - dimVertex4.Y) / 2, 0)
                Chiju2 = DimLinePoint_1.X - DimLinePoint_2.X

                centerpt2 = New Point3d(DimLinePoint_2.X + Chiju2 / 2, RotDim1.TextPosition.Y - LJlength / 2, 0)
            Else
                DimLinePoint_1 = New Point3d(spt.X - Dimasz * 4, dimVertex1.Y - (dimVertex1.Y - dimVertex2.Y) / 2, 0)
                DimLinePoint_2 = New Point3d(PC_JZ1.X + Dimasz * 4, dimVertex3.Y - (dimVertex3.Y - dimVertex4.Y) / 2, 0)
                Chiju2 = DimLinePoint_2.X - DimLinePoint_1.X
                centerpt2 = New Point3d(DimLinePoint_1.X + Chiju2 / 2, RotDim1.TextPosition.Y - LJlength / 2, 0)
            End If
            Dim n As Integer = 0
            ' When both pairs share the same X, only the second pair is dimensioned, because the
            ' loop below then runs from 1 to 1.
            If dimVertex1.X = dimVertex3.X Then
                n = 1
                Chiju2 = DimLinePoint_2.X - PC_JZ3.X
                centerpt2 = New Point3d(PC_JZ3.X + Chiju2 / 2, RotDim1.TextPosition.Y - LJlength / 2, 0)
            End If


            ' maxpt keeps the dimension line point with the smallest X; starting from
            ' Double.MaxValue makes sure the first one is taken. The label text is placed relative
            ' to it.
            Dim maxpt As New Point3d(Double.MaxValue, Double.MaxValue, 0)
            For i As Integer = n To 1
                Dim dimVertex11 As New Point3d
                Dim dimVertex22 As New Point3d

                Dim DimLinePoint_11 As New Point3d
                If i = 0 Then
                    dimVertex11 = dimVertex1
                    dimVertex22 = dimVertex2
                    DimLinePoint_11 = DimLinePoint_1
                End If
                If i = 1 Then
                    dimVertex11 = dimVertex3
                    dimVertex22 = dimVertex4
                    DimLinePoint_11 = DimLinePoint_2
                End If
                If DimLinePoint_11.X < maxpt.X Then
                    maxpt = DimLinePoint_11
                End If

                ' Each pass adds a vertical dimension (rotation π/2) between a pair of dimVertex
                ' points. Dimexo is the horizontal gap minus the text height, so only a stub
                ' Dimtxt long remains before the dimension line, plus Dimexe beyond it; with a gap
                ' of 40 and Dimtxt 5, the offset is 35.
                Dim RotDim11 As New RotatedDimension()
                GETdimStyle_Layer(RotDim11, trans, db, 1)

                RotDim11.XLine1Point = dimVertex11
                RotDim11.TextPosition = DimLinePoint_11
                RotDim11.XLine2Point = dimVertex22
                RotDim11.DimLinePoint = DimLinePoint_11
                RotDim11.Rotation = Math.PI / 2
                RotDim11.Dimtxt = Dimasz
                RotDim11.Dimexe = RotDim11.Dimtxt
                RotDim11.Dimexo = Math.Abs(DimLinePoint_11.X - dimVertex11.X) - RotDim11.Dimtxt
                RotDim11.Dimasz = RotDim11.Dimtxt / 2
                acBlkTblRec.AppendEntity(RotDim11)
                trans.AddNewlyCreatedDBObject(RotDim11, True)

            Next
            ' jianju_X and jianju_Y are not reset in this method and only ever grow, keeping the
            ' largest spacing seen across calls.
            If jianju_X < Math.Abs(DimLinePoint_1.X - DimLinePoint_2.X) Then
                jianju_X = Math.Abs(DimLinePoint_1.X - DimLinePoint_2.X)
            End If
            If (jianju_Y < LJlength * 2) Then
                jianju_Y = LJlength * 2
            End If

            Dim P1 As New Point3d
            Dim P2 As New Point3d

            Call New dalbeno.DalbeNo.HDF().GETbox(poly1, P1, P2)
            ' cen is the midpoint of the overall width at the dimension text height, and Chiju3 is
            ' that width; both are passed to indicate or newindicate.
            Dim cen As New Point3d(PC_JZ3.X + (PC_JZ1.X - PC_JZ3.X) / 2, RotDim1.TextPosition.Y, 0)
            Dim Chiju3 As Double = PC_JZ1.X - PC_JZ3.X
            Dim TXobejctct As New List(Of Entity)

            ' When both DIMstyl1 and DIMstyl2 are True, the list from newindicate replaces the one
            ' from indicate. The entities are appended only when shiyi is True; with Useframe
            ' alone the list is built but not added here.
            If section = 2 Then

                If DIMstyl1 = True AndAlso (shiyi = True Or Useframe = True) Then
                    TXobejctct = indicate(poly, cen, Chiju3)

                End If
                If DIMstyl2 = True AndAlso (shiyi = True Or Useframe = True) Then
                    TXobejctct = newindicate(poly, cen, Chiju3)

                End If

                If shiyi = True Then
                    For Each Pl As Entity In TXobejctct
                        acBlkTblRec.AppendEntity(Pl)
                        trans.AddNewlyCreatedDBObject(Pl, True)
                    Next
                End If
            End If
            ' Pt1 centres the area note horizontally, 2 × leftover below dimVertex2.
            Dim Pt1 As New Point3d(PC_JZ3.X + (PC_JZ1.X - PC_JZ3.X) / 2, dimVertex2.Y - leftover * 2, 0)
            Dim Ch1 As Double = 0
            ' Ch1 is height × width / 1,000,000 rounded to two decimals; a height of 300 and a
            ' width of 500 give 0.15.
            Ch1 = Math.Round((dimVertex1.Y - dimVertex2.Y) * (PC_JZ1.X - PC_JZ3.X) / 1000000, 2)
            If Garea = True Then

                GETarea(Ch1, Pt1, leftover, poly.Num, Math.Round(PCBJ / 1000, 2))
            End If
            ' The totals are accumulated whether or not Garea shows the note. PCBJ 1234.5 rounds
            ' to 1.23 per part, so with poly.Num 4 AllPCL grows by 4.92 and AllArea grows by 4 ×
            ' Ch1.
            AllPCL += Math.Round(PCBJ / 1000, 2) * poly.Num
            AllArea += Ch1 * poly.Num
            ' The label poly.SN is centred 5 × Dimasz left of the leftmost vertical dimension
            ' line, with text height 2 × Dimasz and colour index 1.
            Dim mtext As New MText
            mtext.Location = New Point3d(maxpt.X - Dimasz * 5, maxpt.Y, 0)
            mtext.TextHeight = Dimasz * 2
            mtext.Contents = poly.SN
            mtext.Attachment = AttachmentPoint.MiddleCenter
            mtext.ColorIndex = 1

            acBlkTblRec.AppendEntity(mtext)
            trans.AddNewlyCreatedDBObject(mtext, True)
            ' Snum is incremented just before the commit, so a call that exits early at the length
            ' guard leaves it unchanged.
            Snum += 1
            trans.Commit()

        End Using

    End Sub
#End Region

End Class
