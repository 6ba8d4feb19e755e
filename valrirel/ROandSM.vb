' Unrolls a profile, held as a red and a white polyline inside a PolyPT, into a flat horizontal
' strip in AutoCAD model space, with the red edge along the top and the white edge along the
' bottom. open_p walks the red polyline one segment at a time and asks the Sheet_Metal object
' passed in for per-bend lengths and offsets. It moves two running cursor points to place each
' straight edge, arc spline, bend line, extension and dimension, all inside one transaction.
' Instance fields carry settings in (Join, CT flags, UPCC, LOCC, thicknesses) and carry jianju_X
' out across calls. The modify_* helpers reshape the most recent edge lines in ListUP and ListLow
' once their neighbours exist, and GETmaxPT, GETctcn and the geometry helpers decide which
' reshaping applies.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class ROandSM

    ''' <summary>
    ''' Reference point for the lower-edge Join test; only its Y is read, while the upper edge is
    ''' tested against poly.StartPoint.Y instead.
    ''' </summary>
    Public PstatPT As Point3d
    ''' <summary>
    ''' Overwritten with poly.Thickness at the start of each open_p call.
    ''' </summary>
    Public Thinckness As Double
    ''' <summary>
    ''' Vertical drop that modify_UP applies to a flagged upper edge; the facing ends of its
    ''' neighbours are moved by -UPCC along their own slopes through GetNewL.
    ''' </summary>
    Public UPCC As Double
    ''' <summary>
    ''' Rise that modify_LOWER passes to GetNewL as a positive Y offset when it moves the facing
    ''' ends of the neighbours of an erased lower line.
    ''' </summary>
    Public LOCC As Double
    ''' <summary>
    ''' When True, straight edges lying on the start height are flagged for reshaping on the next
    ''' pass, and the vertical height dimensions are not added.
    ''' </summary>
    Public Join As Boolean
    ''' <summary>
    ''' Largest horizontal gap seen between the two vertical-dimension positions; open_p only ever
    ''' raises it, so it keeps its maximum across calls on the same instance.
    ''' </summary>
    Public jianju_X As Double
    ''' <summary>
    ''' CT_st and CT_en let both the cut (CLE) and the raise/lower (CPS) reshaping run on the upper
    ''' and lower edge; the sign returned by GETctcn picks which one.
    ''' </summary>
    Public CT_st As Boolean
    Public CT_en As Boolean
    ''' <summary>
    ''' CT_st_1 and CT_en_1 only let the cut variant run, for a GETctcn result of -1.
    ''' </summary>
    Public CT_st_1 As Boolean
    Public CT_en_1 As Boolean
    ''' <summary>
    ''' Read only by the Join step inside the loop: when True the flagged upper line keeps the
    ''' outline style instead of being restyled as a bend line.
    ''' </summary>
    Public lastp As Boolean
    ''' <summary>
    ''' Vertical shift used by modify_UP_CPS (upward) and modify_UP_CLE (downward) on the upper edge
    ''' line they reshape.
    ''' </summary>
    Public Thinckness_CT_st As Double
    ''' <summary>
    ''' Same shift for the lower edge, with the directions reversed in modify_Lower_CPS and
    ''' modify_Lower_CLE.
    ''' </summary>
    Public Thinckness_CT_en As Double
    Public Sub open_p(ByVal poly As obmelia.PrileNor.PolyPT, ByVal Deepen As List(Of Line), ByVal section As Integer, ByVal SM As Sheet_Metal) '开多段线
        ' Collects the start closing line and every bend or right-edge line drawn, in
        ' left-to-right order. The CT helpers receive it as PC to move bend-line ends, and the
        ' serial-number text is placed at its last entry, so it must hold at least one line by the
        ' end.
        Dim lineList_up As New List(Of Line)
        Thinckness = poly.Thickness
        Dim acadApp As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acadApp.Database
        Dim ed As Editor = acadApp.Editor
        Dim GETHT As Double
        Dim GETzbwCC As Double
        Dim GETzbwCC1 As Double
        ' GETHT is the strip height between the two edges. GETzbwCC and GETzbwCC1 are filled by
        ' the call: the first is checked against the thickness below, the second sets how far
        ' below the profile start the strip begins.
        GETHT = SM.GETfirst(poly, GETzbwCC, GETzbwCC1)
        Dim MSLenght As Double = 0.0
        ' CPDUanjiao serves as the annotation size unit: text height of the per-segment
        ' dimensions, the 3× spacing between their rows, and a lower bound for the vertical
        ' dimension text.
        Dim CPDUanjiao As Double = SM.GETAN(poly, GETHT)
        ' dimstart lies three units left of the profile start and fixes the text X of every
        ' per-segment dimension; targetend is the current dimension row, one unit below the start.
        Dim dimstart As New Point3d(poly.StartPoint.X - CPDUanjiao * 3, poly.StartPoint.Y, 0)
        Dim targetend As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - CPDUanjiao, 0)
        ' The profile is rejected before any transaction opens, so nothing is drawn when GETzbwCC
        ' is equal to or smaller than the material thickness.
        If GETzbwCC <= poly.Thickness Then
            ed.WriteMessage("料长不合理，请调整长度 ")
            Exit Sub
        End If
        ' Edge lines drawn so far, in drawing order; the helpers index from the end, where Count-1
        ' is the current segment's line and Count-2 the previous one.
        Dim ListUP As New List(Of Line)
        Dim ListLow As New List(Of Line)
        ' uplistorlow and uplistorlow1 mark that the edge line just drawn lies on the start height
        ' and must be reshaped once its right neighbour has been drawn.
        Dim uplistorlow As Boolean = False
        Dim uplistorlow1 As Boolean = False
        Using startTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            '获取模型空间或纸面空间
            Dim acBlockTable As BlockTable = startTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlockTableRecord As BlockTableRecord = startTrans.GetObject(acBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim poly_red As Polyline = poly.Poly_red
            ' The upper cursor starts GETzbwCC1 below the profile start and the lower one GETHT
            ' below that; e.g. start Y 0, GETzbwCC1 10 and GETHT 200 put the edges at Y -10 and
            ' -210.
            Dim last_AddPlinePT_UP_startPT As New Point3d(poly.StartPoint.X, poly.StartPoint.Y - GETzbwCC1, 0)
            Dim last_AddPlinePT_UP_endPT As Point3d
            Dim last_AddPlinePT_Low_startPT As New Point3d(last_AddPlinePT_UP_startPT.X, last_AddPlinePT_UP_startPT.Y - GETHT, 0)
            Dim last_AddPlinePT_Low_endPT As Point3d
            ' EXdid and EXdid1 request an extension strip at the left and right ends; both stay
            ' False when NOpc is set, because GETEXlen is then not called.
            Dim EXdid As Boolean = False
            Dim EXdid1 As Boolean = False
            If SM.NOpc = False Then
                SM.GETEXlen(poly_red, EXdid, EXdid1)
            End If
            ' With a start extension, two EXvalue2-long lines run right from the cursors and a
            ' vertical line closes their left ends. With EXlineK, a marker reaching 5 units past
            ' each edge crosses their right ends. The cursors then jump to the extension's right
            ' end, so the first segment starts after it.
            If EXdid = True Then
                Dim EXlineRed As New Line(last_AddPlinePT_UP_startPT, New Point3d(last_AddPlinePT_UP_startPT.X + SM.EXvalue2, last_AddPlinePT_UP_startPT.Y, 0))  '延长线 上
                Dim Exlinewhite As New Line(last_AddPlinePT_Low_startPT, New Point3d(last_AddPlinePT_Low_startPT.X + SM.EXvalue2, last_AddPlinePT_Low_startPT.Y, 0))  '延长线 下
                EXlineRed.Layer = SM.layerName1
                Exlinewhite.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    EXlineRed.ColorIndex = SM.acColor_JG
                    Exlinewhite.ColorIndex = SM.acColor_JG
                    EXlineRed.Linetype = "Continuous"
                    Exlinewhite.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(EXlineRed)
                startTrans.AddNewlyCreatedDBObject(EXlineRed, True)
                acBlockTableRecord.AppendEntity(Exlinewhite)
                startTrans.AddNewlyCreatedDBObject(Exlinewhite, True)
                Dim EXFCXline As New Line(EXlineRed.StartPoint, Exlinewhite.StartPoint)  '延长线连接 中
                EXFCXline.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    EXFCXline.ColorIndex = SM.acColor_JG
                    EXFCXline.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(EXFCXline)
                startTrans.AddNewlyCreatedDBObject(EXFCXline, True)
                If SM.EXlineK Then      '扩线K
                    Dim Ori1 As New Point3d(EXlineRed.EndPoint.X, EXlineRed.EndPoint.Y + 5, 0)
                    Dim OR2 As New Point3d(Exlinewhite.EndPoint.X, Exlinewhite.EndPoint.Y - 5, 0)
                    Dim EXlineFC As New Line(Ori1, OR2)
                    EXlineFC.Layer = SM.layerName2
                    If SM.Bylayer2 = False Then
                        EXlineFC.ColorIndex = SM.acColor_JD
                        EXlineFC.Linetype = "Continuous"
                    End If
                    acBlockTableRecord.AppendEntity(EXlineFC)
                    startTrans.AddNewlyCreatedDBObject(EXlineFC, True)
                End If
                last_AddPlinePT_UP_startPT = EXlineRed.EndPoint
                last_AddPlinePT_Low_startPT = Exlinewhite.EndPoint
            End If
            ' Without a start extension the strip's left edge is one vertical line; it joins
            ' lineList_up only when NOpc is False, the same mode in which full bend lines are
            ' drawn.
            If EXdid = False Then
                Dim line1 As New Line(last_AddPlinePT_UP_startPT, last_AddPlinePT_Low_startPT)
                line1.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    line1.ColorIndex = SM.acColor_JG
                    line1.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(line1)
                startTrans.AddNewlyCreatedDBObject(line1, True)
                If SM.NOpc = False Then
                    lineList_up.Add(line1)
                End If
            End If
            ' The *2 copies keep the strip origin (after any start extension) for the straight 90°
            ' edges and the overall length dimension. The *3 and *4 pairs are passed to
            ' SM.GETANhightandlow after every segment, and their values after the loop choose the
            ' side and height of the vertical dimensions and the area.
            Dim LAST_Red_start_ponit As Point3d = last_AddPlinePT_UP_startPT
            Dim LAST_White_start_ponit As Point3d = last_AddPlinePT_Low_startPT
            Dim LAST_Red_start_ponit2 As Point3d = last_AddPlinePT_UP_startPT
            Dim LAST_White_start_ponit2 As Point3d = last_AddPlinePT_Low_startPT
            Dim arcLAST_Red_start_ponit3 As Point3d = last_AddPlinePT_UP_startPT
            Dim arcLAST_White_start_ponit3 As Point3d = last_AddPlinePT_Low_startPT
            Dim arcLAST_Red_start_ponit4 As Point3d = last_AddPlinePT_UP_startPT
            Dim arcLAST_White_start_ponit4 As Point3d = last_AddPlinePT_Low_startPT
            ' Loop state carried between segments: DT1Poly/DT2Poly with lastpoint_R/W request a
            ' connector at the next straight start, lastarc_R/W hold where the previous arc's
            ' edges ended, lastA2 is the last straight segment's a2, and lastpercent is the
            ' previous segment's bulge.
            Dim DT1Poly As Boolean = False
            Dim DT2Poly As Boolean = False
            Dim lastpoint_R As New Point3d
            Dim lastpoint_W As New Point3d
            Dim DanI As Boolean = False
            Dim DanI1 As Boolean = False
            Dim lastarc_R As Point3d
            Dim lastarc_W As Point3d
            Dim maxarea1 As Integer
            Dim maxarea2 As Integer
            Dim lastA2 As Double
            Dim ten As Double
            Dim CTblue2 As Integer
            Dim lastpercent As Double           '角度
            Dim arcpercent As Double
            Dim Lastcornercut As String
            ' Fills maxarea1 and maxarea2 with a code from 1 to 4 for the upper and lower edge.
            ' Both stay 0 when AngleDT is outside 1–4 or the angle is exactly 90, and GETctcn then
            ' returns 0, so no CT reshaping runs.
            GETmaxPT(poly, maxarea1, maxarea2)    '最张开的点
            ' CT_ENUP and CT_ENLOW hold GETctcn's code for the previous segment: they are computed
            ' at the bottom of each pass and consumed at the top of the next, and once more after
            ' the loop for the last segment.
            Dim CT_ENUP As Integer = 0
            Dim CT_ENLOW As Integer = 0
            For I As Integer = 0 To poly_red.NumberOfVertices - 2
                Dim AddPlinePT_UP As Point3d = poly_red.GetPoint3dAt(I)
                Dim endpoint As Point3d = poly_red.GetPoint3dAt(I + 1)
                Dim bulge As Double = poly_red.GetBulgeAt(I)
                ' ten is the next segment's bulge. On the last segment it is not refreshed, so it
                ' keeps the value read one pass earlier, which is this segment's own bulge; in the
                ' straight branch it is therefore 0 there, and 0 by default for a one-segment
                ' profile.
                If I < poly_red.NumberOfVertices - 2 Then
                    ten = poly_red.GetBulgeAt(I + 1)
                End If
                Dim aecolor3 As New Point3d
                If bulge = 0 Then
                    ' a1 is the flat length of the straight segment; with PrecisionINL = -1 it is
                    ' rounded to Precision+1 decimals, e.g. 100.123456 with Precision 2 becomes
                    ' 100.123.
                    Dim a1 As Double = New Line(AddPlinePT_UP, endpoint).Length()
                    If SM.PrecisionINL = -1 Then
                        a1 = Math.Round(a1, SM.Precision + 1)
                    End If
                    Dim angle3 As Double = 0.0
                    Dim Lastcornercut3 As String = "无"
                    ' The bend direction at vertex I+1 is only requested when a vertex I+2 exists;
                    ' on the last segment Lastcornercut3 stays 无 and angle3 stays 0.
                    If I + 1 <= poly_red.NumberOfVertices - 2 Then
                        SM.direction(AddPlinePT_UP, endpoint, poly_red.GetPoint3dAt(I + 2), angle3, Lastcornercut3)
                    End If
                    Dim a2 As Double = 0.0
                    ' Before a straight neighbour, SM.GETcc supplies the bend correction a2 and a
                    ' CTblue2 code; CTblue2 is reset first so that a code from an earlier bend
                    ' does not carry over if GETcc leaves it unchanged.
                    If ten = 0 Then
                        CTblue2 = 0
                        SM.GETcc(Lastcornercut3, angle3, a2, poly.Thickness, poly.RMthickness, Deepen, endpoint, poly.Poly_white.GetPoint3dAt(I + 1), CTblue2)   '蓝色CT
                    Else
                        ' Before an arc neighbour, the red polyline is offset and the start of arc
                        ' I+1 on the offset curve is used to derive a2. The offset distance is
                        ' RMthickness or Thickness - RMthickness, chosen by which edge has the
                        ' smaller arc radius and by the NOpc, M201 and M304 settings.
                        Dim solidArcSegment As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(I + 1)        '红
                        Dim WhitearcSegment As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(I + 1)      '白
                        Dim red_or_white1 As Boolean = False
                        If solidArcSegment.Radius < WhitearcSegment.Radius Then
                            red_or_white1 = True
                        End If

                        Dim ArcSegment As CircularArc2d
                        Dim NEWPOLY As DBObjectCollection
                        Dim NEWPOLY_PL As Polyline
                        If SM.NOpc = False Then
                            If red_or_white1 Then
                                If SM.M201 Then
                                    NEWPOLY = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                                End If

                                If SM.M304 Then
                                    NEWPOLY = poly.Poly_red.GetOffsetCurves(-(poly.RMthickness))
                                End If

                            Else
                                If SM.M201 Then
                                    NEWPOLY = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                                End If
                                If SM.M304 Then
                                    NEWPOLY = poly.Poly_red.GetOffsetCurves(-(poly.RMthickness))
                                End If
                            End If
                        Else
                            If red_or_white1 Then
                                NEWPOLY = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))

                            Else
                                NEWPOLY = poly.Poly_red.GetOffsetCurves(-(poly.RMthickness))
                            End If
                        End If

                        ' Only the first offset curve is used; its arc segment and two vertices
                        ' are read before Sheet_Metal.DisposeCurves releases all returned curves,
                        ' none of which are added to the drawing.
                        If NEWPOLY.Count > 0 Then
                            NEWPOLY_PL = TryCast(NEWPOLY(0), Polyline)
                        End If

                        ArcSegment = NEWPOLY_PL.GetArcSegment2dAt(I + 1)

                        Dim startPoint As Point3d = NEWPOLY_PL.GetPoint3dAt(I + 1)
                        Dim endpoint3 As Point3d = NEWPOLY_PL.GetPoint3dAt(I + 2)
                        Sheet_Metal.DisposeCurves(NEWPOLY)
                        Dim startAngle As Double = Math.Atan2(startPoint.Y - ArcSegment.Center.Y, startPoint.X - ArcSegment.Center.X)
                        Dim endAngle As Double = Math.Atan2(endpoint3.Y - ArcSegment.Center.Y, endpoint3.X - ArcSegment.Center.X)

                        ' a2 is the reach of the line from the bend vertex to the offset arc
                        ' start, measured against the incoming segment. With length 2 and
                        ' arcpercent 60 it is 2·sin 30° = 1, with arcpercent 120 it is -1, and
                        ' exactly 90 leaves a2 at 0.
                        If I < poly.Poly_red.NumberOfVertices - 2 Then      '椭圆红中线
                            Dim line2RED As Line = New Line(endpoint, startPoint)       '加工中线红线长度
                            SM.direction(AddPlinePT_UP, endpoint, startPoint, arcpercent, Lastcornercut)

                            If arcpercent < 90 Then
                                a2 = line2RED.Length() * Math.Sin((90 - arcpercent) * Math.PI / 180)
                            End If
                            If arcpercent > 90 Then
                                a2 = -(line2RED.Length() * Math.Sin((arcpercent - 90) * Math.PI / 180))
                            End If
                        End If
                    End If
                    ' Both corrections are rounded to Precision+1 decimals before they move any
                    ' point, whatever PrecisionINL is.
                    lastA2 = Math.Round(lastA2, SM.Precision + 1)
                    a2 = Math.Round(a2, SM.Precision + 1)

                    Dim redstartvalue As Double = 0.0
                    Dim whitestartvalue As Double = 0.0
                    Dim redendvalue As Double = 0.0
                    Dim whiteendvalue As Double = 0.0
                    Dim nextwhiteendvalue As Double = 0.0
                    ' GETYlenght gives the inward steps of the red and white edges at this
                    ' segment; the next-bend values and nextwhiteendvalue (the next segment's full
                    ' length) stay 0 on the last segment because there is no vertex I+2.
                    SM.GETYlenght(AddPlinePT_UP, endpoint, poly, redstartvalue, whitestartvalue)          '红色前折弯补缝
                    If I < poly_red.NumberOfVertices - 2 Then
                        Dim nextendpoint As Point3d = poly_red.GetPoint3dAt(I + 2)
                        SM.GETYlenght(endpoint, nextendpoint, poly, redendvalue, whiteendvalue)          '红色后折弯补缝
                        nextwhiteendvalue = New Line(endpoint, nextendpoint).Length     '白色主元后长度
                    End If
                    Dim Ystart As Double = 0.0          '全部需调整长度'下和白
                    Dim Ystart2 As Double = 0.0         '全部需调整长度 上和红
                    ' GETYstart and GETpcbuzheng turn these per-bend values into edge-end
                    ' adjustments (Ystart, Ystart2) and bend-line end trims (pcbuzhengRED,
                    ' pcbuzhengWHITE) used further down.
                    SM.GETYstart(redstartvalue, redendvalue, whitestartvalue, whiteendvalue, lastA2, a2, Ystart, Ystart2, last_AddPlinePT_UP_startPT, last_AddPlinePT_Low_startPT, LAST_Red_start_ponit, ten)
                    Dim pcbuzhengRED As Double = 0.0
                    Dim pcbuzhengWHITE As Double = 0.0
                    SM.GETpcbuzheng(poly, redstartvalue, whitestartvalue, redendvalue, whiteendvalue, a1, nextwhiteendvalue, pcbuzhengRED, pcbuzhengWHITE, a2)
                    Dim ANendpointRED As New Point3d      '折角落点区分上下A
                    Dim ANendpointWHITE As New Point3d
                    If DanI Then      '单I
                        ANendpointRED = LAST_Red_start_ponit
                    End If

                    If DanI1 = True Then      '单I1
                        ANendpointWHITE = LAST_White_start_ponit
                    End If
                    ' Both cursors move right by a1 + a2 + lastA2, the flat length plus the
                    ' corrections of the bends on either side. E.g. from X 0, with a1 100, a2 1
                    ' and lastA2 -0.5, the bend sits at X 100.5, with red moving down by
                    ' redstartvalue and white up by whitestartvalue.
                    LAST_Red_start_ponit = New Point3d(LAST_Red_start_ponit.X + a1 + a2 + lastA2, LAST_Red_start_ponit.Y - redstartvalue, 0)       '开始点 折弯角度
                    LAST_White_start_ponit = New Point3d(LAST_White_start_ponit.X + a1 + a2 + lastA2, LAST_White_start_ponit.Y + whitestartvalue, 0)      '开始点 折弯角度
                    ' Bend lines are drawn between these trimmed points rather than the cursors:
                    ' the red end is raised by pcbuzhengRED and the white end lowered by
                    ' pcbuzhengWHITE.
                    Dim PCpoint_RED As New Point3d(LAST_Red_start_ponit.X, LAST_Red_start_ponit.Y + pcbuzhengRED, 0)       '折弯线补缝后的点
                    Dim PCpoint_WHITE As New Point3d(LAST_White_start_ponit.X, LAST_White_start_ponit.Y - pcbuzhengWHITE, 0)
                    ' A full-height line is drawn at inner bends only when NOpc is False, and at
                    ' the last segment in both modes unless an end extension (EXdid1) closes the
                    ' strip instead.
                    If (SM.NOpc = False Or I = poly_red.NumberOfVertices - 2) AndAlso (I < poly_red.NumberOfVertices - 2 Or EXdid1 = False) Then
                        Dim lowpolyline2 As New Line(PCpoint_RED, PCpoint_WHITE)       '不连接主线关联时的中线3
                        ' The last line is the strip's right edge, so it takes the outline layer
                        ' and colour like the other contour lines.
                        If I = poly_red.NumberOfVertices - 2 Then
                            lowpolyline2.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                lowpolyline2.ColorIndex = SM.acColor_JG
                                lowpolyline2.Linetype = "Continuous"
                            End If
                        Else
                            ' Inner bend lines go on layerName2 for 左折 and layerName3 for 右折,
                            ' unless a non-zero CTblue2 code selects a configured DP layer; if
                            ' Lastcornercut3 is neither value the layer is not set here.
                            If CTblue2 = 0 Then
                                If Lastcornercut3 = "左折" Then
                                    lowpolyline2.Layer = SM.layerName2
                                End If
                                If Lastcornercut3 = "右折" Then
                                    lowpolyline2.Layer = SM.layerName3
                                End If
                            Else
                                ' An empty DP layer name for the CTblue2 code sends it back to
                                ' the left/right bend layers.
                                Select Case CTblue2
                                    Case 1
                                        If (SM.DPlayerName1 = "") Then
                                            If Lastcornercut3 = "左折" Then
                                                lowpolyline2.Layer = SM.layerName2
                                            End If
                                            If Lastcornercut3 = "右折" Then
                                                lowpolyline2.Layer = SM.layerName3
                                            End If
                                        Else
                                            lowpolyline2.Layer = SM.DPlayerName1
                                        End If
                                    Case 2
                                        If (SM.DPlayerName2 = "") Then
                                            If Lastcornercut3 = "左折" Then
                                                lowpolyline2.Layer = SM.layerName2
                                            End If
                                            If Lastcornercut3 = "右折" Then
                                                lowpolyline2.Layer = SM.layerName3
                                            End If
                                        Else
                                            lowpolyline2.Layer = SM.DPlayerName2
                                        End If
                                    Case 3
                                        If (SM.DPlayerName3 = "") Then
                                            If Lastcornercut3 = "左折" Then
                                                lowpolyline2.Layer = SM.layerName2
                                            End If
                                            If Lastcornercut3 = "右折" Then
                                                lowpolyline2.Layer = SM.layerName3
                                            End If
                                        Else
                                            lowpolyline2.Layer = SM.DPlayerName3
                                        End If
                                End Select

                            End If

                            ' Only bends followed by a straight segment get the direction colour
                            ' and dash style and add to MSLenght, which is later divided by 1000
                            ' for the totals; a bend before an arc is drawn in colour 8 and not
                            ' counted.
                            If ten = 0 Then
                                If SM.Bylayer2 = False Then
                                    If Lastcornercut3 = "左折" Then
                                        lowpolyline2.ColorIndex = SM.acColor_PC
                                    End If
                                    If Lastcornercut3 = "右折" Then
                                        lowpolyline2.ColorIndex = SM.acColor_PC_fan
                                    End If
                                    If SM.Dash = True Then
                                        lowpolyline2.Linetype = "ACAD_ISO03W100"
                                    End If
                                    If SM.Dash = False Then
                                        lowpolyline2.Linetype = "Continuous"
                                    End If
                                End If

                                MSLenght += lowpolyline2.Length
                            Else
                                lowpolyline2.ColorIndex = 8
                            End If
                        End If
                        acBlockTableRecord.AppendEntity(lowpolyline2)
                        startTrans.AddNewlyCreatedDBObject(lowpolyline2, True)
                        ' Every line drawn here, bend or right edge, is recorded in lineList_up so
                        ' the CT helpers can move its ends later.
                        lineList_up.Add(lowpolyline2)
                    End If
                    ' In NOpc mode an inner bend gets two ticks instead of a full line. Each tick
                    ' starts CTlength in from its edge and runs CTlenght further inward, using the
                    ' FDB sizes for 右折 and the ZDB sizes for 左折; e.g. a red point at Y 50 with 2
                    ' and 5 gives a tick from Y 48 to 43.
                    If SM.NOpc And I < poly_red.NumberOfVertices - 2 Then
                        Dim CTlength As Double
                        Dim CTlenght As Double
                        If Lastcornercut3 = "右折" Then
                            CTlength = SM.FDBbj
                            CTlenght = SM.FDBlength
                        End If
                        If Lastcornercut3 = "左折" Then
                            CTlength = SM.ZDBbj
                            CTlenght = SM.ZDBlength
                        End If

                        Dim UPpolyline1 As New Point3d(PCpoint_RED.X, PCpoint_RED.Y - CTlength, 0)
                        Dim UPpolyline1start As New Point3d(PCpoint_RED.X, UPpolyline1.Y - CTlenght, 0)
                        Dim UPpolyline2 As New Point3d(PCpoint_WHITE.X, PCpoint_WHITE.Y + CTlength, 0)
                        Dim UPpolyline2start As New Point3d(PCpoint_WHITE.X, UPpolyline2.Y + CTlenght, 0)
                        Dim line1UP As New Line(UPpolyline1, UPpolyline1start)
                        Dim line2UP As New Line(UPpolyline2, UPpolyline2start)
                        If Lastcornercut3 = "左折" Then
                            line1UP.Layer = SM.layerName2
                        End If
                        If Lastcornercut3 = "左折" Then
                            line2UP.Layer = SM.layerName2
                        End If

                        If Lastcornercut3 = "右折" Then
                            line1UP.Layer = SM.layerName3
                        End If
                        If Lastcornercut3 = "右折" Then
                            line2UP.Layer = SM.layerName3
                        End If
                        ' With Bylayer2 False the ticks take the direction colour before a
                        ' straight segment and colour 8 before an arc; with Bylayer2 True their
                        ' colour and linetype are not set here.
                        If SM.Bylayer2 = False Then
                            If ten = 0 Then
                                If Lastcornercut3 = "左折" Then
                                    line1UP.ColorIndex = SM.acColor_PC
                                    line2UP.ColorIndex = SM.acColor_PC
                                End If
                                If Lastcornercut3 = "右折" Then
                                    line1UP.ColorIndex = SM.acColor_PC_fan
                                    line2UP.ColorIndex = SM.acColor_PC_fan
                                End If
                            Else
                                line1UP.ColorIndex = 8
                                line2UP.ColorIndex = 8
                            End If

                            line2UP.Linetype = "Continuous"
                            line1UP.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line1UP)
                        startTrans.AddNewlyCreatedDBObject(line1UP, True)
                        acBlockTableRecord.AppendEntity(line2UP)
                        startTrans.AddNewlyCreatedDBObject(line2UP, True)
                    End If
                    ' The end extension mirrors the start one on the last segment: lines run
                    ' EXvalue2 right from the bend-line ends, the vertical closer sits at their
                    ' right ends and the optional marker crosses their left ends. aecolor3 keeps
                    ' the right end so the last segment dimension reaches it.
                    If EXdid1 And I = poly_red.NumberOfVertices - 2 And SM.NOpc = False Then
                        Dim EXlineRed As New Line(New Point3d(PCpoint_RED.X, PCpoint_RED.Y, 0), New Point3d(PCpoint_RED.X + SM.EXvalue2, PCpoint_RED.Y, 0))  '延长线 上
                        Dim Exlinewhite As New Line(New Point3d(PCpoint_WHITE.X, PCpoint_WHITE.Y, 0), New Point3d(PCpoint_WHITE.X + SM.EXvalue2, PCpoint_WHITE.Y, 0))  '延长线 下
                        EXlineRed.Layer = SM.layerName1
                        Exlinewhite.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            EXlineRed.ColorIndex = SM.acColor_JG
                            EXlineRed.Linetype = "Continuous"
                            Exlinewhite.ColorIndex = SM.acColor_JG
                            Exlinewhite.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(EXlineRed)
                        startTrans.AddNewlyCreatedDBObject(EXlineRed, True)
                        acBlockTableRecord.AppendEntity(Exlinewhite)
                        startTrans.AddNewlyCreatedDBObject(Exlinewhite, True)
                        Dim EXFCXline As New Line(EXlineRed.EndPoint, Exlinewhite.EndPoint)  '延长线连接 中
                        EXFCXline.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            EXFCXline.ColorIndex = SM.acColor_JG
                            EXFCXline.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(EXFCXline)
                        startTrans.AddNewlyCreatedDBObject(EXFCXline, True)
                        If SM.EXlineK Then      '扩线K
                            Dim Ori1 As New Point3d(EXlineRed.StartPoint.X, EXlineRed.StartPoint.Y + 5, 0)
                            Dim OR2 As New Point3d(Exlinewhite.StartPoint.X, Exlinewhite.StartPoint.Y - 5, 0)
                            Dim EXlineFC As New Line(Ori1, OR2)
                            EXlineFC.Layer = SM.layerName2
                            If SM.Bylayer2 = False Then
                                EXlineFC.ColorIndex = SM.acColor_JD
                                EXlineFC.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(EXlineFC)
                            startTrans.AddNewlyCreatedDBObject(EXlineFC, True)
                        End If
                        aecolor3 = EXlineRed.EndPoint
                    End If
                    ' GETYend supplies this segment's upper and lower edge end points, which
                    ' become the next segment's edge start points at the bottom of the loop.
                    SM.GETYend(last_AddPlinePT_UP_endPT, last_AddPlinePT_Low_endPT, LAST_Red_start_ponit, last_AddPlinePT_UP_startPT, last_AddPlinePT_Low_startPT, Ystart, Ystart2, redstartvalue, whitestartvalue, ten)        '按区分上下
                    Dim LASTENDREDDPT As Point3d
                    Dim LASTENDWITHDPT As Point3d
                    Dim LASTENDREDDPT2 As Point3d
                    Dim LASTENDWITHDPT2 As Point3d
                    ' The edge lines run from the *DPT points to the *DPT2 points; the steps below
                    ' may move either end before the lines are drawn.
                    LASTENDREDDPT = last_AddPlinePT_UP_startPT
                    LASTENDWITHDPT = last_AddPlinePT_Low_startPT
                    LASTENDREDDPT2 = last_AddPlinePT_UP_endPT
                    LASTENDWITHDPT2 = last_AddPlinePT_Low_endPT
                    ' A connector requested by GETlineEN1 on the previous straight pass is drawn
                    ' once, then its flag is cleared. For negative lastA2 the start moves right by
                    ' 2·|lastA2| and along the slope redstartvalue/a1; e.g. lastA2 -0.5,
                    ' redstartvalue 2 and a1 100 shift it by +1 in X and -0.02 in Y.
                    If DT1Poly Then
                        If lastA2 < 0 Then
                            Dim ANgedu As Double = Math.Atan(redstartvalue / a1)
                            Dim juli As Double = lastA2 * 2 * Math.Tan(ANgedu)
                            LASTENDREDDPT = New Point3d(last_AddPlinePT_UP_startPT.X - lastA2 * 2, last_AddPlinePT_UP_startPT.Y + juli, 0)
                        End If
                        Dim linefc As New Line(LASTENDREDDPT, lastpoint_R)
                        linefc.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            linefc.ColorIndex = SM.acColor_JG
                            linefc.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(linefc)
                        startTrans.AddNewlyCreatedDBObject(linefc, True)
                        DT1Poly = False
                    End If
                    ' Lower-edge counterpart; the Y shift is subtracted because the white edge
                    ' steps upward where the red one steps down.
                    If DT2Poly Then
                        If lastA2 < 0 Then
                            Dim ANgedu As Double = Math.Atan(whitestartvalue / a1)
                            Dim juli As Double = lastA2 * 2 * Math.Tan(ANgedu)
                            LASTENDWITHDPT = New Point3d(last_AddPlinePT_Low_startPT.X - lastA2 * 2, last_AddPlinePT_Low_startPT.Y - juli, 0)
                        End If
                        Dim linefc As New Line(LASTENDWITHDPT, lastpoint_W)
                        linefc.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            linefc.ColorIndex = SM.acColor_JG
                            linefc.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(linefc)
                        startTrans.AddNewlyCreatedDBObject(linefc, True)
                        DT2Poly = False
                    End If

                    ' Before a straight segment, GETlineEN1/2 finish the edge ends and may request
                    ' a connector for the next pass through DT1Poly/DT2Poly; before an arc, the
                    ' _ARC variants are used, and they take no such flag.
                    If ten = 0 Then
                        SM.GETlineEN1(poly, redstartvalue, redendvalue, a1, a2, last_AddPlinePT_UP_endPT, LASTENDREDDPT2, lastpoint_R, DT1Poly)
                        SM.GETlineEN2(poly, whitestartvalue, whiteendvalue, a1, a2, last_AddPlinePT_Low_endPT, LASTENDWITHDPT2, lastpoint_W, DT2Poly)
                    Else
                        SM.GETlineEN1_ARC(poly, redstartvalue, a1, a2, last_AddPlinePT_UP_endPT, LASTENDREDDPT2)
                        SM.GETlineEN2_ARC(poly, whitestartvalue, a1, a2, last_AddPlinePT_Low_endPT, LASTENDWITHDPT2)
                    End If
                    If DanI = True And lastA2 < 0 Then
                        Dim ANgedu As Double = Math.Atan(redstartvalue / a1)
                        Dim juli As Double = lastA2 * Math.Tan(ANgedu)
                        LASTENDREDDPT = New Point3d(last_AddPlinePT_UP_startPT.X - lastA2, last_AddPlinePT_UP_startPT.Y + juli, 0)
                    End If
                    If DanI1 = True And lastA2 < 0 Then
                        Dim ANgedu As Double = Math.Atan(whitestartvalue / a1)
                        Dim juli As Double = lastA2 * Math.Tan(ANgedu)
                        LASTENDWITHDPT = New Point3d(last_AddPlinePT_Low_startPT.X - lastA2, last_AddPlinePT_Low_startPT.Y - juli, 0)
                    End If
                    ' After an arc (lastpercent holds its bulge), the gap between the spline's end
                    ' and this edge's start is closed with a line, unless the points coincide or
                    ' that edge is drawn as a single line because its angle is 90.
                    If lastpercent <> 0 Then
                        If poly.Angle1 <> 90 And LASTENDREDDPT <> lastarc_R Then
                            Dim Ralastline As New Line(lastarc_R, LASTENDREDDPT)
                            Ralastline.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                Ralastline.ColorIndex = SM.acColor_JG
                                Ralastline.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(Ralastline)
                            startTrans.AddNewlyCreatedDBObject(Ralastline, True)
                        End If
                        If poly.Angle2 <> 90 And LASTENDWITHDPT <> lastarc_W Then
                            Dim Walastline As New Line(lastarc_W, LASTENDWITHDPT)
                            Walastline.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                Walastline.ColorIndex = SM.acColor_JG
                                Walastline.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(Walastline)
                            startTrans.AddNewlyCreatedDBObject(Walastline, True)
                        End If
                    End If
                    ' Edges with Angle1 or Angle2 of 90 are not drawn per segment; one line from
                    ' the strip origin to the final cursor replaces them after the loop. Drawn
                    ' edge lines are kept in ListUP/ListLow for the reshaping helpers.
                    If poly.Angle1 <> 90 Then
                        Dim line1 As Line
                        line1 = New Line(LASTENDREDDPT, LASTENDREDDPT2)
                        line1.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            line1.ColorIndex = SM.acColor_JG
                            line1.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line1)
                        startTrans.AddNewlyCreatedDBObject(line1, True)
                        ListUP.Add(line1)
                    End If
                    If poly.Angle2 <> 90 Then
                        Dim line2 As New Line(LASTENDWITHDPT, LASTENDWITHDPT2)
                        line2.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            line2.ColorIndex = SM.acColor_JG
                            line2.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line2)
                        startTrans.AddNewlyCreatedDBObject(line2, True)
                        ListLow.Add(line2)
                    End If
                    ' CT reshaping at the top of a pass works on the previous segment's edge line
                    ' (Count-2, endsi False), using the code GETctcn stored for it, with the
                    ' current line as its right neighbour. A code of -1 runs CLE and 1 runs CPS,
                    ' and neither runs while a Join reshape is pending for that edge.
                    Dim ListblueLine_UP As New List(Of Line)
                    Dim ListblueLine_lower As New List(Of Line)
                    If CT_st = True Then
                        If CT_ENUP = -1 And uplistorlow = False Then
                            modify_UP_CLE(ListUP, ListblueLine_UP, lineList_up, False)
                        End If
                        If CT_ENUP = 1 And uplistorlow = False Then
                            modify_UP_CPS(ListUP, ListblueLine_UP, lineList_up, False)
                        End If
                    End If
                    If CT_st_1 = True Then
                        If CT_ENUP = -1 And uplistorlow = False Then
                            modify_UP_CLE(ListUP, ListblueLine_UP, lineList_up, False)
                        End If
                    End If

                    ' The helpers only create connector lines; they get the outline style and are
                    ' added to the drawing here.
                    For Each linedd As Line In ListblueLine_UP
                        linedd.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            linedd.ColorIndex = SM.acColor_JG
                            linedd.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(linedd)
                        startTrans.AddNewlyCreatedDBObject(linedd, True)
                    Next
                    ' Lower edge: the same scheme with CT_en/CT_en_1, CT_ENLOW and the lower
                    ' helpers, which move bend-line ends on the white side.
                    If CT_en = True Then
                        If CT_ENLOW = -1 And uplistorlow1 = False Then
                            modify_Lower_CLE(ListLow, ListblueLine_lower, lineList_up, False)
                        End If
                        If CT_ENLOW = 1 And uplistorlow1 = False Then
                            modify_Lower_CPS(ListLow, ListblueLine_lower, lineList_up, False)
                        End If
                    End If
                    If CT_en_1 = True Then
                        If CT_ENLOW = -1 And uplistorlow1 = False Then
                            modify_Lower_CLE(ListLow, ListblueLine_lower, lineList_up, False)
                        End If
                    End If

                    For Each linedd As Line In ListblueLine_lower
                        linedd.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            linedd.ColorIndex = SM.acColor_JG
                            linedd.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(linedd)
                        startTrans.AddNewlyCreatedDBObject(linedd, True)
                    Next

                    ' The codes are computed after this pass's edge lines exist, so the next pass
                    ' (or the code after the loop) applies them to this segment's lines.
                    CT_ENUP = GETctcn(poly.Poly_red, poly.Poly_white, maxarea1, I)
                    CT_ENLOW = GETctcn(poly.Poly_red, poly.Poly_white, maxarea2, I)
                    ' YON is True on the second pass, when the flagged line is the first segment's
                    ' edge and has no left neighbour; modify_UP then lowers its start directly
                    ' instead of joining it to a previous line.
                    Dim YON As Boolean = False
                    If I = 1 Then
                        YON = True
                    End If
                    ' Join reshaping runs one pass late, when the flagged line (Count-2) has its
                    ' right neighbour. The upper line is lowered by UPCC and restyled as a bend
                    ' line unless lastp is set; the lower line is erased by modify_LOWER.
                    If uplistorlow = True And ListUP.Count > 1 Then

                        modify_UP(ListUP, YON, False)

                        If lastp = False Then
                            ListUP(ListUP.Count - 2).Layer = SM.layerName2
                            ListUP(ListUP.Count - 2).ColorIndex = SM.acColor_PC
                            If SM.Dash Then
                                ListUP(ListUP.Count - 2).Linetype = "ACAD_ISO03W100"
                            End If
                            If SM.Dash = False Then
                                ListUP(ListUP.Count - 2).Linetype = "Continuous"
                            End If
                        Else
                            ListUP(ListUP.Count - 2).Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                ListUP(ListUP.Count - 2).ColorIndex = SM.acColor_JG
                                ListUP(ListUP.Count - 2).Linetype = "Continuous"
                            End If
                        End If
                        uplistorlow = False
                    End If
                    If uplistorlow1 = True And ListLow.Count > 1 Then
                        modify_LOWER(ListLow, YON, False)
                        uplistorlow1 = False
                    End If

                    ' A straight edge with both ends within 0.01 of the reference height is
                    ' flagged for Join reshaping on the next pass; the upper edge compares with
                    ' poly.StartPoint.Y and the lower edge with PstatPT.Y.
                    If Join = True Then
                        If Math.Abs(LASTENDREDDPT.Y - poly.StartPoint.Y) < 0.01 And Math.Abs(LASTENDREDDPT2.Y - poly.StartPoint.Y) < 0.01 Then
                            uplistorlow = True
                        End If
                        If Math.Abs(LASTENDWITHDPT.Y - PstatPT.Y) < 0.01 And Math.Abs(LASTENDWITHDPT2.Y - PstatPT.Y) < 0.01 Then
                            uplistorlow1 = True
                        End If
                    End If

                    If DanI = True And LASTENDREDDPT <> ANendpointRED Then        '补线
                        Dim line3 As Line
                        line3 = New Line(LASTENDREDDPT, ANendpointRED)
                        line3.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            line3.ColorIndex = SM.acColor_JG
                            line3.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line3)
                        startTrans.AddNewlyCreatedDBObject(line3, True)
                        DanI = False
                    End If
                    If DanI1 = True And LASTENDWITHDPT <> ANendpointWHITE Then        '补线
                        Dim line4 As Line
                        line4 = New Line(LASTENDWITHDPT, ANendpointWHITE)
                        line4.Layer = SM.layerName1
                        If SM.Bylayer1 = False Then
                            line4.ColorIndex = SM.acColor_JG
                            line4.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line4)
                        startTrans.AddNewlyCreatedDBObject(line4, True)
                        DanI1 = False
                    End If

                    ' Before an arc, a short line on each edge closes the gap from this edge's end
                    ' to the cursor at the bend if the two points differ, and DanI/DanI1 are then
                    ' set.
                    If ten <> 0 Then
                        If LASTENDREDDPT2 <> LAST_Red_start_ponit Then
                            Dim lineTT2 As Line
                            lineTT2 = New Line(LASTENDREDDPT2, LAST_Red_start_ponit)
                            lineTT2.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                lineTT2.ColorIndex = SM.acColor_JG
                                lineTT2.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(lineTT2)
                            startTrans.AddNewlyCreatedDBObject(lineTT2, True)
                        End If
                        If LASTENDWITHDPT2 <> LAST_White_start_ponit Then
                            Dim lineTT2 As Line
                            lineTT2 = New Line(LASTENDWITHDPT2, LAST_White_start_ponit)
                            lineTT2.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                lineTT2.ColorIndex = SM.acColor_JG
                                lineTT2.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(lineTT2)
                            startTrans.AddNewlyCreatedDBObject(lineTT2, True)
                        End If
                        DanI1 = True
                        DanI = True
                    End If

                    ' lastA2 hands this straight segment's a2 to the next straight segment, where
                    ' it is added to the cursor X a second time; an arc in between leaves it
                    ' unchanged.
                    lastA2 = 0
                    lastA2 = a2
                    lastpercent = bulge
                Else
                    ' Arc segment: the flat length comes from SM.GETLenghtCC instead of a chord,
                    ' both edges are drawn as splines through points from GETarcPT, and the DanI
                    ' flags are cleared.
                    DanI = False
                    DanI1 = False
                    Dim solidArcSegment As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(I)
                    Dim WhitearcSegment As CircularArc2d = poly.Poly_white.GetArcSegment2dAt(I)
                    ' red_or_white is True when the red arc has the smaller radius; it is passed
                    ' to GETARCcc and GETLenghtCC.
                    Dim red_or_white As Boolean = False
                    If solidArcSegment.Radius < WhitearcSegment.Radius Then
                        red_or_white = True
                    End If
                    Dim arccenter As New Point3d(solidArcSegment.Center.X, solidArcSegment.Center.Y, 0)
                    ' arclineangle starts at 90, which leaves Lastcornercut2 as 无 when the arc is
                    ' the first segment; otherwise the angle from the previous segment to the arc
                    ' centre gives 左折 above 90 and 右折 below.
                    Dim arclineangle As Double = 90.0
                    Dim Lastcornercut2 As String = "无"

                    Dim arcstartpointangle As Double = Math.Atan2(AddPlinePT_UP.Y - arccenter.Y, AddPlinePT_UP.X - arccenter.X)
                    Dim arcendpointangle As Double = Math.Atan2(endpoint.Y - arccenter.Y, endpoint.X - arccenter.X)
                    Dim XKyshu As Double
                    Dim maxR As Double
                    SM.GETARC1(solidArcSegment, arcstartpointangle, arcendpointangle, solidArcSegment.Radius, XKyshu, maxR)
                    If I > 0 Then
                        SM.direction(poly_red.GetPoint3dAt(I - 1), AddPlinePT_UP, arccenter, arclineangle, Lastcornercut2)
                    End If
                    If arclineangle > 90 Then
                        Lastcornercut2 = "左折"
                    End If
                    If arclineangle < 90 Then
                        Lastcornercut2 = "右折"
                    End If

                    ' closelastpercent likewise stays 90 when the arc is the last segment.
                    Dim closelastpercent As Double = 90
                    Dim closeLastcornercut As String = "无"
                    If I < poly_red.NumberOfVertices - 2 Then
                        SM.direction(arccenter, endpoint, poly_red.GetPoint3dAt(I + 2), closelastpercent, closeLastcornercut)
                    End If

                    Dim PCarcdistance1 As Double
                    Dim PCarcdistance2 As Double
                    SM.GETARCcc(poly, arclineangle, closelastpercent, PCarcdistance1, PCarcdistance2, AddPlinePT_UP, poly.Poly_white.GetPoint3dAt(I), arccenter, red_or_white)
                    ' arcwucy is the X length the arc takes up in the strip; it advances the
                    ' cursors and is passed to GETarcPT to place the spline points.
                    Dim arcwucy As Double = SM.GETLenghtCC(poly, AddPlinePT_UP, endpoint, arccenter, I, PCarcdistance1, PCarcdistance1, lastA2, solidArcSegment, red_or_white, Lastcornercut2)   '分段补缝 半径X 实际开始结束体部点
                    Dim redstartvalue As Double
                    Dim whitestartvalue As Double
                    SM.GETYlenght(AddPlinePT_UP, endpoint, poly, redstartvalue, whitestartvalue)
                    Dim listredgap As New List(Of Point3d)
                    Dim listwhitegap As New List(Of Point3d)
                    ' GETarcPT returns offsets from the segment's start for the red and white
                    ' spline points; the last entry of each list fixes where that edge ends, so
                    ' both lists must be non-empty.
                    SM.GETarcPT(solidArcSegment, SM.GETarcPTposition(solidArcSegment, arcstartpointangle, arcendpointangle, maxR), maxR, arcwucy, poly, listredgap, listwhitegap)
                    Dim arcPCredlist As New Point3dCollection
                    Dim arcPCwhitelist As New Point3dCollection

                    ' Fit points are the offsets added to the running cursors; an edge with angle
                    ' 90 is skipped here because it is drawn straight after the loop.
                    If poly.Angle1 <> 90 Then
                        '画图
                        For Each redDD As Point3d In listredgap
                            arcPCredlist.Add(New Point3d(LAST_Red_start_ponit.X + redDD.X, LAST_Red_start_ponit.Y + redDD.Y, 0))
                        Next
                        Using spline1 As New Spline(arcPCredlist, 0, 0)
                            spline1.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                spline1.ColorIndex = SM.acColor_JG
                                spline1.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(spline1)
                            startTrans.AddNewlyCreatedDBObject(spline1, True)
                        End Using
                    End If

                    If poly.Angle2 <> 90 Then
                        For Each whiteDD As Point3d In listwhitegap
                            arcPCwhitelist.Add(New Point3d(LAST_White_start_ponit.X + whiteDD.X, LAST_White_start_ponit.Y + whiteDD.Y, 0))
                        Next
                        Using spline2 As New Spline(arcPCwhitelist, 0, 0)
                            spline2.Layer = SM.layerName1
                            If SM.Bylayer1 = False Then
                                spline2.ColorIndex = SM.acColor_JG
                                spline2.Linetype = "Continuous"
                            End If
                            acBlockTableRecord.AppendEntity(spline2)
                            startTrans.AddNewlyCreatedDBObject(spline2, True)
                        End Using
                    End If
                    ' The cursors advance by arcwucy and step inward exactly as in the straight
                    ' branch, so the next segment continues from the arc's far side.
                    LAST_Red_start_ponit = New Point3d(LAST_Red_start_ponit.X + arcwucy, LAST_Red_start_ponit.Y - redstartvalue, 0)
                    LAST_White_start_ponit = New Point3d(LAST_White_start_ponit.X + arcwucy, LAST_White_start_ponit.Y + whitestartvalue, 0)
                    Dim yanshenxian1 As New Point3d(LAST_Red_start_ponit.X, LAST_Red_start_ponit.Y, 0)
                    Dim yanshenxian2 As New Point3d(LAST_White_start_ponit.X, LAST_White_start_ponit.Y, 0)

                    ' Outside NOpc mode the arc end gets a full-height line on layerName2 (colour
                    ' 8 when Bylayer1 is False); it is not added to lineList_up, so the CT helpers
                    ' never move its ends.
                    If SM.NOpc = False Then        '补缝2
                        Dim lowpolyline2 As New Line(yanshenxian1, yanshenxian2)
                        lowpolyline2.Layer = SM.layerName2
                        If SM.Bylayer1 = False Then
                            lowpolyline2.ColorIndex = 8
                            lowpolyline2.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(lowpolyline2)
                        startTrans.AddNewlyCreatedDBObject(lowpolyline2, True)
                    End If
                    ' In NOpc mode the ZDB tick sizes are used at every arc end, whatever the bend
                    ' direction.
                    If SM.NOpc And I < poly_red.NumberOfVertices - 2 Then
                        Dim CTlength As Double
                        Dim CTlenght As Double
                        CTlength = SM.ZDBbj
                        CTlenght = SM.ZDBlength
                        Dim UPpolyline1 As New Point3d(yanshenxian1.X, yanshenxian1.Y - CTlength, 0)
                        Dim UPpolyline1Start As New Point3d(yanshenxian1.X, UPpolyline1.Y - CTlenght, 0)
                        Dim UPpolyline2 As New Point3d(yanshenxian2.X, yanshenxian2.Y + CTlength, 0)
                        Dim UPpolyline2Start As New Point3d(yanshenxian2.X, UPpolyline2.Y + CTlenght, 0)
                        Dim line1UP As New Line(UPpolyline1, UPpolyline1Start)
                        Dim line2UP As New Line(UPpolyline2, UPpolyline2Start)
                        line1UP.Layer = SM.layerName2
                        line2UP.Layer = SM.layerName2
                        If SM.Bylayer2 = False Then
                            line1UP.ColorIndex = 8
                            line2UP.ColorIndex = 8
                            line2UP.Linetype = "Continuous"
                            line1UP.Linetype = "Continuous"
                        End If
                        acBlockTableRecord.AppendEntity(line1UP)
                        startTrans.AddNewlyCreatedDBObject(line1UP, True)
                        acBlockTableRecord.AppendEntity(line2UP)
                        startTrans.AddNewlyCreatedDBObject(line2UP, True)
                    End If
                    ' The arc's edge ends are the segment's edge starts plus the last spline
                    ' offsets, and they are kept in lastarc_R/W for the connector drawn at the
                    ' next straight segment.
                    last_AddPlinePT_UP_endPT = New Point3d(last_AddPlinePT_UP_startPT.X + listredgap(listredgap.Count - 1).X, last_AddPlinePT_UP_startPT.Y + listredgap(listredgap.Count - 1).Y, 0)
                    last_AddPlinePT_Low_endPT = New Point3d(last_AddPlinePT_Low_startPT.X + listwhitegap(listwhitegap.Count - 1).X, last_AddPlinePT_Low_startPT.Y + listwhitegap(listwhitegap.Count - 1).Y, 0)
                    lastarc_R = last_AddPlinePT_UP_endPT
                    lastarc_W = last_AddPlinePT_Low_endPT
                    lastpercent = bulge
                End If

                ' Called after every segment with its edge start and end points; the four arc*
                ' points it also receives feed the vertical dimensions and the area after the
                ' loop.
                SM.GETANhightandlow(last_AddPlinePT_UP_startPT, last_AddPlinePT_Low_startPT, last_AddPlinePT_UP_endPT, last_AddPlinePT_Low_endPT, arcLAST_Red_start_ponit3, arcLAST_White_start_ponit3, arcLAST_Red_start_ponit4, arcLAST_White_start_ponit4)
                Dim list11 As Double = LAST_Red_start_ponit.X
                ' list11 is the right end of this segment's dimension: the red cursor, or on the
                ' last segment the end of the right extension.
                If EXdid1 And I = poly_red.NumberOfVertices - 2 Then
                    list11 = aecolor3.X
                End If
                Dim point11 As Point3d
                Dim point22 As Point3d
                Dim point33 As Point3d
                ' targetend.X becomes the previous red cursor X after each pass, so with DIMdz
                ' False each dimension spans one segment, while with DIMdz True each one spans
                ' from the profile start.
                If SM.DIMdz Then
                    point11 = New Point3d(poly.StartPoint.X, targetend.Y, 0)
                    point22 = New Point3d(list11, targetend.Y, 0)
                    point33 = New Point3d(dimstart.X, targetend.Y, 0)
                End If
                If SM.DIMdz = False Then
                    point11 = New Point3d(targetend.X, targetend.Y, 0)
                    point22 = New Point3d(list11, targetend.Y, 0)
                    point33 = New Point3d(dimstart.X, targetend.Y, 0)
                End If
                ' With section 2 a rotated dimension is added per segment, with its text and
                ' dimension line at dimstart.X on the current row, text height CPDUanjiao and
                ' arrows half that size.
                If section = 2 Then        '段折线 单段 打开 连续
                    Dim linDim6 As New RotatedDimension
                    SM.GETdimStyle_Layer(linDim6, startTrans, acCurDb, 2)
                    linDim6.XLine1Point = point11
                    linDim6.TextPosition = point33
                    linDim6.XLine2Point = point22
                    linDim6.DimLinePoint = point33
                    linDim6.Dimasz = CPDUanjiao / 2
                    linDim6.Dimtxt = CPDUanjiao
                    acBlockTableRecord.AppendEntity(linDim6)
                    startTrans.AddNewlyCreatedDBObject(linDim6, True)
                End If

                ' Each row sits 3·CPDUanjiao below the previous one; e.g. CPDUanjiao 5 gives rows
                ' at start Y -5, -20, -35.
                targetend = New Point3d(LAST_Red_start_ponit.X, targetend.Y - CPDUanjiao * 3, 0)
                ' The edge end points become the next segment's edge start points; the cursors
                ' advance separately through the steps above.
                last_AddPlinePT_UP_startPT = last_AddPlinePT_UP_endPT
                last_AddPlinePT_Low_startPT = last_AddPlinePT_Low_endPT
            Next
            ' The last segment's edge line has no right neighbour, so the CT helpers run once more
            ' with endsi True, which makes them address Count-1 and skip the right-neighbour
            ' trimming.
            Dim listblueLine_UP1 As New List(Of Line)
            Dim listblueLine_lower2 As New List(Of Line)
            If CT_st = True Then        '上
                If CT_ENUP = -1 And uplistorlow = False Then
                    modify_UP_CLE(ListUP, listblueLine_UP1, lineList_up, True)
                End If
                If CT_ENUP = 1 And uplistorlow = False Then
                    modify_UP_CPS(ListUP, listblueLine_UP1, lineList_up, True)
                End If
            End If
            If CT_st_1 = True Then        '上
                If CT_ENUP = -1 And uplistorlow = False Then
                    modify_UP_CLE(ListUP, listblueLine_UP1, lineList_up, True)
                End If
            End If
            For Each linedd As Line In listblueLine_UP1
                linedd.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    linedd.ColorIndex = SM.acColor_JG
                    linedd.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(linedd)
                startTrans.AddNewlyCreatedDBObject(linedd, True)
            Next
            If CT_en = True Then       '下
                If CT_ENLOW = -1 And uplistorlow1 = False Then
                    modify_Lower_CLE(ListLow, listblueLine_lower2, lineList_up, True)
                End If
                If CT_ENLOW = 1 And uplistorlow1 = False Then
                    modify_Lower_CPS(ListLow, listblueLine_lower2, lineList_up, True)
                End If
            End If
            If CT_en_1 = True Then       '下
                If CT_ENLOW = -1 And uplistorlow1 = False Then
                    modify_Lower_CLE(ListLow, listblueLine_lower2, lineList_up, True)
                End If
            End If
            For Each linedd As Line In listblueLine_lower2
                linedd.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    linedd.ColorIndex = SM.acColor_JG
                    linedd.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(linedd)
                startTrans.AddNewlyCreatedDBObject(linedd, True)
            Next
            ' A Join flag still set after the loop belongs to the last segment: modify_UP lowers
            ' its end by UPCC and joins its start to the previous line, and here the line is
            ' always restyled as a bend line, without the lastp check used inside the loop.
            If uplistorlow = True And ListUP.Count > 1 Then   '上

                modify_UP(ListUP, False, True)
                ListUP(ListUP.Count - 1).Layer = SM.layerName2
                ListUP(ListUP.Count - 1).ColorIndex = SM.acColor_PC
                If SM.Dash Then
                    ListUP(ListUP.Count - 1).Linetype = "ACAD_ISO03W100"
                End If
                If SM.Dash = False Then
                    ListUP(ListUP.Count - 1).Linetype = "Continuous"
                End If

                uplistorlow = False
            End If

            If uplistorlow1 = True And ListLow.Count > 1 Then
                modify_LOWER(ListLow, False, True)
                uplistorlow1 = False
            End If
            ' An edge whose angle is 90 is drawn as one straight line from the origin copy to the
            ' final cursor, standing in for the per-segment lines skipped above.
            If poly.Angle1 = 90 Then      '画直线
                Dim lineU As New Line(LAST_Red_start_ponit2, LAST_Red_start_ponit)
                lineU.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    lineU.ColorIndex = SM.acColor_JG
                    lineU.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(lineU)
                startTrans.AddNewlyCreatedDBObject(lineU, True)
            End If
            If poly.Angle2 = 90 Then
                Dim lineD As New Line(LAST_White_start_ponit2, LAST_White_start_ponit)
                lineD.Layer = SM.layerName1
                If SM.Bylayer1 = False Then
                    lineD.ColorIndex = SM.acColor_JG
                    lineD.Linetype = "Continuous"
                End If
                acBlockTableRecord.AppendEntity(lineD)
                startTrans.AddNewlyCreatedDBObject(lineD, True)
            End If
            Dim maxy As Double
            If LAST_Red_start_ponit2.Y > LAST_Red_start_ponit.Y Then
                maxy = LAST_Red_start_ponit2.Y
            Else
                maxy = LAST_Red_start_ponit.Y
            End If
            ' The overall length dimension spans the red cursor's start and end positions; its
            ' text height is a tenth of that length and the other sizes follow from it, e.g.
            ' length 500 gives text 50, arrows 25, extension 50, offset 150, and text 200 above
            ' maxy. It is only added for section 2, but its text height is still used below.
            Dim linDim5 As New RotatedDimension
            SM.GETdimStyle_Layer(linDim5, startTrans, acCurDb, 1)
            linDim5.Dimtxt = (LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X) / 10
            linDim5.XLine1Point = LAST_Red_start_ponit2
            linDim5.XLine2Point = LAST_Red_start_ponit
            linDim5.TextPosition = New Point3d(LAST_Red_start_ponit2.X + (LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X) / 2, maxy + linDim5.Dimtxt * 4, 0)
            linDim5.DimLinePoint = LAST_Red_start_ponit2
            linDim5.Dimasz = linDim5.Dimtxt / 2
            linDim5.Dimexe = linDim5.Dimtxt
            linDim5.Dimexo = linDim5.Dimtxt * 3
            If section = 2 Then
                acBlockTableRecord.AppendEntity(linDim5)
                startTrans.AddNewlyCreatedDBObject(linDim5, True)
            End If

            Dim jianju As Double = linDim5.TextPosition.Y - arcLAST_White_start_ponit3.Y
            Dim LAST_AddPlinePT_UP_starPT_DIM As New Point3d
            Dim LAST_AddPlinePT_UP_endPT_DIM As New Point3d
            Dim jianxijuli As Double
            Dim DIMjianju As Double
            ' jianxijuli, the larger of the length-dimension text height and CPDUanjiao, sets the
            ' vertical dimension text size, their distance of 4·jianxijuli from the strip, and the
            ' serial-number text height.
            jianxijuli = linDim5.Dimtxt
            If CPDUanjiao > jianxijuli Then
                jianxijuli = CPDUanjiao
            End If
            ' When the *3 reference X is greater than the *4 one, the *3 dimension goes right of
            ' the strip and the *4 one left; otherwise the sides swap. Each sits at mid-height
            ' between its red and white reference points.
            If arcLAST_Red_start_ponit3.X > arcLAST_Red_start_ponit4.X Then
                LAST_AddPlinePT_UP_starPT_DIM = New Point3d(LAST_Red_start_ponit.X + jianxijuli * 4, arcLAST_Red_start_ponit3.Y - (arcLAST_Red_start_ponit3.Y - arcLAST_White_start_ponit3.Y) / 2, 0)   '上
                LAST_AddPlinePT_UP_endPT_DIM = New Point3d(dimstart.X - jianxijuli * 4, arcLAST_Red_start_ponit4.Y - (arcLAST_Red_start_ponit4.Y - arcLAST_White_start_ponit4.Y) / 2, 0)         '下
                DIMjianju = LAST_AddPlinePT_UP_starPT_DIM.X - LAST_AddPlinePT_UP_endPT_DIM.X
                Dim DimPTZhong2 As New Point3d(LAST_AddPlinePT_UP_endPT_DIM.X + DIMjianju / 2, linDim5.TextPosition.Y - jianju / 2, 0)
            Else      '左边
                LAST_AddPlinePT_UP_starPT_DIM = New Point3d(dimstart.X - jianxijuli * 4, arcLAST_Red_start_ponit3.Y - (arcLAST_Red_start_ponit3.Y - arcLAST_White_start_ponit3.Y) / 2, 0)       '上
                LAST_AddPlinePT_UP_endPT_DIM = New Point3d(LAST_Red_start_ponit.X + jianxijuli * 4, arcLAST_Red_start_ponit4.Y - (arcLAST_Red_start_ponit4.Y - arcLAST_White_start_ponit4.Y) / 2, 0)        '下
                DIMjianju = LAST_AddPlinePT_UP_endPT_DIM.X - LAST_AddPlinePT_UP_starPT_DIM.X
                Dim DimPTZhong2 As New Point3d(LAST_AddPlinePT_UP_starPT_DIM.X + DIMjianju / 2, linDim5.TextPosition.Y - jianju / 2, 0)
            End If
            Dim kscc As Integer = 0
            ' When both reference X values are equal, the loop below starts at 1, so only the *4
            ' vertical dimension is made.
            If arcLAST_Red_start_ponit3.X = arcLAST_Red_start_ponit4.X Then
                kscc = 1
                DIMjianju = LAST_AddPlinePT_UP_endPT_DIM.X - LAST_Red_start_ponit2.X
                Dim DimPTZhong2 As New Point3d(LAST_Red_start_ponit2.X + DIMjianju / 2, linDim5.TextPosition.Y - jianju / 2, 0)
            End If
            Dim minDIMpoint As New Point3d(Double.MaxValue, Double.MaxValue, 0)
            For kkVB As Integer = kscc To 1 '竖线
                Dim DimPTVB As Point3d = Point3d.Origin
                Dim DimPTVB1 As Point3d = Point3d.Origin
                Dim DimPTVB2 As Point3d = Point3d.Origin
                If kkVB = 0 Then
                    DimPTVB = arcLAST_Red_start_ponit3  '上
                    DimPTVB1 = arcLAST_White_start_ponit3  '下
                    DimPTVB2 = LAST_AddPlinePT_UP_starPT_DIM '中
                End If
                If kkVB = 1 Then
                    DimPTVB = arcLAST_Red_start_ponit4  '上
                    DimPTVB1 = arcLAST_White_start_ponit4  '下
                    DimPTVB2 = LAST_AddPlinePT_UP_endPT_DIM  '中
                End If
                If DimPTVB2.X < minDIMpoint.X Then
                    minDIMpoint = DimPTVB2
                End If
                ' Rotated by π/2, this dimension measures the vertical distance between the red
                ' and white reference points; the extension-line offset is the horizontal gap to
                ' the measured point less one text height.
                Dim linDim7 As New RotatedDimension
                SM.GETdimStyle_Layer(linDim7, startTrans, acCurDb, 1)
                linDim7.XLine1Point = DimPTVB
                linDim7.TextPosition = DimPTVB2
                linDim7.XLine2Point = DimPTVB1
                linDim7.DimLinePoint = DimPTVB2
                linDim7.Rotation = Math.PI / 2
                linDim7.Dimtxt = jianxijuli
                linDim7.Dimexe = linDim7.Dimtxt
                linDim7.Dimexo = Math.Abs(DimPTVB2.X - DimPTVB.X) - linDim7.Dimtxt
                linDim7.Dimasz = linDim7.Dimtxt / 2
                ' Vertical dimensions are left out whenever Join is set.
                If Join = False Then
                    acBlockTableRecord.AppendEntity(linDim7)
                    startTrans.AddNewlyCreatedDBObject(linDim7, True)
                End If
            Next
            ' jianju_X only grows, keeping the widest spacing between the two vertical-dimension
            ' positions over all calls on this instance.
            If jianju_X < Math.Abs(LAST_AddPlinePT_UP_starPT_DIM.X - LAST_AddPlinePT_UP_endPT_DIM.X) Then
                jianju_X = Math.Abs(LAST_AddPlinePT_UP_starPT_DIM.X - LAST_AddPlinePT_UP_endPT_DIM.X)
            End If
            Dim DimPTZhong As New Point3d(LAST_Red_start_ponit2.X + (LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X) / 2, linDim5.TextPosition.Y, 0)
            Dim Areatextchangdu As Double = LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X
            Dim joinStyle As New List(Of Entity)
            ' Join markers come from indicate or newindicate, and newindicate wins when both
            ' DIMstyl flags are set because it runs second. They are added to the drawing only
            ' when shiyi is True; with Useframe alone they are built but not added.
            If section = 2 Then    '创建和插入接合
                If SM.DIMstyl1 AndAlso (SM.shiyi Or SM.Useframe) Then
                    joinStyle = SM.indicate(poly, DimPTZhong, Areatextchangdu)
                End If
                If SM.DIMstyl2 AndAlso (SM.shiyi Or SM.Useframe) Then
                    joinStyle = SM.newindicate(poly, DimPTZhong, Areatextchangdu)
                End If
                If SM.shiyi = True Then
                    For Each dimen As Entity In joinStyle
                        acBlockTableRecord.AppendEntity(dimen)
                        startTrans.AddNewlyCreatedDBObject(dimen, True)
                    Next
                End If
            End If
            ' The weight or area note is centred under the strip, 2·CPDUanjiao below the lower *3
            ' reference point.
            Dim Dimstr As New Point3d(LAST_Red_start_ponit2.X + (LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X) / 2, arcLAST_White_start_ponit3.Y - CPDUanjiao * 2, 0)   '重量标注

            Dim CLAreaStr As Double = 0.0
            ' Area is the height between the *3 reference points times the total cursor travel,
            ' divided by 1,000,000 and rounded to 2 places; e.g. 200 by 500 gives 0.1.
            CLAreaStr = Math.Round((arcLAST_Red_start_ponit3.Y - arcLAST_White_start_ponit3.Y) * (LAST_Red_start_ponit.X - LAST_Red_start_ponit2.X) / 1000000, 2)
            ' The area note is optional, but the running totals on SM always grow by this piece
            ' times poly.Num: the bend length divided by 1000 and rounded to 2 places, and the
            ' area.
            If SM.Garea Then
                SM.GETarea(CLAreaStr, Dimstr, CPDUanjiao, poly.Num, Math.Round(MSLenght / 1000, 2))
            End If
            '总重
            SM.AllPCL += Math.Round(MSLenght / 1000, 2) * poly.Num
            '总面
            SM.AllArea += CLAreaStr * poly.Num
            '序号
            Dim entlast As Line = lineList_up(lineList_up.Count - 1)
            ' The serial number poly.SN is written in colour 1 at mid-height of the last line in
            ' lineList_up, one jianxijuli to the right of its start; SM.Snum counts the pieces
            ' drawn.
            Dim insertlayerPT As New Point3d(entlast.StartPoint.X + jianxijuli, entlast.StartPoint.Y - (entlast.StartPoint.Y - entlast.EndPoint.Y) / 2, 0)
            Dim MTEXT As New MText()
            MTEXT.Location = insertlayerPT
            MTEXT.TextHeight = jianxijuli
            MTEXT.Contents = poly.SN
            MTEXT.Attachment = AttachmentPoint.MiddleCenter
            MTEXT.ColorIndex = 1
            acBlockTableRecord.AppendEntity(MTEXT)
            startTrans.AddNewlyCreatedDBObject(MTEXT, True)
            SM.Snum += 1

            ' Committing is the last step; an exception anywhere above leaves the Using block
            ' without a commit, so none of this call's entities remain in the drawing.
            startTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Classifies segment i by the direction from the white edge to the red edge, returning 1, -1
    ''' or 0, which open_p reads as CPS, CLE or no CT reshaping. The angle is normalised, converted
    ''' to degrees and rounded to 6 places, so only exact horizontal or vertical directions give a
    ''' non-zero result. E.g. red (0,10)-(100,10) over white (0,0)-(100,0) gives 90°, which is -1
    ''' for UPmax 1 and 1 for UPmax 2.
    ''' </summary>
    Public Function GETctcn(ByVal poly_red As Polyline, ByVal poly_white As Polyline, ByVal UPmax As Integer, ByVal i As Integer) As Integer
        Dim CTdayu As Integer = 0
        Dim redline As New Line(poly_red.GetPoint3dAt(i), poly_red.GetPoint3dAt(i + 1))
        Dim whiteline As New Line(poly_white.GetPoint3dAt(i), poly_white.GetPoint3dAt(i + 1))
        Dim plpd As Line = GetPerpendicularLineFromWhiteToRed(redline, whiteline)
        Dim anjiao As Double = Math.Round(modify_angel(plpd.Angle) / (Math.PI / 180), 6)
        ' Codes 1 and 2 react to vertical perpendiculars (horizontal edges) with opposite signs,
        ' and codes 3 and 4 to horizontal ones; any other UPmax, including 0, returns 0.
        Select Case UPmax
            Case 1
                If anjiao = 90 Then
                    CTdayu = -1
                End If
                If anjiao = -90 Then
                    CTdayu = 1
                End If
            Case 2
                If anjiao = 90 Then
                    CTdayu = 1
                End If
                If anjiao = -90 Then
                    CTdayu = -1
                End If
            Case 3
                If anjiao = 180 Or anjiao = -180 Then
                    CTdayu = -1
                End If
                If anjiao = 0 Then
                    CTdayu = 1
                End If
            Case 4
                If anjiao = 180 Or anjiao = -180 Then
                    CTdayu = 1
                End If
                If anjiao = 0 Then
                    CTdayu = -1
                End If
        End Select
        Return CTdayu
    End Function
    ''' <summary>
    ''' Samples the white segment at 11 evenly spaced points and keeps the first one with the
    ''' smallest distance to the red segment. It returns a line from that white point to its
    ''' projection on red, so closestPointOnRed actually lies on the white line. For parallel edges
    ''' every sample ties and the white start wins; an AutoCAD exception returns Nothing.
    ''' </summary>
    Public Function GetPerpendicularLineFromWhiteToRed(ByVal redline As Line, ByVal Whiteline As Line) As Line
        Try
            Dim startPoint As Point3d = redline.StartPoint
            Dim direction As Vector3d = redline.EndPoint - startPoint
            direction = direction.GetNormal()

            Dim closestPointOnRed As Point3d = Point3d.Origin
            Dim minDistance As Double = Double.MaxValue
            For i As Integer = 0 To 10
                Dim parameter As Double = i / 10.0
                Dim currentPoint As Point3d = Whiteline.GetPointAtDist(Whiteline.Length * parameter)
                Dim distance As Double = GetDistanceFromPointToLine(currentPoint, redline)
                If distance < minDistance Then
                    minDistance = distance
                    closestPointOnRed = currentPoint
                End If
            Next

            ' 计算垂足
            Dim vectorToClosestPoint As Vector3d = closestPointOnRed - startPoint
            ' Clamping keeps the foot on the red segment: a projection before its start becomes
            ' the start point, and one past its end becomes the end point.
            Dim projectionLength As Double = vectorToClosestPoint.DotProduct(direction)
            Dim lineLength As Double = redline.Length

            ' 确保垂足在红色直线范围内
            If projectionLength < 0 Then
                projectionLength = 0
            ElseIf projectionLength > lineLength Then
                projectionLength = lineLength
            End If

            Dim projectionPoint As Point3d = startPoint + direction * projectionLength

            ' 创建并返回垂直线
            Dim perpendicularLine As Line = New Line(closestPointOnRed, projectionPoint)
            Return perpendicularLine
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Distance from a point to a segment, not to the infinite line: for (0,0)-(10,0), the point
    ''' (12,3) projects to 12, past the end, so the distance is taken to (10,0), √13 ≈ 3.606; a
    ''' zero-length segment gives the distance to its start.
    ''' </summary>
    Private Function GetDistanceFromPointToLine(ByVal point As Point3d, ByVal line As Line) As Double
        Dim startPoint As Point3d = line.StartPoint
        Dim endPoint As Point3d = line.EndPoint
        Dim lineVector As Vector3d = endPoint - startPoint
        Dim lineLength As Double = lineVector.Length

        If lineLength = 0 Then
            ' 线段长度为0，返回点到起点的距离
            Return point.DistanceTo(startPoint)
        Else
            ' 归一化直线方向向量
            lineVector /= lineLength

            ' 计算起点到点的向量
            Dim startToPoint As Vector3d = point - startPoint

            ' 计算点在直线上的投影长度
            Dim projectionLength As Double = startToPoint.DotProduct(lineVector)

            ' 判断投影点是否在线段范围内
            If projectionLength < 0 Then
                ' 投影点在起点之前，返回点到起点的距离
                Return point.DistanceTo(startPoint)
            ElseIf projectionLength > lineLength Then
                ' 投影点在终点之后，返回点到终点的距离
                Return point.DistanceTo(endPoint)
            Else
                ' 计算投影点
                Dim projectedPoint As Point3d = startPoint + lineVector * projectionLength
                ' 返回投影点到该点的距离
                Return point.DistanceTo(projectedPoint)
            End If
        End If
    End Function
    ''' <summary>
    ''' Brings an angle into the range -π to π. VB's Mod keeps the sign of the dividend, so negative
    ''' inputs stay negative after the first step and need the second correction; e.g. 3π/2 becomes
    ''' -π/2 and -3π/2 becomes π/2.
    ''' </summary>
    Private Function modify_angel(ByVal angle As Double) As Double
        angle = angle Mod (2 * Math.PI)
        ' 调整角度到 (-π, π] 范围内
        If angle > Math.PI Then
            angle = angle - 2 * Math.PI
        End If
        If angle < -Math.PI Then
            angle = angle + 2 * Math.PI
        End If
        Return angle
    End Function
    ''' <summary>
    ''' Lowers a flagged upper edge line by UPCC and reconnects it. endsi picks the last line (zstep
    ''' 1) instead of the one before last (zstep 2). Without startsi, the left neighbour's end
    ''' slides along its own slope until its Y has dropped by UPCC, e.g. (0,0)-(10,5) with UPCC 1
    ''' ends at (8,4), and the flagged line starts there; with startsi its start just drops straight
    ''' down. The right side follows the same rule under endsi.
    ''' </summary>
    Public Function modify_UP(ByVal linelist As List(Of Line), ByVal startsi As Boolean, ByVal endsi As Boolean) As Point3d   '上

        Dim zstep As Integer = 2
        If endsi Then
            zstep = 1
        End If

        If startsi = False Then       '延伸长度
            linelist(linelist.Count - (zstep + 1)).EndPoint = GetNewL(linelist(linelist.Count - (zstep + 1)), -UPCC, 2)
        End If
        If endsi = False Then
            linelist(linelist.Count - 1).StartPoint = GetNewL(linelist(linelist.Count - 1), -UPCC, 1)
        End If

        '连接 扩线
        If startsi = False Then      '上
            linelist(linelist.Count - zstep).StartPoint = linelist(linelist.Count - (1 + zstep)).EndPoint

        End If
        If startsi Then '上
            Dim point As Point3d = linelist(linelist.Count - zstep).StartPoint
            linelist(linelist.Count - zstep).StartPoint = New Point3d(point.X, point.Y - UPCC, 0)
        End If
        If endsi = False Then     '上
            linelist(linelist.Count - zstep).EndPoint = linelist(linelist.Count - 1).StartPoint
        End If
        If endsi Then '上
            Dim point As Point3d = linelist(linelist.Count - zstep).EndPoint
            linelist(linelist.Count - zstep).EndPoint = New Point3d(point.X, point.Y - UPCC, 0)
        End If
    End Function
    ''' <summary>
    ''' Removes a flagged lower line: its neighbours' facing ends slide along their own slopes until
    ''' their Y has risen by LOCC, and the flagged line itself is erased from the drawing. startsi
    ''' and endsi skip the neighbour that does not exist at the first and last segment.
    ''' </summary>
    Public Function modify_LOWER(ByVal linelist As List(Of Line), ByVal startsi As Boolean, ByVal endsi As Boolean) As Point3d   '下

        Dim zstep As Integer = 2
        If endsi Then
            zstep = 1
        End If

        If startsi = False Then     '延伸长度
            linelist(linelist.Count - (zstep + 1)).EndPoint = GetNewL(linelist(linelist.Count - (zstep + 1)), LOCC, 2)

        End If
        If endsi = False Then
            linelist(linelist.Count - 1).StartPoint = GetNewL(linelist(linelist.Count - 1), LOCC, 1)

        End If
        linelist(linelist.Count - zstep).Erase()

    End Function
    ''' <summary>
    ''' Raises the chosen upper edge line (Count-2, or Count-1 with endsi) by Thinckness_CT_st and
    ''' puts two vertical connectors, old ends to new ends, in Bzline for the caller to draw. The
    ''' bend line before it gets the raised height at its red end if its start X is right of the
    ''' line's start; the one at PC(Count-zstep) does if its start X is left of the line's end.
    ''' zstep is Double, so the list indexes rely on conversion to Integer.
    ''' </summary>
    Public Function modify_UP_CPS(ByVal linelist As List(Of Line), ByVal Bzline As List(Of Line), ByVal PC As List(Of Line), ByVal endsi As Boolean)  '钣金 上

        Dim zstep As Double = 2
        If endsi Then
            zstep = 1
        End If
        Dim ne As Point3d = New Point3d(linelist(linelist.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y + Me.Thinckness_CT_st, 0)
        Dim ne1 As Point3d = New Point3d(linelist(linelist.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y + Me.Thinckness_CT_st, 0)
        Dim ne2 As Line = New Line(linelist(linelist.Count - zstep).StartPoint, ne)
        Dim ne3 As Line = New Line(linelist(linelist.Count - zstep).EndPoint, ne1)
        Bzline.Add(ne2)
        Bzline.Add(ne3)
        linelist(linelist.Count - zstep).StartPoint = ne
        linelist(linelist.Count - zstep).EndPoint = ne1
        If PC.Count > 1 Then
            If PC.Count > 2 Then
                If PC(PC.Count - (zstep + 1)).StartPoint.X > linelist(linelist.Count - zstep).StartPoint.X Then
                    PC(PC.Count - (zstep + 1)).StartPoint = New Point3d(PC(PC.Count - (zstep + 1)).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y, 0)
                End If
            End If

            If PC(PC.Count - zstep).StartPoint.X < linelist(linelist.Count - zstep).EndPoint.X Then
                PC(PC.Count - zstep).StartPoint = New Point3d(PC(PC.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).EndPoint.Y, 0)
            End If
        End If


    End Function
    ''' <summary>
    ''' Cut variant: lowers the chosen upper line by Thinckness_CT_st. A left neighbour rising
    ''' through the new height, or a right neighbour falling through it, is trimmed along its slope
    ''' to that height and joined directly, which makes the connector on that side unnecessary.
    ''' </summary>
    Public Function modify_UP_CLE(ByVal linelist As List(Of Line), ByVal Bzline As List(Of Line), ByVal PC As List(Of Line), ByVal endsi As Boolean) '剪 上

        Dim zstep As Double = 2
        If endsi Then
            zstep = 1
        End If
        Dim ne As Point3d = New Point3d(linelist(linelist.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y - Me.Thinckness_CT_st, 0)
        Dim ne1 As Point3d = New Point3d(linelist(linelist.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y - Me.Thinckness_CT_st, 0)
        Dim ne2 As Line = New Line(linelist(linelist.Count - zstep).StartPoint, ne)
        Dim ne3 As Line = New Line(linelist(linelist.Count - zstep).EndPoint, ne1)
        Bzline.Add(ne3)

        linelist(linelist.Count - zstep).StartPoint = ne
        linelist(linelist.Count - zstep).EndPoint = ne1
        Dim breaklineleft As Boolean = False
        Dim breaklineright As Boolean = False
        If linelist.Count > 2 Then
            Bzline.Add(ne2)
            If linelist(linelist.Count - (zstep + 1)).StartPoint.Y < ne.Y And linelist(linelist.Count - (zstep + 1)).EndPoint.Y > ne.Y Then
                linelist(linelist.Count - (zstep + 1)).EndPoint = GetNewL(linelist(linelist.Count - (zstep + 1)), -Me.Thinckness_CT_st, 2)
                linelist(linelist.Count - zstep).StartPoint = linelist(linelist.Count - (zstep + 1)).EndPoint
                breaklineleft = True
            End If
        End If
        If endsi = False Then
            If linelist(linelist.Count - (zstep - 1)).StartPoint.Y > ne.Y And linelist(linelist.Count - (zstep - 1)).EndPoint.Y < ne.Y Then
                linelist(linelist.Count - (zstep - 1)).StartPoint = GetNewL(linelist(linelist.Count - (zstep - 1)), -Me.Thinckness_CT_st, 1)
                linelist(linelist.Count - zstep).EndPoint = linelist(linelist.Count - (zstep - 1)).StartPoint
                breaklineright = True
            End If
        Else
            breaklineright = True
        End If

        ' Bzline ends with ne3 (right) and, when Count > 2, ne2 (left). If both sides are joined,
        ' both are dropped; left only drops the last entry (ne2); right only with Count > 2 drops
        ' Count-2 (ne3); right only with Count ≤ 2 drops ne3, the only new entry. With endsi the
        ' right side always counts as joined.
        If (breaklineleft And breaklineright) Then
            Bzline.RemoveAt(Bzline.Count - 1)
            Bzline.RemoveAt(Bzline.Count - 1)
        End If
        If (breaklineleft = True And breaklineright = False) Then
            Bzline.RemoveAt(Bzline.Count - 1)
        End If
        If (linelist.Count > 2 And breaklineleft = False And breaklineright = True) Then
            Bzline.RemoveAt(Bzline.Count - 2)
        End If
        If (linelist.Count <= 2 And breaklineleft = False And breaklineright = True) Then
            Bzline.RemoveAt(Bzline.Count - 1)
        End If

        ' Bend lines whose red end lies at or beyond the lowered line's ends take that end's
        ' height; these tests use >= and <= where the CPS variant uses strict comparisons.
        If PC.Count > 2 Then
            If PC(PC.Count - (zstep + 1)).StartPoint.X >= linelist(linelist.Count - zstep).StartPoint.X Then
                PC(PC.Count - (zstep + 1)).StartPoint = New Point3d(PC(PC.Count - (zstep + 1)).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y, 0)
            End If
            If PC(PC.Count - zstep).StartPoint.X <= linelist(linelist.Count - zstep).EndPoint.X Then
                PC(PC.Count - zstep).StartPoint = New Point3d(PC(PC.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).EndPoint.Y, 0)
            End If
        End If

    End Function
    ''' <summary>
    ''' Lower-edge mirror of modify_UP_CPS: the line moves down by Thinckness_CT_en, and the bend
    ''' lines' EndPoint (their white end) is adjusted instead of their StartPoint.
    ''' </summary>
    Public Function modify_Lower_CPS(ByVal linelist As List(Of Line), ByVal Bzline As List(Of Line), ByVal PC As List(Of Line), ByVal endsi As Boolean) '钣金 下

        Dim zstep As Double = 2
        If endsi Then
            zstep = 1
        End If
        Dim ne As Point3d = New Point3d(linelist(linelist.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y - Me.Thinckness_CT_en, 0)
        Dim ne1 As Point3d = New Point3d(linelist(linelist.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y - Me.Thinckness_CT_en, 0)
        Dim ne2 As Line = New Line(linelist(linelist.Count - zstep).StartPoint, ne)
        Dim ne3 As Line = New Line(linelist(linelist.Count - zstep).EndPoint, ne1)
        Bzline.Add(ne2)
        Bzline.Add(ne3)
        linelist(linelist.Count - zstep).StartPoint = ne
        linelist(linelist.Count - zstep).EndPoint = ne1
        If PC.Count > 1 Then
            If PC.Count > 2 Then
                If PC(PC.Count - (zstep + 1)).EndPoint.X > linelist(linelist.Count - zstep).StartPoint.X Then
                    PC(PC.Count - (zstep + 1)).EndPoint = New Point3d(PC(PC.Count - (zstep + 1)).EndPoint.X, linelist(linelist.Count - zstep).StartPoint.Y, 0)
                End If
            End If

            If PC(PC.Count - zstep).EndPoint.X < linelist(linelist.Count - zstep).EndPoint.X Then
                PC(PC.Count - zstep).EndPoint = New Point3d(PC(PC.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y, 0)
            End If
        End If


    End Function
    ''' <summary>
    ''' Lower-edge mirror of modify_UP_CLE: the line moves up by Thinckness_CT_en, the crossing
    ''' tests are reversed (left neighbour falling through the new height, right neighbour rising),
    ''' and bend lines are adjusted at their EndPoint.
    ''' </summary>
    Public Function modify_Lower_CLE(ByVal linelist As List(Of Line), ByVal Bzline As List(Of Line), ByVal PC As List(Of Line), ByVal endsi As Boolean) '剪 下

        Dim zstep As Double = 2
        If endsi Then
            zstep = 1
        End If

        Dim ne As Point3d = New Point3d(linelist(linelist.Count - zstep).StartPoint.X, linelist(linelist.Count - zstep).StartPoint.Y + Me.Thinckness_CT_en, 0)
        Dim ne1 As Point3d = New Point3d(linelist(linelist.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y + Me.Thinckness_CT_en, 0)
        Dim ne2 As Line = New Line(linelist(linelist.Count - zstep).StartPoint, ne)
        Dim ne3 As Line = New Line(linelist(linelist.Count - zstep).EndPoint, ne1)
        Bzline.Add(ne3)

        linelist(linelist.Count - zstep).StartPoint = ne
        linelist(linelist.Count - zstep).EndPoint = ne1
        Dim breaklineleft As Boolean = False
        Dim breaklineright As Boolean = False
        If linelist.Count > 2 Then
            Bzline.Add(ne2)
            If linelist(linelist.Count - (zstep + 1)).StartPoint.Y > ne.Y And linelist(linelist.Count - (zstep + 1)).EndPoint.Y < ne.Y Then
                linelist(linelist.Count - (zstep + 1)).EndPoint = GetNewL(linelist(linelist.Count - (zstep + 1)), Me.Thinckness_CT_en, 2)
                linelist(linelist.Count - zstep).StartPoint = linelist(linelist.Count - (zstep + 1)).EndPoint
                breaklineleft = True
            End If
        End If
        If endsi = False Then
            If linelist(linelist.Count - (zstep - 1)).StartPoint.Y < ne.Y And linelist(linelist.Count - (zstep - 1)).EndPoint.Y > ne.Y Then
                linelist(linelist.Count - (zstep - 1)).StartPoint = GetNewL(linelist(linelist.Count - (zstep - 1)), Me.Thinckness_CT_en, 1)
                linelist(linelist.Count - zstep).EndPoint = linelist(linelist.Count - (zstep - 1)).StartPoint
                breaklineright = True
            End If
        Else
            breaklineright = True
        End If

        If (breaklineleft And breaklineright) Then
            Bzline.RemoveAt(Bzline.Count - 1)
            Bzline.RemoveAt(Bzline.Count - 1)
        End If
        If (breaklineleft = True And breaklineright = False) Then
            Bzline.RemoveAt(Bzline.Count - 1)
        End If
        If (linelist.Count > 2 And breaklineleft = False And breaklineright = True) Then
            Bzline.RemoveAt(Bzline.Count - 2)
        End If
        If (linelist.Count <= 2 And breaklineleft = False And breaklineright = True) Then
            Bzline.RemoveAt(Bzline.Count - 1)
        End If
        If PC.Count > 2 Then
            If PC(PC.Count - (zstep + 1)).EndPoint.X >= linelist(linelist.Count - zstep).StartPoint.X Then
                PC(PC.Count - (zstep + 1)).EndPoint = New Point3d(PC(PC.Count - (zstep + 1)).EndPoint.X, linelist(linelist.Count - zstep).StartPoint.Y, 0)
            End If
            If PC(PC.Count - zstep).EndPoint.X <= linelist(linelist.Count - zstep).EndPoint.X Then
                PC(PC.Count - zstep).EndPoint = New Point3d(PC(PC.Count - zstep).EndPoint.X, linelist(linelist.Count - zstep).EndPoint.Y, 0)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the chosen end (1 start, 2 end) moved along the line so that its Y changes by
    ''' yOffset; e.g. (0,0)-(10,5) has slope 0.5, so its end with yOffset -1 becomes (8,4).
    ''' </summary>
    Public Function GetNewL(ByVal line As Line, ByVal yOffset As Double, ByVal STandEN As Integer) As Point3d  '获取新直线

        Dim startPoint As Point3d = line.StartPoint
        Dim endPoint As Point3d = line.EndPoint
        Dim k As Double

        ' Horizontal and vertical lines would give a slope of 0 or infinity. For them the chosen
        ' end is moved straight by yOffset.
        If Math.Abs(endPoint.Y - startPoint.Y) < 0.000001 Then
            ' Here any STandEN other than 2 takes the start point, whereas the sloped path below
            ' takes the start only for 1 and keeps the default origin for other values.
            Dim hBase As Point3d = If(STandEN = 2, endPoint, startPoint)
            Return New Point3d(hBase.X, hBase.Y + yOffset, hBase.Z)
        End If

        If Math.Abs(endPoint.X - startPoint.X) < 0.000001 Then
            Dim vBase As Point3d = If(STandEN = 2, endPoint, startPoint)
            Return New Point3d(vBase.X, vBase.Y + yOffset, vBase.Z)
        End If
        k = (endPoint.Y - startPoint.Y) / (endPoint.X - startPoint.X)
        Dim a As Point3d
        If STandEN = 1 Then
            a = startPoint
        End If
        If STandEN = 2 Then
            a = endPoint
        End If
        Dim newYValue As Double = a.Y + yOffset   '等于起点的y值加偏移量
        Dim newXValue As Double = a.X + (newYValue - a.Y) / k   '等于起点的x值加偏移量与y值偏移量 计算x
        ' 检查 NaN 或 Infinity
        If Double.IsInfinity(newXValue) Or Double.IsNaN(newXValue) Then
            ' 使用向量方法改进处理
            Return GetNewStartPointByVector(line, yOffset, STandEN)
        End If
        ' Z is kept from the chosen end point.
        Return New Point3d(newXValue, newYValue, a.Z)
    End Function
    ''' <summary>
    ''' Fallback that walks along the unit direction by yOffset / unit.Y and then forces the exact
    ''' Y; e.g. direction (0.6, 0.8) with yOffset 4 walks 5 units, moving X by 3.
    ''' </summary>
    Private Function GetNewStartPointByVector(ByVal line As Line, ByVal yOffset As Double, ByVal STandEN As Integer) As Point3d
        Dim startPoint As Point3d = line.StartPoint
        Dim endPoint As Point3d = line.EndPoint

        ' 计算单位方向向量
        Dim direction As Vector3d = endPoint - startPoint
        Dim unitDirection As Vector3d = direction.GetNormal()

        ' 计算需要移动的距离，使 Y 偏移量满足 yOffset
        Dim distance As Double = yOffset / unitDirection.Y
        Dim a As Point3d
        If STandEN = 1 Then
            a = startPoint
        End If
        If STandEN = 2 Then
            a = endPoint
        End If
        ' 计算新的起点
        Dim newPoint As Point3d = a + unitDirection * distance

        ' 修正 Y 坐标以确保精确 Y 偏移
        If Math.Abs(newPoint.Y - a.Y - yOffset) > 0.000001 Then
            newPoint = New Point3d(newPoint.X, a.Y + yOffset, newPoint.Z)
        End If

        Return newPoint
    End Function
    ''' <summary>
    ''' Maps AngleDT and each edge angle (below or above 90) to the UPmax codes GETctcn reads. Codes
    ''' 1 and 2 swap between AngleDT 1 and 2, and codes 3 and 4 between AngleDT 3 and 4; e.g.
    ''' AngleDT 2 with Angle1 60 gives UPmax 2. An angle of exactly 90, or an AngleDT outside 1–4,
    ''' leaves the output unchanged.
    ''' </summary>
    Private Function GETmaxPT(ByVal POLYPT As obmelia.PrileNor.PolyPT, ByRef UPmax As Integer, ByRef Lowermax As Integer) As Integer
        If POLYPT.AngleDT = 1 Then
            If POLYPT.Angle1 < 90 Then
                UPmax = 1
            End If
            If POLYPT.Angle1 > 90 Then
                UPmax = 2
            End If
            If POLYPT.Angle2 < 90 Then
                Lowermax = 1
            End If
            If POLYPT.Angle2 > 90 Then
                Lowermax = 2
            End If
        End If
        If POLYPT.AngleDT = 2 Then
            If POLYPT.Angle1 < 90 Then
                UPmax = 2
            End If
            If POLYPT.Angle1 > 90 Then
                UPmax = 1
            End If
            If POLYPT.Angle2 < 90 Then
                Lowermax = 2
            End If
            If POLYPT.Angle2 > 90 Then
                Lowermax = 1
            End If

        End If
        If POLYPT.AngleDT = 3 Then
            If POLYPT.Angle1 < 90 Then
                UPmax = 3
            End If
            If POLYPT.Angle1 > 90 Then
                UPmax = 4
            End If
            If POLYPT.Angle2 < 90 Then
                Lowermax = 3
            End If
            If POLYPT.Angle2 > 90 Then
                Lowermax = 4
            End If
        End If
        If POLYPT.AngleDT = 4 Then
            If POLYPT.Angle1 < 90 Then
                UPmax = 4
            End If
            If POLYPT.Angle1 > 90 Then
                UPmax = 3
            End If
            If POLYPT.Angle2 < 90 Then
                Lowermax = 4
            End If
            If POLYPT.Angle2 > 90 Then
                Lowermax = 3
            End If
        End If
    End Function

End Class
