' Unrolls the red polyline of a PolyPT profile into a flat layout in model space, all inside one
' transaction. Each segment adds its length, plus compensation from helper routines, to a running
' X position. Upper and lower edge lines are drawn between running points, and a boundary line or
' tick pair is drawn at each segment end; arcs are drawn as splines. Per-segment dimensions, an
' overall length dimension, height dimensions, an optional frame, area text and a name label
' follow. Class-level settings (layers, colours, NOpc, M201/M304, Precision) are read, and Snum,
' AllPCL, AllArea, jianju_X and jianju_Y are updated for later calls.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Colors
Imports obmelia.PrileNor
Imports dalbeno

Partial Public Class Sheet_Metal
    ''' <summary>
    ''' poly supplies the red and white polylines, thickness values, end angles, quantity and name;
    ''' Deepen is only handed on to GETcc for straight-to-straight joints. Nothing is drawn if
    ''' either early check fails or an arc offset cannot be built.
    ''' </summary>
    Public Sub open(poly As obmelia.PrileNor.PolyPT, Deepen As List(Of Line))
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' lg holds the previous segment's bulge, reassigned at the end of every iteration; it is
        ' zero after a straight segment, so a non-zero lg means the previous segment was an arc. s
        ' holds the previous straight segment's compensation (shousu) for use in the next
        ' iteration.
        Dim n As Double, m As Double, lg As Double
        Dim s As Double
        ' first is the vertical gap between the upper start point OP1 and the lower start point
        ' OC1. n, which is passed in together with it, sets how far OP1 sits below the profile
        ' start.
        Dim first As Double = GETfirst(poly, m, n)
        Dim AN As Double, LgSum1 As Double = 0
        ' AN is the scale for all per-segment annotation: text sits 3*AN left of the start,
        ' dimension rows step down by 3*AN, and arrow size is AN/2.
        AN = GETAN(poly, first)
        Dim TextPoint As Point3d = New Point3d(poly.StartPoint.X - AN * 3, poly.StartPoint.Y, 0)
        Dim DIMpoint As Point3d = New Point3d(poly.StartPoint.X, poly.StartPoint.Y - AN, 0)
        ' Both checks return before any transaction starts, so a rejected profile leaves the
        ' drawing untouched and Snum unchanged.
        If poly.Thickness > 100 Then
            ed.WriteMessage("请重新偏移材料厚度 ")
            Exit Sub
        End If
        ' m is handed to GETfirst and is set nowhere else here, so this check relies on GETfirst
        ' having filled it.
        If m <= poly.Thickness Then
            ed.WriteMessage("料长不合理，请调整长度 ")
            Exit Sub
        End If
        ' Every entity is appended inside this transaction and committed only at the end. The
        ' early Exit Sub on a failed arc offset disposes the transaction uncommitted, which aborts
        ' it, so no partial layout survives.
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ''---------------------------计算X所用到的参数确定
            Dim pllin As Polyline = poly.Poly_red
            ' OP1/OC1 are the current start points of the upper and lower edges. They move to
            ' OP11/OC11 at the end of each iteration.
            Dim OP1 As Point3d = New Point3d(poly.StartPoint.X, poly.StartPoint.Y - n, 0)
            Dim OP11 As Point3d
            Dim OC1 As Point3d = New Point3d(OP1.X, OP1.Y - first, 0)
            Dim OC11 As Point3d
            Dim ExtCen1 As Boolean = False, ExtCen2 As Boolean = False
            ' The extension flags are passed only to GETEXlen, and only when NOpc is False; with
            ' NOpc True both stay False and no extension stubs are drawn.
            If NOpc = False Then GETEXlen(pllin, ExtCen1, ExtCen2)
            ' Start extension: two horizontal stubs of length EXvalue2 are drawn from OP1 and OC1
            ' and closed at their left ends, then OP1/OC1 move to the stub ends. Example: OP1 at
            ' (0,-10) with EXvalue2 = 20 becomes (20,-10), so the whole layout starts 20 units
            ' further right.
            If ExtCen1 = True Then
                Dim Ex1line As Line = New Line(OP1, New Point3d(OP1.X + EXvalue2, OP1.Y, 0))
                Dim Ex2Line As Line = New Line(OC1, New Point3d(OC1.X + EXvalue2, OC1.Y, 0))
                Ex1line.Layer = layerName1
                Ex2Line.Layer = layerName1
                If Bylayer1 = False Then
                    Ex1line.ColorIndex = acColor_JG
                    Ex2Line.ColorIndex = acColor_JG
                    Ex1line.Linetype = "Continuous"
                    Ex2Line.Linetype = "Continuous"
                End If
                btr.AppendEntity(Ex1line)
                trans.AddNewlyCreatedDBObject(Ex1line, True)
                btr.AppendEntity(Ex2Line)
                trans.AddNewlyCreatedDBObject(Ex2Line, True)
                Dim Exline As Line = New Line(Ex1line.StartPoint, Ex2Line.StartPoint)
                Exline.Layer = layerName1
                If Bylayer1 = False Then
                    Exline.ColorIndex = acColor_JG
                    Exline.Linetype = "Continuous"
                End If
                btr.AppendEntity(Exline)
                trans.AddNewlyCreatedDBObject(Exline, True)
                '-------------------------EX避让虚线--------------------------
                If EXlineK = True Then
                    ' The vertical mark at the stub ends overshoots the top and bottom by 5 units
                    ' each.
                    Dim KLine As Line = New Line(New Point3d(Ex1line.EndPoint.X, Ex1line.EndPoint.Y + 5, 0), New Point3d(Ex2Line.EndPoint.X, Ex2Line.EndPoint.Y - 5, 0))
                    KLine.Layer = layerName2
                    If Bylayer2 = False Then
                        KLine.ColorIndex = acColor_JD
                        KLine.Linetype = "Continuous"
                    End If
                    btr.AppendEntity(KLine)
                    trans.AddNewlyCreatedDBObject(KLine, True)
                End If
                OP1 = Ex1line.EndPoint
                OC1 = Ex2Line.EndPoint
            End If
            ' Without a start extension, a single vertical line closes the left end between OP1
            ' and OC1.
            If ExtCen1 = False Then
                Dim line1 As Line = New Line(OP1, OC1)
                line1.Layer = layerName1
                If Bylayer1 = False Then
                    line1.ColorIndex = acColor_JG
                    line1.Linetype = "Continuous"
                End If
                btr.AppendEntity(line1)
                trans.AddNewlyCreatedDBObject(line1, True)
            End If
            ' OP2/OC2 are the running positions advanced by each segment. OP111/OC111 keep the
            ' layout start for the overall dimension and for the straight edges drawn when an end
            ' angle is 90. EndP1/EndC1/EndP2/EndC2 are handed to GETANhightandlow every iteration.
            Dim OP2 As Point3d = OP1, OC2 As Point3d = OC1
            Dim OP111 As Point3d = OP1, OC111 As Point3d = OC1
            Dim EndP1 As Point3d = OP1, EndC1 As Point3d = OC1
            Dim EndP2 As Point3d = OP1, EndC2 As Point3d = OC1
            Dim OP22, OC22 As Point3d
            Dim OP222, OC222 As Point3d
            Dim OP1111, OC1111 As Point3d
            Dim OP2222, OC2222 As Point3d
            ' shousu1/shousu2 mark a pending connector from the edge start to MOP11/MOC11,
            ' requested through GETlineEN1/2 and drawn and cleared in the next straight iteration.
            ' m1s1/m1s2 are set after a straight segment that is followed by an arc, and cleared
            ' at the start of every arc segment.
            Dim shousu1 As Boolean = False, shousu2 As Boolean = False
            Dim MOP11, MOC11 As Point3d
            Dim m1s1 As Boolean = False, m1s2 As Boolean = False
            Dim MOP1, MOC1 As Point3d
            Dim ARCCOUNT As Integer = 0
            ' Segment i runs from vertex i to vertex i+1, so the loop visits NumberOfVertices-1
            ' segments. A zero bulge takes the straight branch; any other bulge takes the arc
            ' branch.
            For i As Integer = 0 To pllin.NumberOfVertices - 2
                Dim path1 As Point3d, path2 As Point3d
                path1 = pllin.GetPoint3dAt(i)
                path2 = pllin.GetPoint3dAt(i + 1)
                Dim pathr1 As Double
                pathr1 = pllin.GetBulgeAt(i)
                Dim pathr2 As Double
                ' The next segment's bulge is read only when a next segment exists.
                If (i < pllin.NumberOfVertices - 2) Then pathr2 = pllin.GetBulgeAt(i + 1)
                Dim MC11 As Point3d = New Point3d
                If pathr1 = 0 Then
                    Dim LE As Double = New Line(path1, path2).Length
                    ' With PrecisionINL = -1, the length is rounded to Precision+1 decimals; for
                    ' example 12.34567 with Precision 2 becomes 12.346.
                    If PrecisionINL = -1 Then LE = Round(LE, Precision + 1)
                    Dim fx As Double = 0.0
                    Dim fxx As String = "无"
                    ' direction measures the turn at the far end of this segment from three
                    ' consecutive vertices. On the last segment it is not called, so fx stays 0
                    ' and fxx keeps its default label, which matches neither fold label used
                    ' below.
                    If (i + 1 <= pllin.NumberOfVertices - 2) Then
                        Dim pp1 As Point3d = path1
                        Dim pp2 As Point3d = path2
                        Dim pp3 As Point3d = pllin.GetPoint3dAt(i + 2)
                        direction(pp1, pp2, pp3, fx, fxx)
                    End If
                    '--------------------------------计算所用到的参数-----------------------------------------
                    Dim shousu As Double = 0
                    ' For a straight-to-straight joint, ARCCOUNT is reset to 0 before GETcc
                    ' receives it. Its value afterwards selects the layer of the boundary line
                    ' further down.
                    If pathr2 = 0 Then
                        ARCCOUNT = 0
                        GETcc(fxx, fx, shousu, poly.Thickness, poly.RMthickness, Deepen, path2, poly.Poly_white.GetPoint3dAt(i + 1), ARCCOUNT)
                    Else
                        '-----------------------------------圆弧处求长-----------------------------------------
                        Dim arcred3 As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i + 1)
                        Dim arcwhite3 As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i + 1)
                        Dim xiaoy As Boolean = False
                        ' xiaoy is True when the red arc has the smaller radius of the two
                        ' polylines at this bend. It picks which thickness-based offset distance
                        ' is used.
                        If arcred3.Radius < arcwhite3.Radius Then
                            xiaoy = True
                        End If
                        Dim colcolt As DBObjectCollection
                        ' With NOpc False, the offset distance depends on M201/M304 and xiaoy;
                        ' with NOpc True, it depends only on xiaoy. Each offset is negative,
                        ' either RMthickness or Thickness minus RMthickness.
                        If NOpc = False Then
                            If xiaoy Then
                                If M201 = True Then colcolt = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                                If M304 = True Then colcolt = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            Else
                                If M201 = True Then colcolt = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                                If M304 = True Then colcolt = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        Else
                            If xiaoy Then
                                colcolt = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                            Else
                                colcolt = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        End If
                        Dim poly11 As Polyline
                        If colcolt.Count > 0 Then
                            poly11 = TryCast(colcolt.Item(0), Polyline)
                        End If
                        ' If the offset yields no Polyline, the offset curves are disposed and the
                        ' method returns with a message asking for a 0.01 gap, leaving the
                        ' transaction uncommitted.
                        If poly11 Is Nothing Then
                            DisposeCurves(colcolt)
                            ed.WriteMessage("带圆弧封闭图形需要留出0.01缝隙") : Exit Sub
                        End If
                        ' The offset polyline is read at the same vertex indices as the red one,
                        ' which assumes the offset keeps vertex count and order.
                        Dim arred4 As CircularArc2d = poly11.GetArcSegment2dAt(i + 1)
                        Dim arcpt1 As Point3d = poly11.GetPoint3dAt(i + 1)
                        Dim arcpt2 As Point3d = poly11.GetPoint3dAt(i + 2)
                        DisposeCurves(colcolt)
                        Dim ra1, ra2 As Double
                        ra1 = Math.Atan2(arcpt1.Y - arred4.Center.Y, arcpt1.X - arred4.Center.X)
                        ra2 = Math.Atan2(arcpt2.Y - arred4.Center.Y, arcpt2.X - arred4.Center.X)
                        ' shousu is the signed component of the distance from path2 to the offset
                        ' vertex: length × sin(90° − angle). Example: length 2 at 60° gives 2 ×
                        ' sin 30° = +1; at 120° it gives −1; at exactly 90° neither branch runs
                        ' and shousu stays 0.
                        If i < poly.Poly_red.NumberOfVertices - 2 Then
                            Dim shousuline As Line = New Line(path2, arcpt1)
                            Dim shinxang1 As Double
                            Dim shinxnag1 As String
                            direction(path1, path2, arcpt1, shinxang1, shinxnag1)
                            If shinxang1 < 90 Then shousu = shousuline.Length * Math.Sin((90 - shinxang1) * Pi / 180)
                            If shinxang1 > 90 Then shousu = -(shousuline.Length * Math.Sin((shinxang1 - 90) * Pi / 180))
                        End If
                    End If
                    ' Both the carried-over compensation and the new one are rounded to
                    ' Precision+1 decimals before they move any point.
                    s = Round(s, Precision + 1)
                    shousu = Round(shousu, Precision + 1)
                    '-------------------------------目前为止求结束-------------------------------------
                    Dim ykk1 As Double = 0, ykk2 As Double = 0, ykk3 As Double = 0, ykk4 As Double = 0, bz As Double = 0
                    ' ykk1/ykk2 come from this segment. ykk3/ykk4 and the next segment's length bz
                    ' come from the next segment, and stay 0 on the last segment.
                    GETYlenght(path1, path2, poly, ykk1, ykk2)
                    If i < pllin.NumberOfVertices - 2 Then
                        Dim path3 As Point3d = pllin.GetPoint3dAt(i + 2)
                        GETYlenght(path2, path3, poly, ykk3, ykk4)
                        bz = New Line(path2, path3).Length
                    End If
                    Dim y1 As Double = 0, y2 As Double = 0

                    '----------------------------圆心入口线-----------------------------------------------
                    GETYstart(ykk1, ykk3, ykk2, ykk4, s, shousu, y1, y2, OP1, OC1, OP2, pathr2)
                    Dim pcbuzheng1 As Double = 0, pcbuzheng2 As Double = 0
                    ' pcbuzheng1/pcbuzheng2 shorten or lengthen the boundary line at its upper and
                    ' lower ends; they are computed from both segments' Y values, lengths and
                    ' shousu.
                    GETpcbuzheng(poly, ykk1, ykk2, ykk3, ykk4, LE, bz, pcbuzheng1, pcbuzheng2, shousu)
                    Dim LastOP2 As Point3d = New Point3d
                    Dim LastOC2 As Point3d = New Point3d
                    ' The position before this segment's advance is kept only while m1s flags are
                    ' set, for the joining line drawn further down.
                    If m1s1 Then LastOP2 = OP2
                    If m1s2 Then LastOC2 = OC2
                    ' The X advance is this segment's length plus its own compensation plus the
                    ' previous segment's. Example: LE 100, shousu 1.5, s −0.5 moves X by 101. The
                    ' upper edge drops by ykk1 and the lower edge rises by ykk2.
                    OP2 = New Point3d(OP2.X + LE + shousu + s, OP2.Y - ykk1, 0)
                    OC2 = New Point3d(OC2.X + LE + shousu + s, OC2.Y + ykk2, 0)
                    OP22 = New Point3d(OP2.X, OP2.Y + pcbuzheng1, 0)
                    OC22 = New Point3d(OC2.X, OC2.Y - pcbuzheng2, 0)
                    ' With NOpc False a boundary line is drawn at every segment end; with NOpc
                    ' True only at the last. At the last end it is skipped when ExtCen2 is set,
                    ' because the end stubs replace it.
                    If (NOpc = False Or i = pllin.NumberOfVertices - 2) And (i < pllin.NumberOfVertices - 2 Or ExtCen2 = False) Then
                        Dim rllc As Line = New Line(OP22, OC22)
                        ' The last boundary is an outline edge on layerName1. Interior boundaries
                        ' go on layerName2 or layerName3 by fold label, or on DPlayerName1–3 with
                        ' their own colour when ARCCOUNT is 1–3 and that name is non-empty.
                        If i = pllin.NumberOfVertices - 2 Then
                            rllc.Layer = layerName1
                            If Bylayer1 = False Then
                                rllc.ColorIndex = acColor_JG
                                rllc.Linetype = "Continuous"
                            End If
                        Else
                            If ARCCOUNT = 0 Then
                                If fxx = "左折" Then rllc.Layer = layerName2
                                If fxx = "右折" Then rllc.Layer = layerName3
                            Else
                                Select Case ARCCOUNT
                                    Case 1
                                        If DPlayerName1 = "" Then
                                            If fxx = "左折" Then rllc.Layer = layerName2
                                            If fxx = "右折" Then rllc.Layer = layerName3
                                        Else
                                            rllc.Layer = DPlayerName1
                                            rllc.ColorIndex = DPColor1
                                        End If
                                    Case 2
                                        If DPlayerName2 = "" Then
                                            If fxx = "左折" Then rllc.Layer = layerName2
                                            If fxx = "右折" Then rllc.Layer = layerName3
                                        Else
                                            rllc.Layer = DPlayerName2
                                            rllc.ColorIndex = DPColor2
                                        End If
                                    Case 3
                                        If DPlayerName3 = "" Then
                                            If fxx = "左折" Then rllc.Layer = layerName2
                                            If fxx = "右折" Then rllc.Layer = layerName3
                                        Else
                                            rllc.Layer = DPlayerName3
                                            rllc.ColorIndex = DPColor3
                                        End If
                                End Select
                            End If
                            ' Only boundaries before a straight segment get fold colours and
                            ' dashed or continuous linetype, and only they add to LgSum1, the
                            ' total later reported divided by 1000. Boundaries before an arc get
                            ' colour 8.
                            If pathr2 = 0 Then
                                If Bylayer2 = False Then
                                    If ARCCOUNT = 0 Then
                                        If fxx = "左折" Then rllc.ColorIndex = acColor_PC
                                        If fxx = "右折" Then rllc.ColorIndex = acColor_PC_fan
                                    End If
                                    If Dash = True Then rllc.Linetype = "ACAD_ISO03W100"
                                    If Dash = False Then rllc.Linetype = "Continuous"
                                End If
                                LgSum1 += rllc.Length
                            Else
                                rllc.ColorIndex = 8
                            End If
                        End If
                        btr.AppendEntity(rllc)
                        trans.AddNewlyCreatedDBObject(rllc, True)
                    End If
                    ' With NOpc True, interior boundaries become two ticks pointing inward from
                    ' the top and bottom, with gap and length chosen by fold label. Example: gap 2
                    ' and length 5 put the upper tick from OP22.Y−2 to OP22.Y−7.
                    If NOpc = True And i < pllin.NumberOfVertices - 2 Then
                        Dim OGAO As Double, OGCHANG As Double
                        If fxx = "右折" Then
                            OGAO = FDBbj
                            OGCHANG = FDBlength
                        End If
                        If fxx = "左折" Then
                            OGAO = ZDBbj
                            OGCHANG = ZDBlength
                        End If
                        Dim P1 As Point3d = New Point3d(OP22.X, OP22.Y - OGAO, 0)
                        Dim P2 As Point3d = New Point3d(OP22.X, OP22.Y - OGAO - OGCHANG, 0)
                        Dim C1 As Point3d = New Point3d(OC22.X, OC22.Y + OGAO, 0)
                        Dim C2 As Point3d = New Point3d(OC22.X, OC22.Y + OGAO + OGCHANG, 0)
                        Dim oge1 As Line = New Line(P1, P2)
                        Dim oge2 As Line = New Line(C1, C2)
                        If fxx = "左折" Then oge1.Layer = layerName2
                        If fxx = "左折" Then oge2.Layer = layerName2
                        If fxx = "右折" Then oge1.Layer = layerName3
                        If fxx = "右折" Then oge2.Layer = layerName3
                        If Bylayer2 = False Then
                            If pathr2 = 0 Then
                                If fxx = "左折" Then oge1.ColorIndex = acColor_PC
                                If fxx = "左折" Then oge2.ColorIndex = acColor_PC
                                If fxx = "右折" Then oge1.ColorIndex = acColor_PC_fan
                                If fxx = "右折" Then oge2.ColorIndex = acColor_PC_fan
                            Else
                                oge1.ColorIndex = 8
                                oge2.ColorIndex = 8
                            End If
                            oge2.Linetype = "Continuous"
                            oge1.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(oge1)
                        trans.AddNewlyCreatedDBObject(oge1, True)
                        btr.AppendEntity(oge2)
                        trans.AddNewlyCreatedDBObject(oge2, True)
                    End If
                    ' End extension, mirroring the start: stubs of length EXvalue2 run right from
                    ' the last boundary points and are closed at their right ends. MC11 keeps the
                    ' stub end so the last per-segment dimension reaches it.
                    If ExtCen2 = True And i = pllin.NumberOfVertices - 2 And NOpc = False Then
                        '---------------------------------闪避中心线----------------------------------------
                        Dim LL21 As Line = New Line(New Point3d(OP22.X, OP22.Y, 0), New Point3d(OP22.X + EXvalue2, OP22.Y, 0))
                        Dim LL22 As Line = New Line(New Point3d(OC22.X, OC22.Y, 0), New Point3d(OC22.X + EXvalue2, OC22.Y, 0))
                        LL21.Layer = layerName1
                        LL22.Layer = layerName1
                        If Bylayer1 = False Then
                            LL21.ColorIndex = acColor_JG
                            LL21.Linetype = "Continuous"
                            LL22.ColorIndex = acColor_JG
                            LL22.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(LL21)
                        trans.AddNewlyCreatedDBObject(LL21, True)
                        btr.AppendEntity(LL22)
                        trans.AddNewlyCreatedDBObject(LL22, True)
                        Dim LL23 As Line = New Line(LL21.EndPoint, LL22.EndPoint)
                        LL23.Layer = layerName1
                        If Bylayer1 = False Then
                            LL23.ColorIndex = acColor_JG
                            LL23.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(LL23)
                        trans.AddNewlyCreatedDBObject(LL23, True)
                        If EXlineK = True Then
                            '---------------------------波浪虚线-----------------------------------------
                            Dim KLine As Line = New Line(New Point3d(LL21.StartPoint.X, LL21.StartPoint.Y + 5, 0), New Point3d(LL22.StartPoint.X, LL22.StartPoint.Y - 5, 0))
                            KLine.Layer = layerName2
                            If Bylayer2 = False Then
                                KLine.ColorIndex = acColor_JD
                                KLine.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(KLine)
                            trans.AddNewlyCreatedDBObject(KLine, True)
                        End If
                        MC11 = LL21.EndPoint
                    End If
                    '-----------------------起始角度
                    GETYend(OP11, OC11, OP2, OP1, OC1, y1, y2, ykk1, ykk2, pathr2)
                    ' OP1111/OC1111 and OP2222/OC2222 are the ends of this segment's edge lines.
                    ' They start at OP1/OC1 and OP11/OC11 and are adjusted by the steps below.
                    OP1111 = OP1
                    OC1111 = OC1
                    OP2222 = OP11
                    OC2222 = OC11
                    ' A pending connector from the previous segment is drawn to MOP11. A negative
                    ' carried compensation first shifts the start along the edge by 2|s|. Example:
                    ' s −0.5, ykk1 10, LE 100 moves it +1 in X and −0.1 in Y.
                    If shousu1 = True Then
                        If s < 0 Then
                            Dim rq As Double = Atan(ykk1 / LE)
                            Dim rq2 As Double = s * 2 * Math.Tan(rq)
                            OP1111 = New Point3d(OP1.X - s * 2, OP1.Y + rq2, 0)
                        End If
                        Dim OP1few As Line = New Line(OP1111, MOP11)
                        OP1few.Layer = layerName1
                        If Bylayer1 = False Then
                            OP1few.ColorIndex = acColor_JG
                            OP1few.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(OP1few)
                        trans.AddNewlyCreatedDBObject(OP1few, True)
                        shousu1 = False
                    End If
                    If shousu2 = True Then
                        If s < 0 Then
                            Dim rq As Double = Atan(ykk2 / LE)
                            Dim rq2 As Double = s * 2 * Math.Tan(rq)
                            OC1111 = New Point3d(OC1.X - s * 2, OC1.Y - rq2, 0)
                        End If
                        Dim OC1few As Line = New Line(OC1111, MOC11)
                        OC1few.Layer = layerName1
                        If Bylayer1 = False Then
                            OC1few.ColorIndex = acColor_JG
                            OC1few.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(OC1few)
                        trans.AddNewlyCreatedDBObject(OC1few, True)
                        shousu2 = False
                    End If
                    ' Before a straight segment, GETlineEN1/2 may set MOP11/MOC11 and re-arm
                    ' shousu1/shousu2 for the next iteration. Before an arc, the _ARC variants
                    ' adjust only the edge end points.
                    If pathr2 = 0 Then
                        '----------------------------------第一个点插入----------------------------
                        GETlineEN1(poly, ykk1, ykk3, LE, shousu, OP11, OP2222, MOP11, shousu1)
                        GETlineEN2(poly, ykk2, ykk4, LE, shousu, OC11, OC2222, MOC11, shousu2)
                    Else
                        GETlineEN1_ARC(poly, ykk1, LE, shousu, OP11, OP2222)
                        GETlineEN2_ARC(poly, ykk2, LE, shousu, OC11, OC2222)
                    End If
                    ' This shift uses s once, not twice as in the connector case above.
                    If m1s1 = True Then
                        If s < 0 Then
                            Dim rr As Double = Atan(ykk1 / LE)
                            Dim rr2 As Double = s * Math.Tan(rr)
                            OP1111 = New Point3d(OP1.X - s, OP1.Y + rr2, 0)
                        End If
                    End If
                    If m1s2 = True Then
                        If s < 0 Then
                            Dim rr As Double = Atan(ykk2 / LE)
                            Dim rr2 As Double = s * Math.Tan(rr)
                            OC1111 = New Point3d(OC1.X - s, OC1.Y - rr2, 0)
                        End If
                    End If
                    '------------------R角不为0时，连接90线段与折线
                    If lg <> 0 Then
                        If poly.Angle1 <> 90 And (OP1111 <> MOP1) Then
                            Dim MNO As Line = New Line(MOP1, OP1111)
                            MNO.Layer = layerName1
                            If Bylayer1 = False Then
                                MNO.ColorIndex = acColor_JG
                                MNO.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(MNO)
                            trans.AddNewlyCreatedDBObject(MNO, True)
                        End If
                        If poly.Angle2 <> 90 And (OC1111 <> MOC1) Then
                            Dim MNO As Line = New Line(MOC1, OC1111)
                            MNO.Layer = layerName1
                            If Bylayer1 = False Then
                                MNO.ColorIndex = acColor_JG
                                MNO.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(MNO)
                            trans.AddNewlyCreatedDBObject(MNO, True)
                        End If
                    End If
                    ' Sloped edges are drawn per segment. When an end angle is 90, that edge is
                    ' instead drawn after the loop as one line from OP111/OC111 to the final
                    ' OP2/OC2.
                    If poly.Angle1 <> 90 Then
                        Dim NO As Line = New Line(OP1111, OP2222)
                        NO.Layer = layerName1
                        If Bylayer1 = False Then
                            NO.ColorIndex = acColor_JG
                            NO.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(NO)
                        trans.AddNewlyCreatedDBObject(NO, True)
                    End If
                    If poly.Angle2 <> 90 Then
                        Dim NO As Line = New Line(OC1111, OC2222)
                        NO.Layer = layerName1
                        If Bylayer1 = False Then
                            NO.ColorIndex = acColor_JG
                            NO.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(NO)
                        trans.AddNewlyCreatedDBObject(NO, True)
                    End If
                    ' Joins this edge's start to the running position saved before the advance,
                    ' then clears the flag; when both points coincide, nothing is drawn and the
                    ' flag stays set.
                    If m1s1 = True Then
                        If OP1111 <> LastOP2 Then
                            Dim NO As Line = New Line(OP1111, LastOP2)
                            NO.Layer = layerName1
                            If Bylayer1 = False Then
                                NO.ColorIndex = acColor_JG
                                NO.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(NO)
                            trans.AddNewlyCreatedDBObject(NO, True)
                            m1s1 = False
                        End If
                    End If
                    If m1s2 = True Then
                        If OC1111 <> LastOC2 Then
                            Dim NO As Line = New Line(OC1111, LastOC2)
                            NO.Layer = layerName1
                            If Bylayer1 = False Then
                                NO.ColorIndex = acColor_JG
                                NO.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(NO)
                            trans.AddNewlyCreatedDBObject(NO, True)
                            m1s2 = False
                        End If
                    End If
                    ' Before an arc, any gap between the edge end and the advanced running point
                    ' is bridged, and the m1s flags are armed.
                    If pathr2 <> 0 Then
                        '-------------------------补偿处连线--------------------------------------
                        If OP2222 <> OP2 Then
                            Dim N1 As Line = New Line(OP2222, OP2)
                            N1.Layer = layerName1
                            If Bylayer1 = False Then
                                N1.ColorIndex = acColor_JG
                                N1.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(N1)
                            trans.AddNewlyCreatedDBObject(N1, True)
                        End If
                        If OC2222 <> OC2 Then
                            Dim N1 As Line = New Line(OC2222, OC2)
                            N1.Layer = layerName1
                            If Bylayer1 = False Then
                                N1.ColorIndex = acColor_JG
                                N1.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(N1)
                            trans.AddNewlyCreatedDBObject(N1, True)
                        End If
                        m1s2 = True : m1s1 = True
                    End If
                    ' The compensation carries into the next segment. lg becomes 0 here, since
                    ' this branch handles only zero bulges.
                    s = 0.0
                    s = shousu
                    lg = pathr1
                Else
                    ' Arc segment: the flags are cleared because the arc is drawn from the running
                    ' points directly.
                    m1s2 = False : m1s1 = False
                    Dim arcred As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i)
                    Dim arcwhite As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i)
                    Dim xiaoy As Boolean = False
                    If arcred.Radius < arcwhite.Radius Then
                        xiaoy = True
                    End If
                    ' XC and DC are the polar angles of the arc's start and end vertices about the
                    ' red arc centre.
                    Dim CENTER As Point3d = New Point3d(arcred.Center.X, arcred.Center.Y, 0)
                    Dim XC As Double = Math.Atan2(path1.Y - CENTER.Y, path1.X - CENTER.X)
                    Dim DC As Double = Math.Atan2(path2.Y - CENTER.Y, path2.X - CENTER.X)
                    Dim jiajiao As Double = 90.0
                    Dim shinxnag As String = "无"
                    Dim x1, x2 As Double
                    GETARC1(arcred, XC, DC, arcred.Radius, x1, x2)
                    Dim arcred1, arcned2 As Double
                    ' jiajiao defaults to 90. For i > 0, it becomes the angle between the previous
                    ' vertex, the arc start and the centre; above 90 it is labelled as one fold
                    ' side, below 90 as the other, and exactly 90 keeps the default label.
                    If i > 0 Then
                        direction(pllin.GetPoint3dAt(i - 1), path1, CENTER, jiajiao, shinxnag)
                    End If
                    If jiajiao > 90 Then
                        shinxnag = "左折"
                    End If
                    If jiajiao < 90 Then
                        shinxnag = "右折"
                    End If
                    Dim E1 As Double = 90
                    Dim DG1 As String = "无"
                    ' E1 is the matching angle at the arc end toward the vertex after it; on the
                    ' last segment it stays 90.
                    If i < pllin.NumberOfVertices - 2 Then
                        direction(CENTER, path2, pllin.GetPoint3dAt(i + 2), E1, DG1)
                    End If
                    GETARCcc(poly, jiajiao, E1, arcned2, arcred1, path1, poly.Poly_white.GetPoint3dAt(i), CENTER, xiaoy)
                    ' arctextx is the X length the arc contributes to the layout. It also receives
                    ' the previous straight segment's compensation s.
                    Dim arctextx As Double = GETLenghtCC(poly, path1, path2, CENTER, i, arcned2, arcned2, s, arcred, xiaoy, shinxnag)
                    Dim arctexty1, arctexty2 As Double
                    GETYlenght(path1, path2, poly, arctexty1, arctexty2)
                    Dim Ptsr1 As New List(Of Point3d), Ptsr2 As New List(Of Point3d)
                    ' Ptsr1/Ptsr2 are offsets from the arc's start. They are used twice: added to
                    ' OP2/OC2 for the splines, and their last entries added to OP1/OC1 for the
                    ' next start points. Both lists must be non-empty.
                    GETarcPT(arcred, GETarcPTposition(arcred, XC, DC, x2), x2, arctextx, poly, Ptsr1, Ptsr2)
                    Dim shxt1 As Point3dCollection = New Point3dCollection, shxt2 As Point3dCollection = New Point3dCollection
                    If poly.Angle1 <> 90 Then
                        For Each pt As Point3d In Ptsr1
                            shxt1.Add(New Point3d(OP2.X + pt.X, OP2.Y + pt.Y, 0))
                        Next
                        '-------------------------圆弧入口处-----------------------------------
                        Using sp As Spline = New Spline(shxt1, 0, 0)
                            sp.Layer = layerName1
                            If Bylayer1 = False Then
                                sp.ColorIndex = acColor_JG
                                sp.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(sp)
                            trans.AddNewlyCreatedDBObject(sp, True)
                        End Using
                    End If
                    If poly.Angle2 <> 90 Then
                        For Each pt As Point3d In Ptsr2
                            shxt2.Add(New Point3d(OC2.X + pt.X, OC2.Y + pt.Y, 0))
                        Next
                        Using sp As Spline = New Spline(shxt2, 0, 0)
                            sp.Layer = layerName1
                            If Bylayer1 = False Then
                                sp.ColorIndex = acColor_JG
                                sp.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(sp)
                            trans.AddNewlyCreatedDBObject(sp, True)
                        End Using
                    End If
                    ' The running points advance by the arc's X length; the upper edge drops by
                    ' arctexty1 and the lower edge rises by arctexty2.
                    OP2 = New Point3d(OP2.X + arctextx, OP2.Y - arctexty1, 0)
                    OC2 = New Point3d(OC2.X + arctextx, OC2.Y + arctexty2, 0)
                    OP222 = New Point3d(OP2.X, OP2.Y, 0)
                    OC222 = New Point3d(OC2.X, OC2.Y, 0)
                    ' With NOpc False, the boundary after an arc goes on layerName2 in colour 8,
                    ' whatever the fold label.
                    If NOpc = False Then
                        Dim rl As Line = New Line(OP222, OC222)
                        rl.Layer = layerName2
                        If Bylayer1 = False Then
                            rl.ColorIndex = 8
                            rl.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(rl)
                        trans.AddNewlyCreatedDBObject(rl, True)
                    End If
                    ' Arc ticks always use the ZDB gap and length and colour 8, unlike straight
                    ' boundaries, which choose values by fold label.
                    If NOpc = True And i < pllin.NumberOfVertices - 2 Then
                        Dim OGAO As Double, OGCHANG As Double
                        OGAO = ZDBbj
                        OGCHANG = ZDBlength
                        Dim P1 As Point3d = New Point3d(OP222.X, OP222.Y - OGAO, 0)
                        Dim P2 As Point3d = New Point3d(OP222.X, OP222.Y - OGAO - OGCHANG, 0)
                        Dim C1 As Point3d = New Point3d(OC222.X, OC222.Y + OGAO, 0)
                        Dim C2 As Point3d = New Point3d(OC222.X, OC222.Y + OGAO + OGCHANG, 0)
                        Dim oge1 As Line = New Line(P1, P2)
                        Dim oge2 As Line = New Line(C1, C2)
                        oge1.Layer = layerName2
                        oge2.Layer = layerName2
                        If Bylayer2 = False Then
                            oge1.ColorIndex = 8
                            oge2.ColorIndex = 8
                            oge2.Linetype = "Continuous"
                            oge1.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(oge1)
                        trans.AddNewlyCreatedDBObject(oge1, True)
                        btr.AppendEntity(oge2)
                        trans.AddNewlyCreatedDBObject(oge2, True)
                    End If
                    ' The next start points are this iteration's OP1/OC1 plus the spline's last
                    ' offset. They are also kept as MOP1/MOC1 so the next straight segment can
                    ' join to them.
                    OP11 = New Point3d(OP1.X + Ptsr1(Ptsr1.Count - 1).X, OP1.Y + Ptsr1(Ptsr1.Count - 1).Y, 0)
                    OC11 = New Point3d(OC1.X + Ptsr2(Ptsr2.Count - 1).X, OC1.Y + Ptsr2(Ptsr2.Count - 1).Y, 0)
                    MOP1 = OP11
                    MOC1 = OC11
                    lg = pathr1
                End If
                '----------------------------------以下为添加标注都用图形的最高最低点------------------------------------------------
                GETANhightandlow(OP1, OC1, OP11, OC11, EndP1, EndC1, EndP2, EndC2)
                ' The per-segment dimension ends at the running X, or at the stub end when the
                ' layout finishes with an end extension.
                Dim xcord As Double = OP2.X
                If ExtCen2 = True And i = pllin.NumberOfVertices - 2 Then xcord = MC11.X
                '----------------------------添加标注TEXT--------------------------------------
                Dim dimpoing1 As Point3d
                Dim dimpoint2 As Point3d
                Dim dimtextpoint As Point3d
                ' DIMpoint.X moves to OP2.X after every segment, so DIMdz True measures every
                ' segment from the profile start and False chains from the previous end. Example:
                ' segments 100 and 50 give 100 and 150 with True, and 100 and 50 with False.
                If DIMdz = True Then
                    dimpoing1 = New Point3d(poly.StartPoint.X, DIMpoint.Y, 0)
                    dimpoint2 = New Point3d(xcord, DIMpoint.Y, 0)
                    dimtextpoint = New Point3d(TextPoint.X, DIMpoint.Y, 0)
                End If
                If DIMdz = False Then
                    dimpoing1 = New Point3d(DIMpoint.X, DIMpoint.Y, 0)
                    dimpoint2 = New Point3d(xcord, DIMpoint.Y, 0)
                    dimtextpoint = New Point3d(TextPoint.X, DIMpoint.Y, 0)
                End If
                Dim DimesionX1 As RotatedDimension = New RotatedDimension
                ' Per-segment dimensions take style and layer code 2, then have arrow size and
                ' text height forced from AN.
                GETdimStyle_Layer(DimesionX1, trans, db, 2)
                DimesionX1.XLine1Point = dimpoing1
                DimesionX1.TextPosition = dimtextpoint
                DimesionX1.XLine2Point = dimpoint2
                DimesionX1.DimLinePoint = dimtextpoint
                DimesionX1.Dimasz = AN / 2
                DimesionX1.Dimtxt = AN
                btr.AppendEntity(DimesionX1)
                trans.AddNewlyCreatedDBObject(DimesionX1, True)
                ' Each segment's dimension sits on its own row, 3*AN below the previous one.
                DIMpoint = New Point3d(OP2.X, DIMpoint.Y - AN * 3, 0)
                OP1 = OP11
                OC1 = OC11
            Next
            '-----------------------------总长标注------------------------------------
            If poly.Angle1 = 90 Then
                Dim no As Line = New Line(OP111, OP2)
                no.Layer = layerName1
                If Bylayer1 = False Then
                    no.ColorIndex = acColor_JG
                    no.Linetype = "Continuous"
                End If
                btr.AppendEntity(no)
                trans.AddNewlyCreatedDBObject(no, True)
            End If
            If poly.Angle2 = 90 Then
                Dim no As Line = New Line(OC111, OC2)
                no.Layer = layerName1
                If Bylayer1 = False Then
                    no.ColorIndex = acColor_JG
                    no.Linetype = "Continuous"
                End If
                btr.AppendEntity(no)
                trans.AddNewlyCreatedDBObject(no, True)
            End If
            ' LineY is the higher of the layout's start and end points on the upper edge; the
            ' overall dimension text is placed above it.
            Dim LineY As Double
            If OP111.Y > OP2.Y Then
                LineY = OP111.Y
            Else
                LineY = OP2.Y
            End If
            ' The overall length dimension scales its text to a tenth of the layout length.
            ' Example: length 500 gives text 50, arrows 25, extension 50, offset 150, and text 200
            ' above LineY.
            Dim DimesionY As RotatedDimension = New RotatedDimension
            GETdimStyle_Layer(DimesionY, trans, db, 1)
            DimesionY.Dimtxt = (OP2.X - OP111.X) / 10
            DimesionY.XLine1Point = OP111
            DimesionY.XLine2Point = OP2
            DimesionY.TextPosition = New Point3d(OP111.X + (OP2.X - OP111.X) / 2, LineY + DimesionY.Dimtxt * 4, 0)
            DimesionY.DimLinePoint = OP111
            DimesionY.Dimasz = DimesionY.Dimtxt / 2
            DimesionY.Dimexe = DimesionY.Dimtxt
            DimesionY.Dimexo = DimesionY.Dimtxt * 3
            btr.AppendEntity(DimesionY)
            trans.AddNewlyCreatedDBObject(DimesionY, True)
            ' yspaceatance is the vertical distance from the overall dimension text down to the
            ' lower edge at EndC1; it sets frame height and spacing below.
            Dim DimespointX As Point3d = New Point3d : Dim yspaceatance As Double = (DimesionY.TextPosition.Y) - (EndC1.Y)
            Dim DimespointApoint As Point3d = New Point3d : Dim DimespointEpoint As Point3d = New Point3d
            Dim DimespointLen As Double
            Dim DimespointY As Double
            ' Height dimensions use the overall text height, but never less than AN.
            DimespointY = DimesionY.Dimtxt
            If DimespointY < AN Then DimespointY = AN
            ' The two height dimensions go on opposite sides, at the vertical middle of
            ' EndP1–EndC1 and EndP2–EndC2. Which one goes right of OP2 depends on which of EndP1
            ' and EndP2 lies further right. DimespointX is the midpoint between the two, halfway
            ' down yspaceatance.
            If EndP1.X > EndP2.X Then
                DimespointApoint = New Point3d(OP2.X + DimespointY * 4, EndP1.Y - (EndP1.Y - EndC1.Y) / 2, 0)
                DimespointEpoint = New Point3d(TextPoint.X - DimespointY * 4, EndP2.Y - (EndP2.Y - EndC2.Y) / 2, 0)
                DimespointLen = DimespointApoint.X - DimespointEpoint.X
                DimespointX = New Point3d(DimespointEpoint.X + DimespointLen / 2, DimesionY.TextPosition.Y - yspaceatance / 2, 0)
            Else
                DimespointApoint = New Point3d(TextPoint.X - DimespointY * 4, EndP1.Y - (EndP1.Y - EndC1.Y) / 2, 0)
                DimespointEpoint = New Point3d(OP2.X + DimespointY * 4, EndP2.Y - (EndP2.Y - EndC2.Y) / 2, 0)
                DimespointLen = DimespointEpoint.X - DimespointApoint.X
                DimespointX = New Point3d(DimespointApoint.X + DimespointLen / 2, DimesionY.TextPosition.Y - yspaceatance / 2, 0)
            End If
            Dim xvf As Integer = 0
            ' When both extreme points share an X, the loop below starts at 1, so only the
            ' EndP2/EndC2 height dimension is drawn, and the frame width is measured from OP111.
            If EndP1.X = EndP2.X Then
                xvf = 1
                DimespointLen = DimespointEpoint.X - OP111.X
                DimespointX = New Point3d(OP111.X + DimespointLen / 2, DimesionY.TextPosition.Y - yspaceatance / 2, 0)
            End If
            ' DimesionpointStart ends as the leftmost height-dimension text point; the name label
            ' is placed from it.
            Dim DimesionpointStart As Point3d = New Point3d(Double.MaxValue, Double.MaxValue, 0)
            For i As Integer = xvf To 1
                Dim MP1 As Point3d = New Point3d, MP2 As Point3d = New Point3d, MP3 As Point3d = New Point3d
                If i = 0 Then
                    MP1 = EndP1 : MP2 = EndC1 : MP3 = DimespointApoint
                End If
                If i = 1 Then
                    MP1 = EndP2 : MP2 = EndC2 : MP3 = DimespointEpoint
                End If
                If MP3.X < DimesionpointStart.X Then DimesionpointStart = MP3
                Dim DimesionX As RotatedDimension = New RotatedDimension
                GETdimStyle_Layer(DimesionX, trans, db, 1)
                DimesionX.XLine1Point = MP1
                DimesionX.TextPosition = MP3
                DimesionX.XLine2Point = MP2
                DimesionX.DimLinePoint = MP3
                ' Rotation PI/2 makes these vertical dimensions. Dimexo is set so the extension
                ' lines stop one text height short of the text point. Example: MP3 40 units from
                ' MP1 with text 5 gives offset 35.
                DimesionX.Rotation = PI / 2
                DimesionX.Dimtxt = DimespointY
                DimesionX.Dimexe = DimesionX.Dimtxt
                DimesionX.Dimexo = Math.Abs(MP3.X - MP1.X) - DimesionX.Dimtxt
                DimesionX.Dimasz = DimesionX.Dimtxt / 2
                btr.AppendEntity(DimesionX)
                trans.AddNewlyCreatedDBObject(DimesionX, True)
            Next
            ' jianju_X and jianju_Y only grow, so they keep the largest layout width and twice the
            ' largest height across calls.
            If jianju_X < Math.Abs(DimespointApoint.X - DimespointEpoint.X) Then
                jianju_X = Math.Abs(DimespointApoint.X - DimespointEpoint.X)
            End If
            If jianju_Y < yspaceatance * 2 Then
                jianju_Y = yspaceatance * 2
            End If
            '-------------------外框--------------------------
            Dim ff1, ff2 As Point3d
            Call New dalbeno.DalbeNo.HDF().GETbox(pllin, ff1, ff2)
            Dim BoxPoint As Point3d = New Point3d(OP111.X + (OP2.X - OP111.X) / 2, DimesionY.TextPosition.Y, 0)
            Dim BoxLenght As Double = OP2.X - OP111.X
            Dim FameBJ As New List(Of Entity)
            ' Frame entities come from indicate or newindicate when shiyi or Useframe is set. If
            ' both DIMstyl flags are True, newindicate's result replaces indicate's.
            If DIMstyl1 = True And (shiyi = True Or Useframe = True) Then FameBJ = indicate(poly, BoxPoint, BoxLenght)
            If DIMstyl2 = True And (shiyi = True Or Useframe = True) Then FameBJ = newindicate(poly, BoxPoint, BoxLenght)
            ' Frame entities are added to model space only when shiyi is set. With Useframe
            ' they are handed to frame().
            If shiyi = True And Useframe = False Then
                For Each ent As Entity In FameBJ
                    btr.AppendEntity(ent)
                    trans.AddNewlyCreatedDBObject(ent, True)
                Next
            End If
            ' The area text goes 2*AN below the lower edge, centred on the layout length.
            Dim DimespointAREA As Point3d = New Point3d(OP111.X + (OP2.X - OP111.X) / 2, EndC1.Y - AN * 2, 0)
            '----------------------------------面积标注-----------------------------
            Dim AreaSUM As Double = 0
            ' Area is the height EndP1.Y−EndC1.Y times the layout length, divided by 1,000,000 and
            ' rounded to 2 decimals. Example: 200 × 1500 gives 0.3.
            AreaSUM = Round((EndP1.Y - EndC1.Y) * (OP2.X - OP111.X) / 1000000, 2)
            If Garea = True Then GETarea(AreaSUM, DimespointAREA, AN, poly.Num, Round(LgSum1 / 1000, 2))
            ' Running totals across calls: LgSum1/1000 rounded to 2 decimals and the area, each
            ' multiplied by the part quantity poly.Num.
            AllPCL += Round(LgSum1 / 1000, 2) * poly.Num
            AllArea += AreaSUM * poly.Num
            ' In frame mode the metrics, thickness, material label, Snum, area, boundary length
            ' and NumberOfVertices−2 (the interior vertex count) go into an Openvalue for frame,
            ' which returns width and height. The spacing fields grow to those plus 500.
            If Useframe = True Then
                Dim ENS As New List(Of Entity)
                Dim PCLV As String
                ' PCLV is set only when M201 or M304 is True; if both are, M304 wins.
                If M201 = True Then PCLV = "201"
                If M304 = True Then PCLV = "304"
                Dim OV As New Openvalue(DimespointX, DimespointLen, yspaceatance, ENS, Round(poly.Thickness, 2), PCLV, Snum, AreaSUM, LgSum1 / 1000, pllin.NumberOfVertices - 2, poly.Num)
                Dim lights As Double, highth As Double
                frame(OV, lights, highth, FameBJ)
                If jianju_X < lights + 500 Then jianju_X = lights + 500
                If jianju_Y < highth + 500 Then jianju_Y = highth + 500
            End If
            ' The name label sits 5 text heights left of the leftmost height dimension, at twice
            ' that height, in colour index 1.
            Dim Name As New MText
            Name.Location = New Point3d(DimesionpointStart.X - DimespointY * 5, DimesionpointStart.Y, 0)
            Name.TextHeight = DimespointY * 2
            Name.Contents = poly.SN
            Name.Attachment = AttachmentPoint.MiddleCenter
            Name.ColorIndex = 1
            btr.AppendEntity(Name)
            trans.AddNewlyCreatedDBObject(Name, True)
            ' Snum increments only on this successful path, after it has been passed to Openvalue,
            ' and just before the commit.
            Snum += 1
            trans.Commit()
        End Using
    End Sub
End Class
