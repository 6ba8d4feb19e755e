' Unfolds a bent sheet-metal profile into a flat strip and draws it, with its dimensions, into
' model space of the active drawing. open_A walks the red polyline of the PolyPT one segment at a
' time and keeps two running points, one for the upper edge of the strip and one for the lower
' edge. A straight segment moves them on by its length plus end corrections from GETcc or from an
' offset arc. An arc moves them on by the length GETLenghtCC returns. Each step draws fold marks,
' slanted edges and a running dimension. After the loop it closes the outline, adds the overall
' and height dimensions, area text, an optional frame and the serial number, and adds to running
' totals such as AllPCL, AllArea and Snum. Every entity goes into one transaction that is
' committed only at the very end.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports dalbeno.DalbeNo
Imports obmelia
Imports obmelia.PrileNor
Partial Public Class Sheet_Metal
    ''' <summary>
    ''' poly supplies the red and white polylines, thickness, edge angles, count and serial number,
    ''' and Deepen is handed on to Getfirst_AA and GETcc. Nothing is drawn if the length check
    ''' fails, and nothing is kept unless the transaction reaches Commit.
    ''' </summary>
    Public Sub open_A(ByVal poly As PrileNor.PolyPT, ByVal Deepen As List(Of Line))
        Dim acCurDb = Core.Application.DocumentManager.MdiActiveDocument
        Dim A_Db As Database = acCurDb.Database
        Dim ed As Editor = acCurDb.Editor
        Dim allLenght As Double, leng As Double, ypos As Double
        Dim yend As Double, yforward As Double
        Dim firstleng As Double
        ' allLenght is read only after this call, so the length check below depends on what
        ' GETfirst leaves in it; firstleng itself only feeds GETAN, whose result textXishu is the
        ' text size that scales the offsets and dimensions below.
        firstleng = GETfirst(poly, allLenght, ypos)
        Dim YYpos As Double = 0
        Dim textXishu As Double = GETAN(poly, firstleng)
        ' tOpos0 sits three text sizes left of the start and gives the text X of every running
        ' dimension and the serial number; tOpos1 starts one text size below the start and moves
        ' down once per segment.
        Dim tOpos0 As New Point3d(poly.StartPoint.X - textXishu * 3, poly.StartPoint.Y, 0) '尺寸标注在下面总长放
        Dim tOpos1 As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - textXishu, 0)
        ' A strip no longer than the sheet thickness is rejected before any transaction starts, so
        ' the drawing is not touched; for example thickness 1.5 with a total length of 1.2 stops
        ' here.
        If allLenght <= poly.Thickness Then
            ed.WriteMessage("料长不合理，请调整长度 ")
            Exit Sub
        End If
        ' DycMM is the width of the flat strip: the upper edge starts at poly.StartPoint and the
        ' lower edge at the same X but DycMM lower, as start3d_1 shows.
        Dim DycMM As Double = Getfirst_AA(poly, Deepen) ' 筋厚度 增加尺寸
        Using ts As Transaction = A_Db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = ts.GetObject(A_Db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = ts.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim l_Poly As Polyline = poly.Poly_red
            Dim ZYylenght As Double
            Dim start3d As Point3d = poly.StartPoint
            Dim end3d As Point3d
            Dim start3d_1 As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - DycMM, 0)   '增加尺寸
            Dim end3d_1 As Point3d
            Dim ExLINE As Boolean = False, ExLINE_end As Boolean = False 'EXvalue2 EXlineK
            ' The extension flags are looked up only in the default punching mode; with NOpc set,
            ' both stay False, so neither a start nor an end extension is drawn.
            If NOpc = False Then
                GETEXlen(l_Poly, ExLINE, ExLINE_end)
            End If
            '生成门式折边料图形
            Dim start3d_up As New Point3d
            Dim start3d_down As New Point3d
            Dim start3d_up_old As New Point3d
            Dim start3d_down_old As New Point3d
            Dim start3d_up_old1 As New Point3d
            Dim start3d_down_old1 As New Point3d
            Dim start3d_up_old2 As New Point3d
            Dim start3d_down_old2 As New Point3d
            Dim ARCbo As Boolean = False, ARCbookCC As Boolean = False
            Dim pcGONG As Integer
            ' A start extension draws the upper and lower edges EXvalue2 long to the right, closes
            ' them at the start with xyline3, and then moves both start points to the far end so
            ' the first segment begins after the extension.
            If ExLINE = True Then '增加拉伸到下一个折边
                Dim xyLine As New Line(start3d, New Point3d(start3d.X + EXvalue2, start3d.Y, 0))
                '分开打
                Dim xyline2 As New Line(start3d_1, New Point3d(start3d_1.X + EXvalue2, start3d_1.Y, 0))
                xyLine.Layer = layerName1
                xyline2.Layer = layerName1
                If Bylayer1 = False Then
                    xyLine.ColorIndex = acColor_JG
                    xyline2.ColorIndex = acColor_JG
                    xyLine.Linetype = "Continuous"
                    xyline2.Linetype = "Continuous"
                End If
                btr.AppendEntity(xyLine)
                ts.AddNewlyCreatedDBObject(xyLine, True)

                btr.AppendEntity(xyline2)
                ts.AddNewlyCreatedDBObject(xyline2, True)
                '增加尺寸连接
                Dim xyline3 As New Line(xyLine.StartPoint, xyline2.StartPoint)
                xyline3.Layer = layerName1
                If Bylayer1 = False Then
                    xyline3.ColorIndex = acColor_JG
                    xyline3.Linetype = "Continuous"
                End If
                btr.AppendEntity(xyline3)
                ts.AddNewlyCreatedDBObject(xyline3, True)
                ' The optional EXlineK mark crosses the strip where the extension meets the first
                ' segment and reaches 5 units past each edge, on the fold layer rather than the
                ' outline layer.
                If EXlineK = True Then
                    Dim L1 As New Line(New Point3d(xyLine.EndPoint.X, xyLine.EndPoint.Y + 5, 0), New Point3d(xyline2.EndPoint.X, xyline2.EndPoint.Y - 5, 0))
                    L1.Layer = layerName2
                    If Bylayer2 = False Then
                        L1.ColorIndex = acColor_JD
                        L1.Linetype = "Continuous"
                    End If
                    btr.AppendEntity(L1)
                    ts.AddNewlyCreatedDBObject(L1, True)
                End If
                start3d = xyLine.EndPoint
                start3d_1 = xyline2.EndPoint
            End If


            ' Without a start extension the strip is closed at its start by one line across its
            ' width.
            If ExLINE = False Then
                Dim xyLine3 As New Line(start3d, start3d_1)
                xyLine3.Layer = layerName1
                If Bylayer1 = False Then
                    xyLine3.ColorIndex = acColor_JG
                    xyLine3.Linetype = "Continuous"
                End If
                btr.AppendEntity(xyLine3)
                ts.AddNewlyCreatedDBObject(xyLine3, True)
            End If

            ' The _old pair keeps the start of the pattern for the right-angle edges and the
            ' overall dimension; _old1 and _old2 are handed to GETANhightandlow on each pass, and
            ' the values they end up with decide the height dimensions after the loop.
            start3d_up = start3d
            start3d_down = start3d_1
            start3d_up_old = start3d
            start3d_down_old = start3d_1

            start3d_up_old1 = start3d
            start3d_down_old1 = start3d_1

            start3d_up_old2 = start3d
            start3d_down_old2 = start3d_1
            ARCbo = False
            ARCbookCC = False
            pcGONG = 0
            ' skAft is declared outside the loop, so on the last segment, which has no following
            ' bulge, it keeps the value read on the previous pass, or 0 when the polyline has a
            ' single segment.
            Dim skAft As Double
            ' Each pass handles the segment from vertex i to vertex i+1, so the last pass is i =
            ' NumberOfVertices - 2; a zero bulge takes the straight branch and any other bulge
            ' takes the arc branch.
            For i = 0 To l_Poly.NumberOfVertices - 2
                Dim v As Point3d = l_Poly.GetPoint3dAt(i)
                Dim w As Point3d = l_Poly.GetPoint3dAt(i + 1)
                Dim skBq = l_Poly.GetBulgeAt(i)
                If i < l_Poly.NumberOfVertices - 2 Then
                    skAft = l_Poly.GetBulgeAt(i + 1)    '获取下一个点的凸度值
                End If
                Dim end3d_cc As New Point3d
                If skBq = 0 Then
                    Dim Lalong As Double = New Line(v, w).Length
                    ' The length is rounded one place beyond Precision only when PrecisionINL is
                    ' -1; otherwise the raw length is used.
                    If PrecisionINL = -1 Then
                        Lalong = Math.Round(Lalong, Precision + 1)
                    End If
                    Dim FNAJIAO As Double = 0
                    Dim Pname As String = "无"
                    ' Only a segment with a following vertex gets a fold angle and side from
                    ' direction; on the last segment Pname stays "无" and FNAJIAO stays 0.
                    If i + 1 <= l_Poly.NumberOfVertices - 2 Then
                        Dim vv1 = l_Poly.GetPoint3dAt(i + 2)
                        direction(v, w, vv1, FNAJIAO, Pname)
                    End If

                    ZYylenght = 0
                    ' When the next segment is straight, the end correction comes from GETcc,
                    ' which also gets pcGONG for the layer choice below; pcGONG is reset first so
                    ' a corner from an earlier pass does not carry into this one.
                    If skAft = 0 Then
                        pcGONG = 0
                        GETcc(Pname, FNAJIAO, ZYylenght, poly.Thickness, poly.RMthickness, Deepen, w, poly.Poly_white.GetPoint3dAt(i + 1), pcGONG)
                    Else  '下一个点为圆弧

                        Dim ARC_Red As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i + 1)      '获取下一个圆弧对象
                        Dim ARC_white As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i + 1)

                        Dim bo As Boolean = False
                        ' bo is True when the red arc has the smaller radius than the white one,
                        ' i.e. the red line runs on the inner side of the bend; this picks the
                        ' offset distance below.
                        If ARC_Red.Radius < ARC_white.Radius Then
                            bo = True
                        Else
                            bo = False
                        End If
                        Dim OPCSLINE As DBObjectCollection
                        Dim Opcs As Polyline
                        ' The red polyline is offset by either RMthickness or Thickness minus
                        ' RMthickness, and NOpc swaps which one goes with bo; with M304 the offset
                        ' is RMthickness whatever bo is.
                        If NOpc = False Then '普通偏差方向
                            If M201 = True Then
                                If bo = True Then
                                    OPCSLINE = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                                Else
                                    OPCSLINE = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                                End If
                            End If
                            If M304 = True Then
                                OPCSLINE = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        Else
                            If bo = True Then
                                OPCSLINE = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                            Else
                                OPCSLINE = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        End If
                        ' Only the first curve of the offset is used, and only if it is a
                        ' Polyline; its vertex i+1 (ARC2) is where the offset arc starts.
                        If OPCSLINE.Count > 0 Then
                            Opcs = TryCast(OPCSLINE.Item(0), Polyline)
                        End If

                        Dim ARC1 As CircularArc2d = Opcs.GetArcSegment2dAt(i + 1)      '获取下一个圆弧对象
                        Dim ARC2 As Point3d = Opcs.GetPoint3dAt(i + 1)
                        Dim ARC3 As Point3d = Opcs.GetPoint3dAt(i + 2)
                        Dim st_Arc1 As Double = Atan2(ARC2.Y - ARC1.Center.Y, ARC2.X - ARC1.Center.X)
                        Dim end_Arc1 As Double = Atan2(ARC3.Y - ARC1.Center.Y, ARC3.X - ARC1.Center.X)
                        ' The arc and its end points are read into locals before DisposeCurves
                        ' releases the offset curves, so nothing below touches the disposed
                        ' objects.
                        DisposeCurves(OPCSLINE)


                        ' ZYylenght becomes the distance from w to ARC2 times the cosine of the
                        ' angle direction reports at w. For example, length 2 at 60 degrees gives
                        ' 2 × sin 30 = 1, and at 120 degrees gives -(2 × sin 30) = -1; at exactly
                        ' 90 it stays 0.
                        If i < poly.Poly_red.NumberOfVertices - 2 Then
                            Dim Line1 As New Line(w, ARC2)
                            Dim Lalong1 As Double = Line1.Length
                            Dim RANJIAO As Double
                            Dim RPname As String
                            direction(v, w, ARC2, RANJIAO, RPname)
                            '开始计算三角形的长
                            If RANJIAO < 90 Then
                                ZYylenght = Lalong1 * Math.Sin((90 - RANJIAO) * Math.PI / 180)
                            End If
                            If RANJIAO > 90 Then
                                ZYylenght = -(Lalong1 * Math.Sin((RANJIAO - 90) * Math.PI / 180))
                            End If
                        End If
                    End If
                    ' leng holds the end correction of the previous straight segment (or 0 at the
                    ' start); it is rounded the same way as this segment's correction before both
                    ' are added to the step below.
                    leng = Math.Round(leng, Precision + 1)
                    ZYylenght = Math.Round(ZYylenght, Precision + 1)

                    '*增加计算Y方向的曲长
                    Dim lll1 As Double = 0
                    Dim bbb1 As Double = 0
                    Dim lll2 As Double = 0
                    Dim bbb2 As Double = 0
                    Dim lll3 As Double = 0
                    ' GETYlenght_A gives lll1 and bbb1, how far the upper edge drops and the lower
                    ' edge rises over this segment; lll2, bbb2 and lll3 describe the next segment
                    ' and stay 0 on the last one.
                    GETYlenght_A(v, w, poly, lll1, bbb1, ZYylenght, leng)
                    If i < l_Poly.NumberOfVertices - 2 Then
                        Dim jjNameX3d As Point3d = l_Poly.GetPoint3dAt(i + 2)
                        GETYlenght(w, jjNameX3d, poly, lll2, bbb2)
                        lll3 = New Line(w, jjNameX3d).Length
                    End If
                    Dim PCjiaoduSh As Double = 0
                    Dim PCjiaoduXia As Double = 0
                    Dim PCycSh As Double = 0
                    Dim PCycXia As Double = 0
                    GETpcbuzheng(poly, lll1, bbb1, lll2, bbb2, Lalong, lll3, PCycSh, PCycXia, ZYylenght)
                    '量出平行线的长度
                    start3d_up = New Point3d(start3d_up.X + Lalong + ZYylenght + leng, start3d_up.Y - lll1, 0)
                    start3d_down = New Point3d(start3d_down.X + Lalong + ZYylenght + leng, start3d_down.Y + bbb1, 0)
                    Dim up_pos As Point3d = start3d_up
                    Dim down_pos As Point3d = start3d_down
                    ' On an inner segment a full fold line is drawn only in the default punching
                    ' mode; on the last segment the line closes the strip unless an end extension
                    ' will close it further right.
                    If (NOpc = False Or i = l_Poly.NumberOfVertices - 2) AndAlso (i < l_Poly.NumberOfVertices - 2 Or ExLINE_end = False) Then '默认穿孔方向输入
                        Dim pline As New Line(up_pos, down_pos)
                        ' The last cross line is the end of the outline, so it takes the outline
                        ' layer and colour instead of a fold layer.
                        If i = l_Poly.NumberOfVertices - 2 Then
                            pline.Layer = layerName1
                            If Bylayer1 = False Then
                                pline.ColorIndex = acColor_JG
                                pline.Linetype = "Continuous"
                            End If
                        Else
                            ' Lines made by an automatic corner (pcGONG 1 to 3) use the DP layer
                            ' and colour settings when that DP layer name is not empty. Otherwise they
                            ' fall back to the fold-direction layer.
                            If pcGONG = 0 Then '不是自动封角
                                If Pname = "左折" Then
                                    pline.Layer = layerName2
                                End If
                                If Pname = "右折" Then
                                    pline.Layer = layerName3
                                End If
                            Else
                                Select Case pcGONG
                                    Case 1
                                        If DPlayerName1 = "" Then
                                            If Pname = "左折" Then
                                                pline.Layer = layerName2
                                            End If
                                            If Pname = "右折" Then
                                                pline.Layer = layerName3
                                            End If
                                        Else
                                            pline.Layer = DPlayerName1
                                            pline.ColorIndex = DPColor1
                                        End If
                                    Case 2
                                        If DPlayerName2 = "" Then
                                            If Pname = "左折" Then
                                                pline.Layer = layerName2
                                            End If
                                            If Pname = "右折" Then
                                                pline.Layer = layerName3
                                            End If
                                        Else
                                            pline.Layer = DPlayerName2
                                            pline.ColorIndex = DPColor2
                                        End If
                                    Case 3
                                        If DPlayerName3 = "" Then
                                            If Pname = "左折" Then
                                                pline.Layer = layerName2
                                            End If
                                            If Pname = "右折" Then
                                                pline.Layer = layerName3
                                            End If
                                        Else
                                            pline.Layer = DPlayerName3
                                            pline.ColorIndex = DPColor3
                                        End If
                                End Select
                            End If

                            ' Only fold lines followed by a straight segment get the fold colours
                            ' and dash setting, and only their lengths are summed into YYpos,
                            ' which later becomes the fold-line total; a fold before an arc is
                            ' drawn grey (colour 8) whatever Bylayer2 says.
                            If skAft = 0 Then
                                If Bylayer2 = False Then
                                    If pcGONG = 0 Then '不是自动封角
                                        If Pname = "左折" Then
                                            pline.ColorIndex = acColor_PC  '定义
                                        End If
                                        If Pname = "右折" Then
                                            pline.ColorIndex = acColor_PC_fan '定义
                                        End If
                                    End If
                                    If Dash = True Then
                                        pline.Linetype = "ACAD_ISO03W100"
                                    End If
                                    If Dash = False Then
                                        pline.Linetype = "Continuous"
                                    End If
                                End If
                                YYpos += pline.Length
                            Else
                                pline.ColorIndex = 8
                            End If
                        End If

                        btr.AppendEntity(pline)
                        ts.AddNewlyCreatedDBObject(pline, True)
                    End If
                    ' In the other punching mode an inner fold gets two short ticks instead of a
                    ' full line, each starting pclinePosition inside an edge and running
                    ' pcLineLength towards the middle. For example, position 5 and length 10 from
                    ' an edge at Y 0 give a tick from Y -5 to Y -15.
                    If NOpc = True And i < l_Poly.NumberOfVertices - 2 Then
                        Dim pclinePosition As Double
                        Dim pcLineLength As Double
                        If Pname = "右折" Then '用FD
                            pclinePosition = FDBbj
                            pcLineLength = FDBlength
                        End If
                        If Pname = "左折" Then
                            pclinePosition = ZDBbj
                            pcLineLength = ZDBlength
                        End If
                        Dim L1 As New Point3d(up_pos.X, up_pos.Y - pclinePosition, 0)
                        Dim L2 As New Point3d(up_pos.X, up_pos.Y - pclinePosition - pcLineLength, 0)
                        Dim L3 As New Point3d(down_pos.X, down_pos.Y + pclinePosition, 0)
                        Dim L4 As New Point3d(down_pos.X, down_pos.Y + pclinePosition + pcLineLength, 0)
                        Dim PCL As New Line(L1, L2)
                        Dim PCL2 As New Line(L3, L4)
                        If Pname = "左折" Then
                            PCL.Layer = layerName2
                        End If
                        If Pname = "左折" Then
                            PCL2.Layer = layerName2
                        End If
                        If Pname = "右折" Then
                            PCL.Layer = layerName3
                        End If
                        If Pname = "右折" Then
                            PCL2.Layer = layerName3
                        End If
                        If Bylayer2 = False Then
                            If skAft = 0 Then
                                If Pname = "左折" Then
                                    PCL.ColorIndex = acColor_PC
                                    PCL2.ColorIndex = acColor_PC
                                End If
                                If Pname = "右折" Then
                                    PCL.ColorIndex = acColor_PC_fan
                                    PCL2.ColorIndex = acColor_PC_fan
                                End If
                            Else
                                PCL.ColorIndex = 8
                                PCL2.ColorIndex = 8
                            End If
                            PCL2.Linetype = "Continuous"
                            PCL.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(PCL)
                        ts.AddNewlyCreatedDBObject(PCL, True)

                        btr.AppendEntity(PCL2)
                        ts.AddNewlyCreatedDBObject(PCL2, True)

                    End If
                    ' The end extension repeats the start extension on the far side: both edges go
                    ' EXvalue2 further right, a line closes them, and end3d_cc records the new
                    ' right end so the running dimension reaches it.
                    If ExLINE_end = True And i = l_Poly.NumberOfVertices - 2 And NOpc = False Then '增加拉伸到下一个折边
                        '分开打
                        Dim xyLine As New Line(New Point3d(up_pos.X, up_pos.Y, 0), New Point3d(up_pos.X + EXvalue2, up_pos.Y, 0))
                        Dim xyline2 As New Line(New Point3d(down_pos.X, down_pos.Y, 0), New Point3d(down_pos.X + EXvalue2, down_pos.Y, 0))
                        xyLine.Layer = layerName1
                        xyline2.Layer = layerName1
                        If Bylayer1 = False Then
                            xyLine.ColorIndex = acColor_JG
                            xyLine.Linetype = "Continuous"
                            xyline2.ColorIndex = acColor_JG
                            xyline2.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(xyLine)
                        ts.AddNewlyCreatedDBObject(xyLine, True)

                        btr.AppendEntity(xyline2)
                        ts.AddNewlyCreatedDBObject(xyline2, True)
                        '增加尺寸连接
                        Dim xyline3 As New Line(xyLine.EndPoint, xyline2.EndPoint)
                        xyline3.Layer = layerName1
                        If Bylayer1 = False Then
                            xyline3.ColorIndex = acColor_JG
                            xyline3.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(xyline3)
                        ts.AddNewlyCreatedDBObject(xyline3, True)
                        If EXlineK = True Then
                            Dim xyline4 As New Line(New Point3d(xyLine.StartPoint.X, xyLine.StartPoint.Y + 5, 0), New Point3d(xyline2.StartPoint.X, xyline2.StartPoint.Y - 5, 0))
                            xyline4.Layer = layerName2
                            If Bylayer2 = False Then
                                xyline4.ColorIndex = acColor_JD
                                xyline4.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(xyline4)
                            ts.AddNewlyCreatedDBObject(xyline4, True)
                        End If
                        '增加拉伸折边线
                        end3d_cc = xyLine.EndPoint
                    End If
                    PCjiaoduSh = 0
                    PCjiaoduXia = 0
                    ' GETYend_A works out end3d and end3d_1, the ends of the slanted upper and
                    ' lower edges for this segment, from the current start points and the edge
                    ' offsets lll1 and bbb1.
                    GETYend_A(end3d, end3d_1, start3d_up, start3d, start3d_1, PCjiaoduSh, PCjiaoduXia, lll1, bbb1, skAft)
                    Dim Ostart1 As Point3d = start3d
                    Dim Ostart2 As Point3d = start3d_1
                    Dim Oend1 As Point3d = end3d
                    Dim Oend2 As Point3d = end3d_1
                    ' An edge angle other than 90 gives a slanted edge that is drawn piece by
                    ' piece here; at exactly 90 the edge is drawn once after the loop as a single
                    ' straight line.
                    If poly.Angle1 <> 90 Then
                        Dim sideLine1 As New Line(Ostart1, Oend1)
                        sideLine1.Layer = layerName1
                        If Bylayer1 = False Then
                            sideLine1.ColorIndex = acColor_JG
                            sideLine1.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(sideLine1)
                        ts.AddNewlyCreatedDBObject(sideLine1, True)
                    End If
                    If poly.Angle2 <> 90 Then
                        Dim sideLine2 As New Line(Ostart2, Oend2)
                        sideLine2.Layer = layerName1
                        If Bylayer1 = False Then
                            sideLine2.ColorIndex = acColor_JG
                            sideLine2.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(sideLine2)
                        ts.AddNewlyCreatedDBObject(sideLine2, True)
                    End If
                    leng = 0
                    ' This segment's end correction becomes the next segment's carried leng, which
                    ' is added to its step.
                    leng = ZYylenght
                Else
                    ARCbo = False
                    ARCbookCC = False
                    Dim ARC_Red As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i)
                    Dim ARC_white As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i)
                    Dim Arc_Center As New Point3d(ARC_Red.Center.X, ARC_Red.Center.Y, 0)
                    Dim bo As Boolean = False
                    If ARC_Red.Radius < ARC_white.Radius Then
                        bo = True
                    Else
                        bo = False
                        '计算里面的圆弧大小
                    End If
                    Dim bjiao As Double = 90
                    Dim bjiaoname As String = "无"
                    '----------------
                    Dim st_Arc As Double = Atan2(v.Y - Arc_Center.Y, v.X - Arc_Center.X)
                    Dim end_Arc As Double = Atan2(w.Y - Arc_Center.Y, w.X - Arc_Center.X)
                    Dim bulge As Double
                    Dim bulgeLL As Double
                    GETARC1(ARC_Red, st_Arc, end_Arc, ARC_Red.Radius, bulge, bulgeLL)
                    ' Only an arc with a segment before it gets a measured entry angle; bjiao
                    ' above 90 names a "左折" and below 90 a "右折", and exactly 90 keeps whatever
                    ' name direction gave, or "无" when i is 0.
                    If i > 0 Then
                        Dim v2_U = l_Poly.GetPoint3dAt(i - 1)
                        direction(v2_U, v, Arc_Center, bjiao, bjiaoname)
                    End If
                    If bjiao > 90 Then
                        bjiaoname = "左折"
                    End If
                    If bjiao < 90 Then
                        bjiaoname = "右折"
                    End If
                    Dim FAbjiao As Double = 90
                    Dim FAbjiaoName As String = "无"
                    '下一段圆弧的角度大小  anglelength
                    If i < l_Poly.NumberOfVertices - 2 Then
                        Dim v_3 = l_Poly.GetPoint3dAt(i + 2)
                        direction(Arc_Center, w, v_3, FAbjiao, FAbjiaoName)
                    End If

                    Dim acol As Double
                    Dim ANname As String
                    GETARCcc(poly, bjiao, FAbjiao, acol, ANname, v, poly.Poly_white.GetPoint3dAt(i), Arc_Center, bo)
                    '开始计算大小--
                    Dim YYpolyLC As Double = GETLenghtCC(poly, v, w, Arc_Center, i, acol, acol, leng, ARC_Red, bo, bjiaoname)
                    GETYlenght(v, w, poly, yforward, yend)
                    '圆弧折边 求出中点
                    Dim aLine As New List(Of Point3d) '弧高排序
                    Dim aLine2 As New List(Of Point3d) '弧高排序
                    ' aLine and aLine2 receive the points of the upper and lower edge curves
                    ' relative to their start, and they are spaced using the flat length YYpolyLC.
                    GETarcPT(ARC_Red, GETarcPTposition(ARC_Red, st_Arc, end_Arc, bulgeLL), bulgeLL, YYpolyLC, poly, aLine, aLine2)
                    '--------表示原生
                    Dim Point3dC As New Point3dCollection
                    Dim Point3dC2 As New Point3dCollection
                    'arc --线知道后 一样 设定弧高 和斜度即可
                    If poly.Angle1 <> 90 Then
                        For Each j As Point3d In aLine
                            Point3dC.Add(New Point3d(start3d_up.X + j.X, start3d_up.Y + j.Y, 0))
                        Next
                        Using AllSpline As New Spline(Point3dC, 0, 0)
                            AllSpline.Layer = layerName1
                            If Bylayer1 = False Then
                                AllSpline.ColorIndex = acColor_JG
                                AllSpline.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(AllSpline)
                            ts.AddNewlyCreatedDBObject(AllSpline, True)
                        End Using
                    End If
                    If poly.Angle2 <> 90 Then
                        For Each j As Point3d In aLine2
                            Point3dC2.Add(New Point3d(start3d_down.X + j.X, start3d_down.Y + j.Y, 0))
                        Next
                        Using AllSpline2 As New Spline(Point3dC2, 0, 0)
                            AllSpline2.Layer = layerName1
                            If Bylayer1 = False Then
                                AllSpline2.ColorIndex = acColor_JG
                                AllSpline2.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(AllSpline2)
                            ts.AddNewlyCreatedDBObject(AllSpline2, True)
                        End Using
                    End If
                    '原线
                    start3d_up = New Point3d(start3d_up.X + YYpolyLC, start3d_up.Y - yforward, 0)
                    start3d_down = New Point3d(start3d_down.X + YYpolyLC, start3d_down.Y + yend, 0)
                    Dim Lstart1 As New Point3d(start3d_up.X, start3d_up.Y, 0)
                    Dim Lstart2 As New Point3d(start3d_down.X, start3d_down.Y, 0)
                    ' In the default punching mode the end of the arc gets a line across the strip
                    ' on the fold layer, turned grey (colour 8) when Bylayer1 is False.
                    If NOpc = False Then
                        Dim L431 As New Line(Lstart1, Lstart2)
                        L431.Layer = layerName2
                        If Bylayer1 = False Then
                            L431.ColorIndex = 8
                            L431.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(L431)
                        ts.AddNewlyCreatedDBObject(L431, True)
                    End If

                    ' The ticks after an arc always use the left-fold settings and the fold layer,
                    ' whatever the direction of the bend.
                    If NOpc = True And i < l_Poly.NumberOfVertices - 2 Then
                        Dim pclinePosition As Double = ZDBbj
                        Dim pcLineLength As Double = ZDBlength
                        Dim L1 As New Point3d(Lstart1.X, Lstart1.Y - pclinePosition, 0)
                        Dim L2 As New Point3d(Lstart1.X, Lstart1.Y - pclinePosition - pcLineLength, 0)
                        Dim L3 As New Point3d(Lstart2.X, Lstart2.Y + pclinePosition, 0)
                        Dim L4 As New Point3d(Lstart2.X, Lstart2.Y + pclinePosition + pcLineLength, 0)
                        Dim PCL As New Line(L1, L2)
                        Dim PCL2 As New Line(L3, L4)
                        PCL.Layer = layerName2
                        PCL2.Layer = layerName2
                        If Bylayer2 = False Then
                            PCL.ColorIndex = 8
                            PCL2.ColorIndex = 8
                            PCL2.Linetype = "Continuous"
                            PCL.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(PCL)
                        ts.AddNewlyCreatedDBObject(PCL, True)
                        btr.AppendEntity(PCL2)
                        ts.AddNewlyCreatedDBObject(PCL2, True)
                    End If
                    ' The slanted-edge ends are the last relative point of each curve added to
                    ' start3d and start3d_1, so GETarcPT must return at least one point in each
                    ' list.
                    end3d = New Point3d(start3d.X + aLine.Item(aLine.Count - 1).X, start3d.Y + aLine.Item(aLine.Count - 1).Y, 0)
                    end3d_1 = New Point3d(start3d_1.X + aLine2.Item(aLine2.Count - 1).X, start3d_1.Y + aLine2.Item(aLine2.Count - 1).Y, 0)
                End If
                GETANhightandlow(start3d, start3d_1, end3d, end3d_1, start3d_up_old1, start3d_down_old1, start3d_up_old2, start3d_down_old2)
                '尺寸标注闭合出
                Dim cc_endpointx As Double = start3d_up.X
                If ExLINE_end = True And i = l_Poly.NumberOfVertices - 2 Then
                    cc_endpointx = end3d_cc.X
                End If
                Dim dim_p1 As Point3d, dim_p2 As Point3d, dim_txt As Point3d
                ' With DIMdz each dimension runs from the pattern start, so the values add up;
                ' otherwise it runs from tOpos1.X, which after the first pass is the previous
                ' segment's end, so each dimension measures one segment.
                If DIMdz = True Then
                    dim_p1 = New Point3d(poly.StartPoint.X, tOpos1.Y, 0)
                    dim_p2 = New Point3d(cc_endpointx, tOpos1.Y, 0)
                    dim_txt = New Point3d(tOpos0.X, tOpos1.Y, 0)
                End If
                '这是右起打法
                If DIMdz = False Then
                    dim_p1 = New Point3d(tOpos1.X, tOpos1.Y, 0)
                    dim_p2 = New Point3d(cc_endpointx, tOpos1.Y, 0)
                    dim_txt = New Point3d(tOpos0.X, tOpos1.Y, 0)
                End If
                Dim rLe As New RotatedDimension
                GETdimStyle_Layer(rLe, ts, A_Db, 2)
                rLe.XLine1Point = dim_p1
                rLe.TextPosition = dim_txt
                rLe.XLine2Point = dim_p2
                rLe.DimLinePoint = dim_txt
                rLe.Dimasz = textXishu / 2
                rLe.Dimtxt = textXishu
                btr.AppendEntity(rLe)
                ts.AddNewlyCreatedDBObject(rLe, True)
                ' Each pass moves the next dimension three text sizes lower. For example,
                ' textXishu 10 puts the rows at 10, 40 and 70 below the start.
                tOpos1 = New Point3d(start3d_up.X, tOpos1.Y - textXishu * 3, 0)
                ' The slanted-edge ends become the next segment's start points, so the edges join
                ' up from one segment to the next.
                start3d = end3d
                start3d_1 = end3d_1
            Next
            ' Right-angle edges are drawn as one straight line from the saved start to the final
            ' running point.
            If poly.Angle1 = 90 Then
                Dim xyLine As New Line(start3d_up_old, start3d_up)
                xyLine.Layer = layerName1
                If Bylayer1 = False Then
                    xyLine.ColorIndex = acColor_JG
                    xyLine.Linetype = "Continuous"
                End If
                btr.AppendEntity(xyLine)
                ts.AddNewlyCreatedDBObject(xyLine, True)
            End If
            If poly.Angle2 = 90 Then
                Dim xyLine As New Line(start3d_down_old, start3d_down)
                xyLine.Layer = layerName1
                If Bylayer1 = False Then
                    xyLine.ColorIndex = acColor_JG
                    xyLine.Linetype = "Continuous"
                End If
                btr.AppendEntity(xyLine)
                ts.AddNewlyCreatedDBObject(xyLine, True)
            End If
            '------------------
            Dim gogogo As Double '最大的Y
            ' gogogo is the higher of the upper edge's start and end, so the overall dimension
            ' text clears both.
            If start3d_up_old.Y > start3d_up.Y Then
                gogogo = start3d_up_old.Y
            Else
                gogogo = start3d_up.Y
            End If
            Dim rhj As New RotatedDimension
            GETdimStyle_Layer(rhj, ts, A_Db, 1)
            ' The overall dimension's text height is a tenth of the flat length. For example, a
            ' length of 1200 gives text 120, placed 480 above gogogo, with arrows 60 and extension
            ' offset 360.
            rhj.Dimtxt = (start3d_up.X - start3d_up_old.X) / 10
            rhj.XLine1Point = start3d_up_old
            rhj.XLine2Point = start3d_up
            rhj.TextPosition = New Point3d(start3d_up_old.X + (start3d_up.X - start3d_up_old.X) / 2, gogogo + rhj.Dimtxt * 4, 0)
            rhj.DimLinePoint = start3d_up_old
            rhj.Dimasz = rhj.Dimtxt / 2
            rhj.Dimexe = rhj.Dimtxt
            rhj.Dimexo = rhj.Dimtxt * 3
            btr.AppendEntity(rhj)
            ts.AddNewlyCreatedDBObject(rhj, True)

            Dim R_Start As New Point3d
            ' YtextYY is the height from the lower point of the first height pair up to the
            ' overall dimension text; half of it places R_Start, and twice of it is the least
            ' vertical spacing recorded.
            Dim YtextYY As Double = rhj.TextPosition.Y - start3d_down_old1.Y
            Dim R_Top As New Point3d, R_Down As New Point3d
            Dim gogo As Double = rhj.Dimtxt, gogoX As Double
            ' The height dimensions use the larger of the overall text height and textXishu, so
            ' short patterns do not get tiny text.
            If gogo < textXishu Then
                gogo = textXishu
            End If
            ' The height pair lying further right is dimensioned right of the strip, four text
            ' heights past its end, and the other pair left of tOpos0; each dimension is placed at
            ' the middle height of its own pair.
            If start3d_up_old1.X > start3d_up_old2.X Then '1 0
                R_Top = New Point3d(start3d_up.X + gogo * 4, start3d_up_old1.Y - (start3d_up_old1.Y - start3d_down_old1.Y) / 2, 0)
                R_Down = New Point3d(tOpos0.X - gogo * 4, start3d_up_old2.Y - (start3d_up_old2.Y - start3d_down_old2.Y) / 2, 0)
                gogoX = R_Top.X - R_Down.X
                R_Start = New Point3d(R_Down.X + gogoX / 2, rhj.TextPosition.Y - YtextYY / 2, 0)
            Else '01
                R_Top = New Point3d(tOpos0.X - gogo * 4, start3d_up_old1.Y - (start3d_up_old1.Y - start3d_down_old1.Y) / 2, 0)
                R_Down = New Point3d(start3d_up.X + gogo * 4, start3d_up_old2.Y - (start3d_up_old2.Y - start3d_down_old2.Y) / 2, 0)
                gogoX = R_Down.X - R_Top.X
                R_Start = New Point3d(R_Top.X + gogoX / 2, rhj.TextPosition.Y - YtextYY / 2, 0)
            End If
            Dim gogo1 As Integer = 0
            ' When both pairs share one X, only the _old2 pair is dimensioned (the loop starts at
            ' 1) and the span is measured from the pattern start instead.
            If start3d_up_old1.X = start3d_up_old2.X Then
                gogo1 = 1
                gogoX = R_Down.X - start3d_up_old.X
                R_Start = New Point3d(start3d_up_old.X + gogoX / 2, rhj.TextPosition.Y - YtextYY / 2, 0)
            End If
            ' Each pass draws one vertical dimension, rotated by π/2, between an upper point and
            ' the lower point paired with it.
            For AA = gogo1 To 1
                Dim R_Start0 As New Point3d
                Dim R_Start1 As New Point3d
                Dim R_Start2 As New Point3d

                If AA = 0 Then
                    R_Start0 = start3d_up_old1
                    R_Start1 = start3d_down_old1
                    R_Start2 = R_Top
                End If
                If AA = 1 Then
                    R_Start0 = start3d_up_old2
                    R_Start1 = start3d_down_old2
                    R_Start2 = R_Down
                End If
                Dim rLe2 As New RotatedDimension
                GETdimStyle_Layer(rLe2, ts, A_Db, 1)
                rLe2.XLine1Point = R_Start0
                rLe2.TextPosition = R_Start2
                rLe2.XLine2Point = R_Start1
                rLe2.DimLinePoint = R_Start2
                rLe2.Rotation = Math.PI / 2
                rLe2.Dimtxt = gogo
                rLe2.Dimexe = rLe2.Dimtxt
                ' The extension line offset is the horizontal gap less one text height, so the
                ' extension lines start just short of the dimension line. For example, a 500 gap
                ' with text 50 gives 450.
                rLe2.Dimexo = Math.Abs(R_Start2.X - R_Start0.X) - rLe2.Dimtxt
                rLe2.Dimasz = rLe2.Dimtxt / 2
                Dim R_YEE1 As Double = R_Start0.Y
                Dim R_YEE2 As Double = R_Start1.Y
                btr.AppendEntity(rLe2)
                ts.AddNewlyCreatedDBObject(rLe2, True)
            Next
            ' jianju_X and jianju_Y are only raised here, never lowered, to the span of the height
            ' dimensions and twice YtextYY.
            If jianju_X < (Math.Abs(R_Top.X - R_Down.X)) Then jianju_X = Math.Abs(R_Top.X - R_Down.X)
            If jianju_Y < (YtextYY * 2) Then jianju_Y = YtextYY * 2
            Dim minp As New Point3d, maxp As New Point3d
            Call New HDF().GETbox(l_Poly, minp, maxp)
            Dim textPOS As New Point3d(start3d_up_old.X + (start3d_up.X - start3d_up_old.X) / 2, rhj.TextPosition.Y, 0)
            Dim allDim As Double = start3d_up.X - start3d_up_old.X
            Dim allEntity As List(Of Entity) = New List(Of Entity)
            ' If both dimension styles are on, newindicate runs last and its entities replace
            ' those from indicate.
            If DIMstyl1 AndAlso (shiyi Or Useframe) Then
                allEntity = indicate(poly, textPOS, allDim)
            End If
            If DIMstyl2 AndAlso (shiyi Or Useframe) Then
                allEntity = newindicate(poly, textPOS, allDim)
            End If
            ' The note entities are added to the drawing directly only when there is no frame;
            ' with Useframe they are passed to frame instead.
            If shiyi And Not Useframe Then
                For Each xdim As Entity In allEntity
                    btr.AppendEntity(xdim)
                    ts.AddNewlyCreatedDBObject(xdim, True)
                Next
            End If
            '-----面积-----
            Dim A_SZ As New Point3d(start3d_up_old.X + (start3d_up.X - start3d_up_old.X) / 2, start3d_down_old1.Y - textXishu * 2, 0)
            Dim Acreatr As Double = 0

            ' The area is the height of the first height pair times the flat length, divided by
            ' 1,000,000 and rounded to two places. For example, 50 × 1200 gives 0.06.
            Acreatr = Math.Round((start3d_up_old1.Y - start3d_down_old1.Y) * (start3d_up.X - start3d_up_old.X) / 1000000, 2)
            If Garea = True Then
                GETarea(Acreatr, A_SZ, textXishu, poly.Num, Math.Round(YYpos / 1000, 2))
            End If
            ' The fold-line total (per 1000 units, rounded) and the area are each multiplied by
            ' poly.Num and added to the running totals; in the tick punching mode YYpos stays 0,
            ' so this adds nothing to AllPCL.
            AllPCL += Math.Round(YYpos / 1000, 2) * poly.Num
            AllArea += Acreatr * poly.Num
            If Useframe = True Then
                Dim YText_2 As List(Of Entity) = New List(Of Entity)     '无尺寸2018-1
                Dim caizhi As String
                ' caizhi is "201" or "304" from the material flags, and "304" when both are set.
                If M201 = True Then
                    caizhi = "201"
                End If
                If M304 = True Then
                    caizhi = "304"
                End If
                ' The fold count handed to the frame is NumberOfVertices - 2, the number of inner
                ' vertices; Snum is read here before it is incremented below.
                Dim Open_Varl As New Openvalue(R_Start, gogoX, YtextYY, YText_2, Math.Round(poly.Thickness, 2), caizhi, Snum, Acreatr, YYpos / 1000, l_Poly.NumberOfVertices - 2, CInt(poly.Num))
                Dim Framelong As Double, Frameheigth As Double
                frame(Open_Varl, Framelong, Frameheigth, allEntity)
                ' The spacing values grow to the frame size plus 500 when the frame is larger than
                ' what is recorded so far.
                If jianju_X < Framelong + 500 Then
                    jianju_X = Framelong + 500
                End If
                If jianju_Y < Frameheigth + 500 Then
                    jianju_Y = Frameheigth + 500
                End If
            End If

            '--产品编号 ----------左上
            Dim sn_Text As New MText()
            ' The serial number goes left of the strip, five text heights left of tOpos0, at half
            ' the first pair's height below the start, with text twice the height-dimension size
            ' and colour 1.
            sn_Text.Location = New Point3d(tOpos0.X - gogo * 5, start3d_up_old.Y - (start3d_up_old1.Y - start3d_down_old1.Y) / 2, 0)  '从尺寸起点填写
            sn_Text.TextHeight = gogo * 2
            sn_Text.Contents = poly.SN
            sn_Text.Attachment = AttachmentPoint.MiddleCenter
            sn_Text.ColorIndex = 1
            btr.AppendEntity(sn_Text)
            ts.AddNewlyCreatedDBObject(sn_Text, True)

            ' Snum moves on only after this pattern has used it, so the next call gets the next
            ' number; Commit then makes every entity added above permanent together.
            Snum += 1
            ts.Commit()
        End Using
    End Sub
End Class
