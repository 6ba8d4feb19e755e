' Draws the flat-pattern outline of one bent strip into model space by walking a polyline's
' straight segments and laying each one out further to the left in X. Each segment adds a stretch
' of top edge, a stretch of bottom edge and a cross line at its far end. left drives the loop. For
' each segment it passes the geometry to Sheet_Metal.direction and Sheet_Metal.GETcc, whose
' direction1 and CtY results it then uses. GETYlenght turns the segment's rise or run into edge
' offsets, and GETYstart, GETpcbuzheng, GETYend and GETlineEN1/2 place the points. Running start
' points, the previous segment's trim and the K1/K2 and IntersectSucceeded1 flags carry over
' between iterations, so each segment depends on the one drawn before it.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports valrirel

Public Class OpLeft
    ''' <summary>
    ''' Lays out segments from TMop.ST to TMop.EN in steps of TMop.SP, which the code only handles
    ''' as 1 or -1. UPcc and lowerCC inset the top and bottom start points from DTpt.max and
    ''' DTpt.min, and a flat first segment adds them back. Every entity is appended inside trans, so
    ''' nothing persists unless the caller commits that transaction.
    ''' </summary>
    Public Sub left(TMop As TMop, Deepen As List(Of Line), acCurDb As Database, trans As Transaction, Sheet_Metal As Sheet_Metal, UPcc As Double, lowerCC As Double)
        Dim acBlkTbl As BlockTable

        acBlkTbl = trans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
        Dim acBlkTblRec As BlockTableRecord

        ' Model space is opened for write because every edge, bend and tick line below is appended
        ' to it.
        acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
        Dim TMasterL As Double = 0
        ' Vertices and bulges come from the Red polyline; backpoly is read only at each segment's
        ' end index, to give GETcc a matching point.
        Dim newpoly As Polyline = TMop.poly.TPoly.Red
        Dim backpoly As Polyline = TMop.poly.TPoly.back

        ' Starts from TMop.ENcc and is replaced by each straight segment's CtY at the end of the
        ' loop body, so it always holds the trim of the segment before.
        Dim NLcc As Double = TMop.ENcc '上一个圆弧修边长度
        Dim CtY As Double
        Dim CDuan1Flag As Boolean = False
        ' Running start points of the top and bottom edges; each iteration ends by moving them to
        ' ChuD1End and ChuD2End, so the next segment starts where this one stopped.
        Dim ChuD1 As New Point3d(TMop.DTpt.max.X, TMop.DTpt.max.Y - UPcc, 0)
        Dim ChuD1End As New Point3d()
        Dim ChuD2 As New Point3d(TMop.DTpt.min.X, TMop.DTpt.min.Y + lowerCC, 0)
        Dim ChuD2End As New Point3d()
        ' Running cross-line positions; each straight segment moves them left by its length plus
        ' both trims.
        Dim lineStart1 As Point3d = ChuD1 'NewBoxW 底线
        Dim lineStart2 As Point3d = ChuD2

        ' K1 and K2 mean the previous segment left a gap on the top or bottom edge, whose end
        ' point waits in pNewp1 or pNewp2 until the next segment draws the bridging line.
        Dim K1 As Boolean = False
        Dim K2 As Boolean = False
        Dim pNewp1 As New Point3d()
        Dim pNewp2 As New Point3d()
        ' Raised only by a flat first segment and consumed by the next segment, which then adjusts
        ' its start with cp1E/cp2E or with GetNewL and LineUL.
        Dim IntersectSucceeded1 As Boolean
        Dim cp1E As Point3d
        Dim cp2E As Point3d
        Dim LineUL As Line
        ' GetPoint3dAt is called with B+SP, so ST to EN must keep B+SP inside the vertex range in
        ' either walking direction.
        For B As Integer = TMop.ST To TMop.EN Step TMop.SP
            Dim startPoint As Point3d = newpoly.GetPoint3dAt(B)
            Dim endPoint As Point3d = newpoly.GetPoint3dAt(B + TMop.SP) '本段线端点
            ' A polyline stores a segment's bulge on its lower-index vertex, hence Math.Min. Arc
            ' segments draw nothing and only pass ChuD1End and ChuD2End on.
            Dim bulge As Double = newpoly.GetBulgeAt(Math.Min(B, B + TMop.SP))
            If bulge = 0 Then
                Dim line As New Line(startPoint, endPoint)
                Dim Llenght As Double = line.Length
                Dim antit As Double = 0
                ' Stays 无 when there is no following vertex, which leaves bend lines on their
                ' default layer and makes the NOpc tick sizes zero.
                Dim direction1 As String = "无"
                ' The fold at the segment's end is judged from the segment and the next vertex in
                ' walk order; B+1 <= NumberOfVertices-2 means vertex B+2 exists.
                If TMop.SP = 1 Then
                    If B + 1 <= newpoly.NumberOfVertices - 2 Then
                        Sheet_Metal.direction(startPoint, endPoint, newpoly.GetPoint3dAt(B + 2), antit, direction1)
                        ' When QDT is 1 or 2, the left and right fold names are swapped, so the
                        ' layer and colour choices below follow the swapped sense.
                        If TMop.poly.QDT = 1 Or TMop.poly.QDT = 2 Then '倒角状态改下面两行
                            If direction1 = "右折" Then
                                direction1 = "左折"
                            ElseIf direction1 = "左折" Then
                                direction1 = "右折"
                            End If
                        End If
                    End If
                End If
                If TMop.SP = -1 Then
                    ' B > 1 guarantees vertex B-2 exists when walking backwards.
                    If B > 1 Then
                        Sheet_Metal.direction(startPoint, endPoint, newpoly.GetPoint3dAt(B - 2), antit, direction1)
                        If TMop.poly.QDT = 1 Or TMop.poly.QDT = 2 Then
                            If direction1 = "右折" Then
                                direction1 = "左折"
                            ElseIf direction1 = "左折" Then
                                direction1 = "右折"
                            End If
                        End If
                    End If
                End If

                ' Reset so that a value from the previous segment is not reused if GETcc leaves it
                ' untouched.
                CtY = 0
                Dim ccFlag As Integer
                ' CtY as it stands after this call is the segment's end trim. It shifts the cross
                ' line, feeds GETYstart, GETpcbuzheng and GETlineEN, picks the positive or
                ' negative paths below, and becomes NLcc for the next segment.
                Sheet_Metal.GETcc(direction1, antit, CtY, TMop.poly.Thickness, TMop.poly.RMThickness,
                                  Deepen, endPoint, backpoly.GetPoint3dAt(B + TMop.SP), ccFlag)
                Dim Ylenght1 As Double = 0
                Dim Ylenght2 As Double = 0
                Dim NEXTYlenght1 As Double = 0
                Dim NEXTYlenght2 As Double = 0
                Dim nextlenght As Double = 0
                ' Ylenght1 moves the top edge down and Ylenght2 moves the bottom edge up over this
                ' segment.
                GETYlenght(startPoint, endPoint, TMop, Ylenght1, Ylenght2) 'k=-1
                ' Next-segment offsets and length stay 0 at the last vertex, which the helper
                ' methods read as a flat next segment.
                If TMop.SP = 1 Then
                    If B < newpoly.NumberOfVertices - 2 Then
                        Dim next_point As Point3d = newpoly.GetPoint3dAt(B + 2)

                        GETYlenght(endPoint, next_point, TMop, NEXTYlenght1, NEXTYlenght2)
                        nextlenght = (New Line(endPoint, next_point)).Length
                    End If
                End If
                If TMop.SP = -1 Then
                    If B > 1 Then
                        Dim next_point As Point3d = newpoly.GetPoint3dAt(B - 2)

                        GETYlenght(endPoint, next_point, TMop, NEXTYlenght1, NEXTYlenght2)
                        nextlenght = (New Line(endPoint, next_point)).Length
                    End If
                End If
                Dim Ct1 As Double = 0
                Dim Ct2 As Double = 0
                ' ChuD1 and ChuD2 go in ByRef and, for sloped edges, are moved to lineStart1.X
                ' minus NLcc; Ct1 and Ct2 come back as +CtY, -CtY or 0.
                GETYstart(Ylenght1, NEXTYlenght1, Ylenght2, NEXTYlenght2,
                          NLcc, CtY, Ct1, Ct2, ChuD1, ChuD2, lineStart1, 0)

                Dim PCup As Double = 0
                Dim PClo As Double = 0
                ' PCup and PClo stay 0 unless a sloped and a flat segment meet with negative CtY.
                GETpcbuzheng(TMop, Ylenght1, Ylenght2, NEXTYlenght1, NEXTYlenght2, Llenght, nextlenght, PCup, PClo, CtY)

                ' Example: X 100, Llenght 30, CtY -2, NLcc -1 gives 100 - 30 + 2 + 1 = 73. The top
                ' point drops by Ylenght1 and the bottom point rises by Ylenght2.
                lineStart1 = New Point3d(lineStart1.X - Llenght - CtY - NLcc, lineStart1.Y - Ylenght1, 0)
                lineStart2 = New Point3d(lineStart2.X - Llenght - CtY - NLcc, lineStart2.Y + Ylenght2, 0)


                Dim lineStart1pc As New Point3d(lineStart1.X, lineStart1.Y + PCup, 0)
                Dim lineStart2pc As New Point3d(lineStart2.X, lineStart2.Y - PClo, 0)

                ' A full cross line is drawn unless NOpc asks for ticks instead. The last segment
                ' gets one whenever CDuan1Flag is off; when it is on, the extension block below
                ' draws the closing lines.
                If (Sheet_Metal.NOpc = False Or B = TMop.EN) AndAlso (Not B = TMop.EN Or CDuan1Flag = False) Then

                    Dim lineOut1 As New Line(lineStart1pc, lineStart2pc)
                    ' The last cross line closes the outline, so it uses the outline layer and
                    ' colour and is left out of TMasterL; inner cross lines are bend lines styled
                    ' by fold direction.
                    If B = TMop.EN Then
                        lineOut1.Layer = Sheet_Metal.layerName1
                        If Sheet_Metal.Bylayer1 = False Then
                            lineOut1.ColorIndex = Sheet_Metal.acColor_JG
                            lineOut1.Linetype = "Continuous"
                        End If
                    Else
                        If direction1 = "左折" Then
                            lineOut1.Layer = Sheet_Metal.layerName2
                        End If
                        If direction1 = "右折" Then
                            lineOut1.Layer = Sheet_Metal.layerName3
                        End If
                        If Sheet_Metal.Bylayer2 = False Then
                            If direction1 = "左折" Then
                                lineOut1.ColorIndex = Sheet_Metal.acColor_PC
                            End If
                            If direction1 = "右折" Then
                                lineOut1.ColorIndex = Sheet_Metal.acColor_PC_fan
                            End If
                            If Sheet_Metal.Dash = True Then
                                lineOut1.Linetype = "ACAD_ISO03W100"
                            End If
                            If Sheet_Metal.Dash = False Then
                                lineOut1.Linetype = "Continuous"
                            End If
                        End If
                        ' Sums the lengths of the inner bend lines drawn.
                        TMasterL += lineOut1.Length
                    End If
                    acBlkTblRec.AppendEntity(lineOut1)
                    trans.AddNewlyCreatedDBObject(lineOut1, True)
                End If
                ' With NOpc, inner bends are marked by two ticks reaching inward from the top and
                ' bottom cross-line ends; PC1 is the gap from the edge and PC2 is the tick length.
                If Sheet_Metal.NOpc = True And B <> TMop.EN Then

                    Dim PC1 As Double
                    Dim PC2 As Double
                    ' If direction1 is neither fold, PC1 and PC2 keep their default 0, and both
                    ' ticks have zero length at the edge points.
                    If direction1 = "右折" Then
                        PC1 = Sheet_Metal.FDBbj
                        PC2 = Sheet_Metal.FDBlength
                    End If
                    If direction1 = "左折" Then
                        PC1 = Sheet_Metal.ZDBbj
                        PC2 = Sheet_Metal.ZDBlength
                    End If
                    Dim pTop As New Point3d(lineStart1pc.X, lineStart1pc.Y - PC1, 0)
                    Dim pBottom As New Point3d(lineStart1pc.X, lineStart1pc.Y - PC1 - PC2, 0)
                    Dim pcengTop As New Point3d(lineStart2pc.X, lineStart2pc.Y + PC1, 0)
                    Dim pcengdown As New Point3d(lineStart2pc.X, lineStart2pc.Y + PC1 + PC2, 0)
                    Dim ll1 As New Line(pTop, pBottom)
                    Dim ll2 As New Line(pcengTop, pcengdown)

                    If direction1 = "左折" Then
                        ll1.Layer = Sheet_Metal.layerName2
                    End If
                    If direction1 = "左折" Then
                        ll2.Layer = Sheet_Metal.layerName2
                    End If
                    If direction1 = "右折" Then
                        ll1.Layer = Sheet_Metal.layerName3
                    End If
                    If direction1 = "右折" Then
                        ll2.Layer = Sheet_Metal.layerName3
                    End If
                    If Sheet_Metal.Bylayer2 = False Then
                        If direction1 = "左折" Then
                            ll1.ColorIndex = Sheet_Metal.acColor_PC
                            ll2.ColorIndex = Sheet_Metal.acColor_PC
                        End If
                        If direction1 = "右折" Then
                            ll1.ColorIndex = Sheet_Metal.acColor_PC_fan
                            ll2.ColorIndex = Sheet_Metal.acColor_PC_fan
                        End If
                        ll2.Linetype = "Continuous"
                        ll1.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(ll1)
                    trans.AddNewlyCreatedDBObject(ll1, True)
                    acBlkTblRec.AppendEntity(ll2)
                    trans.AddNewlyCreatedDBObject(ll2, True)
                End If

                ' Extends both edges left by EXvalue2 from the cross-line ends and joins their
                ' ends with KPPL1.
                If CDuan1Flag = True And B = TMop.EN And Sheet_Metal.NOpc = False Then
                    Dim K1L1 As New Line(New Point3d(lineStart1pc.X, lineStart1pc.Y, 0), New Point3d(lineStart1pc.X - Sheet_Metal.EXvalue2, lineStart1pc.Y, 0))
                    Dim K2L1 As New Line(New Point3d(lineStart2pc.X, lineStart2pc.Y, 0), New Point3d(lineStart2pc.X - Sheet_Metal.EXvalue2, lineStart2pc.Y, 0))
                    K1L1.Layer = Sheet_Metal.layerName1
                    K2L1.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        K1L1.ColorIndex = Sheet_Metal.acColor_JG
                        K1L1.Linetype = "Continuous"
                        K2L1.ColorIndex = Sheet_Metal.acColor_JG
                        K2L1.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(K1L1)
                    trans.AddNewlyCreatedDBObject(K1L1, True)
                    acBlkTblRec.AppendEntity(K2L1)
                    trans.AddNewlyCreatedDBObject(K2L1, True)
                    Dim KPPL1 As New Line(K1L1.EndPoint, K2L1.EndPoint)
                    KPPL1.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        KPPL1.ColorIndex = Sheet_Metal.acColor_JG
                        KPPL1.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(KPPL1)
                    trans.AddNewlyCreatedDBObject(KPPL1, True)
                    ' Draws a line on the bend layer at the end position, running 5 units past the
                    ' top and bottom edges.
                    If Sheet_Metal.EXlineK = True Then
                        Dim K1KL2 As New Line(New Point3d(K1L1.StartPoint.X, K1L1.StartPoint.Y + 5, 0), New Point3d(K2L1.StartPoint.X, K2L1.StartPoint.Y - 5, 0))
                        K1KL2.Layer = Sheet_Metal.layerName2
                        If Sheet_Metal.Bylayer2 = False Then
                            K1KL2.ColorIndex = Sheet_Metal.acColor_JD
                            K1KL2.Linetype = "Continuous"
                        End If
                        acBlkTblRec.AppendEntity(K1KL2)
                        trans.AddNewlyCreatedDBObject(K1KL2, True)

                    End If
                    Dim p As Point3d = K1L1.EndPoint
                End If

                ' End X is the moved lineStart1.X plus Ct1 or Ct2; both edges take their X from
                ' lineStart1. End Y is the start Y minus Ylenght1, or plus Ylenght2.
                GETYend(ChuD1End, ChuD2End, lineStart1, ChuD1, ChuD2,
                        Ct1, Ct2, Ylenght1, Ylenght2, 0)
                Dim lineOut3 As Point3d = ChuD1 '长线
                Dim lineOut4 As Point3d = ChuD2
                Dim lineOut5 As Point3d = ChuD1End '短线
                Dim lineOut6 As Point3d = ChuD2End

                ' Bridges the gap the previous segment left: draws from the current top start to
                ' pNewp1. With negative NLcc the start first shifts along this slope; NLcc -1,
                ' Ylenght1 3, Llenght 30 moves it 2 right and 0.2 down.
                If K1 Then
                    If NLcc < 0 Then
                        Dim angle As Double = Math.Atan(Ylenght1 / Llenght)
                        Dim tanValue As Double = NLcc * 2 * Math.Tan(angle)
                        lineOut3 = New Point3d(ChuD1.X - NLcc * 2, ChuD1.Y + tanValue, 0)
                    End If
                    Dim lineout17 As New Line(lineOut3, pNewp1)
                    lineout17.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        lineout17.ColorIndex = Sheet_Metal.acColor_JG
                        lineout17.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(lineout17)
                    trans.AddNewlyCreatedDBObject(lineout17, True)
                    ' Cleared here; GETlineEN1 may raise it again later in this iteration for the
                    ' next segment.
                    K1 = False
                End If
                ' Bottom-edge mirror of the case above; the vertical shift has the opposite sign.
                If K2 Then
                    If NLcc < 0 Then
                        Dim angle As Double = Math.Atan(Ylenght2 / Llenght)
                        Dim tanValue As Double = NLcc * 2 * Math.Tan(angle)
                        lineOut4 = New Point3d(ChuD2.X - NLcc * 2, ChuD2.Y - tanValue, 0)
                    End If
                    Dim lineout18 As New Line(lineOut4, pNewp2)
                    lineout18.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        lineout18.ColorIndex = Sheet_Metal.acColor_JG
                        lineout18.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(lineout18)
                    trans.AddNewlyCreatedDBObject(lineout18, True)
                    K2 = False
                End If
                ' Runs after the K1/K2 checks, so flags raised here are consumed by the following
                ' segment. lineOut5 and lineOut6 are ByRef and may be shortened here.
                GETlineEN1(TMop.DTpt.Angle_max, Ylenght1, NEXTYlenght1, Llenght, CtY, ChuD1End, lineOut5, pNewp1, K1)
                GETlineEN2(TMop.DTpt.Angle_min, Ylenght2, NEXTYlenght2, Llenght, CtY, ChuD2End, lineOut6, pNewp2, K2)
                ' Follows a flat first segment. With negative previous trim, the start snaps to
                ' the stored cross-line ends where UPcc or lowerCC is negative. With positive
                ' trim, the top start slides along this top line until it is UPcc higher, and the
                ' first top line is stretched to meet it.
                If IntersectSucceeded1 = True Then
                    If NLcc < 0 Then '修边
                        If UPcc < 0 Then lineOut3 = cp1E
                        If lowerCC < 0 Then lineOut4 = cp2E
                    End If
                    If NLcc > 0 Then '倒角线
                        lineOut3 = GetNewL(New Line(lineOut3, lineOut5), UPcc)
                        If LineUL IsNot Nothing Then LineUL.EndPoint = lineOut3
                    End If
                    IntersectSucceeded1 = False
                End If

                ' Only an exactly zero Ylenght1 counts here, unlike the 0.1 tolerance used
                ' elsewhere. The starting UPcc and lowerCC insets are undone, so the first edges
                ' sit on DTpt.max and DTpt.min.
                If B = TMop.ST And Ylenght1 = 0 Then ' 第一个点不收料,底线
                    lineOut3 = New Point3d(lineOut3.X, lineOut3.Y + UPcc, 0)
                    lineOut4 = New Point3d(lineOut4.X, lineOut4.Y - lowerCC, 0) ' True底线
                    ' With negative trim, the edges end at the cross-line ends, which are saved in
                    ' cp1E/cp2E for the next segment; otherwise the end points are also moved back
                    ' out by the insets.
                    If CtY < 0 Then ' True进
                        lineOut5 = lineStart1pc
                        lineOut6 = lineStart2pc  '刚好交点
                        cp1E = lineOut5
                        cp2E = lineOut6
                    Else
                        lineOut5 = New Point3d(lineOut5.X, lineOut5.Y + UPcc, 0)
                        lineOut6 = New Point3d(lineOut6.X, lineOut6.Y - lowerCC, 0)
                    End If
                    IntersectSucceeded1 = True
                End If

                '上圆弧线
                If TMop.DTpt.Angle_max <> 90 Then
                    ' Top edge stretch; an Angle_max of exactly 90 skips it for every segment.
                    Dim lineout14 As New Line(lineOut3, lineOut5)
                    If True Then
                        lineout14.Layer = Sheet_Metal.layerName1
                        If Sheet_Metal.Bylayer1 = False Then
                            lineout14.ColorIndex = Sheet_Metal.acColor_JG
                            lineout14.Linetype = "Continuous"
                        End If
                    End If
                    acBlkTblRec.AppendEntity(lineout14)
                    trans.AddNewlyCreatedDBObject(lineout14, True)
                    ' Holds the first segment's top line when its trim is positive, so the next
                    ' segment can move its end after it was appended.
                    If IntersectSucceeded1 = True And CtY > 0 Then
                        LineUL = lineout14
                    End If

                End If
                '下圆弧线
                If TMop.DTpt.Angle_min <> 90 Then
                    ' Bottom edge stretch; an Angle_min of exactly 90 skips it.
                    Dim lineout15 As New Line(lineOut4, lineOut6)
                    If True Then
                        lineout15.Layer = Sheet_Metal.layerName1
                        If Sheet_Metal.Bylayer1 = False Then
                            lineout15.ColorIndex = Sheet_Metal.acColor_JG
                            lineout15.Linetype = "Continuous"
                        End If
                    End If
                    acBlkTblRec.AppendEntity(lineout15)
                    trans.AddNewlyCreatedDBObject(lineout15, True)
                End If


                ' Carries this trim into the next straight segment; arc segments leave NLcc
                ' unchanged.
                NLcc = CtY
            End If
            ' Runs for arcs too; an arc leaves ChuD1End and ChuD2End unchanged, so the next
            ' straight segment starts at the last straight segment's end.
            ChuD1 = ChuD1End

            ChuD2 = ChuD2End

        Next

    End Sub


    ''' <summary>
    ''' Returns the point on the line whose Y is yOffset above the start, using the slope. Start
    ''' (0,0), end (10,5), k 0.5 and yOffset 1 give (2,1). For a horizontal or vertical line, the
    ''' start point is simply raised by yOffset.
    ''' </summary>
    Public Function GetNewL(ByVal line As Line, ByVal yOffset As Double) As Point3d
        Dim startPoint As Point3d = line.StartPoint
        Dim endPoint As Point3d = line.EndPoint
        ' 直线平行于x轴
        If Math.Abs(endPoint.Y - startPoint.Y) < 0.000001 Then
            Return New Point3d(startPoint.X, startPoint.Y + yOffset, startPoint.Z)
        End If

        'vertical line
        If Math.Abs(endPoint.X - startPoint.X) < 0.000001 Then
            Return New Point3d(startPoint.X, startPoint.Y + yOffset, startPoint.Z)
        End If

        Dim k As Double = (endPoint.Y - startPoint.Y) / (endPoint.X - startPoint.X) '斜率
        Dim py As Double = startPoint.Y + yOffset
        Dim nx As Double
        Dim ny As Double
        nx = startPoint.X + (py - startPoint.Y) / k
        ny = py
        ' An infinite or NaN x falls back to the vector form, which reaches the same Y along the
        ' unit direction.
        If Double.IsInfinity(nx) Or Double.IsNaN(nx) Then
            Return GetNewStartPointByVector(line, yOffset)
        End If

        Return New Point3d(nx, ny, startPoint.Z)
    End Function

    ''' <summary>
    ''' Steps from the start along the unit direction by yOffset / direction.Y so the Y change
    ''' equals yOffset. It then forces Y exactly if rounding drifted by more than 1e-6.
    ''' </summary>
    Private Function GetNewStartPointByVector(line As Line, yOffset As Double) As Point3d
        ' 获取原线段的起点和终点
        Dim startPoint As Point3d = line.StartPoint
        Dim endPoint As Point3d = line.EndPoint

        ' 计算原线段的方向向量
        Dim direction As Vector3d = endPoint - startPoint

        ' 单位化方向向量
        direction = direction.GetNormal()

        ' 计算新轴上的偏移量
        Dim offset = yOffset / direction.Y

        ' 计算新起点坐标
        Dim newStartPoint As Point3d = startPoint + direction * offset

        ' 如果计算精度异常，校正y坐标
        If Math.Abs(newStartPoint.Y - startPoint.Y - yOffset) > 0.000001 Then
            newStartPoint = New Point3d(newStartPoint.X, startPoint.Y + yOffset, newStartPoint.Z)
        End If

        Return newStartPoint
    End Function


    ''' <summary>
    ''' Splits the trim ENcc onto the edge ends. A sloped edge (abs over 0.1) gets +ENcc, and a flat
    ''' edge followed by a sloped one gets -ENcc. Flat after flat leaves Ct as passed, which is 0
    ''' from left, and values of exactly 0.1 match no branch. A sloped edge's start moves to
    ''' PClineStart.X minus STcc and keeps its Y.
    ''' </summary>
    Public Function GETYstart(ByVal Ylenght1 As Double, ByVal NEXTYlenght1 As Double, ByVal Ylenght2 As Double,
                               ByVal NEXTYlenght2 As Double, STcc As Double, ENcc As Double,
                               ByRef Ct1 As Double, ByRef Ct2 As Double, ByRef lineStart1 As Point3d,
                               ByRef lineStart2 As Point3d, PClineStart As Point3d, next_bulge As Double)
        '判断起点左右线收料
        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) < 0.1 Then
            Ct1 = ENcc
        End If
        If Math.Abs(Ylenght1) < 0.1 And Math.Abs(NEXTYlenght1) > 0.1 Then
            Ct1 = -ENcc
        End If
        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) > 0.1 Then
            Ct1 = ENcc
        End If

        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) < 0.1 Then
            Ct2 = ENcc
        End If
        If Math.Abs(Ylenght2) < 0.1 And Math.Abs(NEXTYlenght2) > 0.1 Then
            Ct2 = -ENcc
        End If
        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) > 0.1 Then
            Ct2 = ENcc
        End If

        '偏移段线
        If Math.Abs(Ylenght1) > 0.1 Then
            lineStart1 = New Point3d(PClineStart.X - STcc, lineStart1.Y, 0)
        End If
        If Math.Abs(Ylenght2) > 0.1 Then
            lineStart2 = New Point3d(PClineStart.X - STcc, lineStart2.Y, 0)
        End If
    End Function

    ''' <summary>
    ''' A non-zero next_bulge drops the trim for a flat edge; left passes 0, so Ct1 and Ct2 apply
    ''' unchanged.
    ''' </summary>
    Public Function GETYend(ByRef lineEnd1 As Point3d, ByRef lineEnd2 As Point3d, PClineStart As Point3d,
                             lineStart1 As Point3d, lineStart2 As Point3d, ByVal Ct1 As Double, ByVal Ct2 As Double,
                             ByVal Ylenght1 As Double, ByVal Ylenght2 As Double, ByVal next_bulge As Double)
        Dim Ct1t As Double, Ct2t As Double
        Ct1t = Ct1
        Ct2t = Ct2
        If next_bulge <> 0 And Math.Abs(Ylenght1) < 0.1 Then
            Ct1t = 0
        End If
        If next_bulge <> 0 And Math.Abs(Ylenght2) < 0.1 Then
            Ct2t = 0
        End If
        lineEnd1 = New Point3d(PClineStart.X + Ct1t, lineStart1.Y - Ylenght1, 0)
        lineEnd2 = New Point3d(PClineStart.X + Ct2t, lineStart2.Y + Ylenght2, 0)
    End Function

    ''' <summary>
    ''' Marks a top-edge gap only when this and the next step are both sloped and Angel is not 90.
    ''' With negative ENcc, the end moves left and up; ENcc -1, Ylenght1 3, length 30 gives X-2,
    ''' Y+0.2. Pend1 saves the point and KKK1 is set; nothing here clears KKK1.
    ''' </summary>
    Public Function GETlineEN1(ByVal Angel As Double, ByVal Ylenght1 As Double, ByVal NEXTYlenght1 As Double, ByVal length As Double, ByVal ENcc As Double, lineEnd1 As Point3d, ByRef lineEn1 As Point3d, ByRef Pend1 As Point3d, ByRef KKK1 As Boolean)
        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) > 0.1 And Angel <> 90 Then
            If ENcc < 0 Then
                Dim angle As Double = Math.Atan(Ylenght1 / length)
                Dim tanValue As Double = ENcc * 2 * Math.Tan(angle)
                lineEn1 = New Point3d(lineEnd1.X + ENcc * 2, lineEnd1.Y - tanValue, 0)
            End If
            Pend1 = lineEn1
            KKK1 = True
        End If
    End Function
    ''' <summary>
    ''' Bottom-edge mirror of GETlineEN1: the vertical shift is Y + tanValue, which is downward for
    ''' negative ENcc.
    ''' </summary>
    Public Function GETlineEN2(ByVal Angel As Double, ByVal Ylenght2 As Double, ByVal NEXTYlenght2 As Double, ByVal length As Double, ByVal ENcc As Double, lineEnd2 As Point3d, ByRef lineEn2 As Point3d, ByRef Pend2 As Point3d, ByRef KKK2 As Boolean)
        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) > 0.1 And Angel <> 90 Then
            If ENcc < 0 Then
                Dim angle As Double = Math.Atan(Ylenght2 / length)
                Dim tanValue As Double = ENcc * 2 * Math.Tan(angle)
                lineEn2 = New Point3d(lineEnd2.X + ENcc * 2, lineEnd2.Y + tanValue, 0)
            End If
            Pend2 = lineEn2
            KKK2 = True
        End If
    End Function

    ''' <summary>
    ''' Cross-line end shift equal to ENcc times the slope, that is ENcc·Y/length. Sloped then flat
    ''' gives PCup = -ENcc·Ylenght1/length, so ENcc -2, 3, 30 gives 0.2; flat then sloped uses the
    ''' next segment and gives the negative. The top uses Angle_max and the bottom uses Angle_min.
    ''' </summary>
    Public Function GETpcbuzheng(poly As TMop, ByVal Ylenght1 As Double, ByVal Ylenght2 As Double, ByVal NEXTYlenght1 As Double,
                             ByVal NEXTYlenght2 As Double, length As Double, nextlenght As Double, ByRef PCup As Double,
                             ByRef PClo As Double, ByVal ENcc As Double)
        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) < 0.1 And ENcc < 0 And poly.DTpt.Angle_max <> 90 Then
            Dim angle As Double = Math.Atan(Ylenght1 / length)
            Dim tanValue As Double = ENcc * Math.Tan(angle)
            PCup = -tanValue
        End If
        If Math.Abs(Ylenght1) < 0.1 And Math.Abs(NEXTYlenght1) > 0.1 And ENcc < 0 And poly.DTpt.Angle_max <> 90 Then
            Dim angle As Double = Math.Atan(NEXTYlenght1 / nextlenght)
            Dim tanValue As Double = ENcc * Math.Tan(angle)
            PCup = tanValue
        End If
        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) < 0.1 And ENcc < 0 And poly.DTpt.Angle_min <> 90 Then
            Dim angle As Double = Math.Atan(Ylenght2 / length)
            Dim tanValue As Double = ENcc * Math.Tan(angle)
            PClo = -tanValue
        End If
        If Math.Abs(Ylenght2) < 0.1 And Math.Abs(NEXTYlenght2) > 0.1 And ENcc < 0 And poly.DTpt.Angle_min <> 90 Then
            Dim angle As Double = Math.Atan(NEXTYlenght2 / nextlenght)
            Dim tanValue As Double = ENcc * Math.Tan(angle)
            PClo = tanValue
        End If
    End Function
    ''' <summary>
    ''' Divides a coordinate difference by the tangent of the edge angle in degrees; Ylenght1
    ''' follows the _min settings and Ylenght2 the _max ones. AngleDT picks the difference: 1 is
    ''' start Y minus end Y, 2 is the reverse, 3 is end X minus start X, 4 is the reverse. Y 10 to 0
    ''' at 45 in mode 1 gives 10; other modes leave the value as passed.
    ''' </summary>
    Public Function GETYlenght(ST As Point3d, EN As Point3d, poly As TMop, ByRef Ylenght1 As Double,
                               ByRef Ylenght2 As Double)
        Dim x As Double = poly.DTpt.Angle_min * (Math.PI / 180)
        Dim y As Double = poly.DTpt.Angle_max * (Math.PI / 180)

        If poly.DTpt.AngleDT_min = 1 Then '后高(A1)
            Ylenght1 = (ST.Y - EN.Y) / Math.Tan(x)
        End If
        If poly.DTpt.AngleDT_max = 1 Then '后高(A2)
            Ylenght2 = (ST.Y - EN.Y) / Math.Tan(y)
        End If

        '判断左右尺寸  
        If poly.DTpt.AngleDT_min = 2 Then '前高(A1)
            Ylenght1 = (EN.Y - ST.Y) / Math.Tan(x)
        End If
        If poly.DTpt.AngleDT_max = 2 Then '前高(A2)
            Ylenght2 = (EN.Y - ST.Y) / Math.Tan(y)

        End If
        If poly.DTpt.AngleDT_min = 3 Then '前底(A1)
            Ylenght1 = (EN.X - ST.X) / Math.Tan(x)
        End If
        If poly.DTpt.AngleDT_max = 3 Then '前底(A2)
            Ylenght2 = (EN.X - ST.X) / Math.Tan(y)
        End If
        If poly.DTpt.AngleDT_min = 4 Then '后底(A1)
            Ylenght1 = (ST.X - EN.X) / Math.Tan(x)
        End If
        If poly.DTpt.AngleDT_max = 4 Then '后底(A2)
            Ylenght2 = (ST.X - EN.X) / Math.Tan(y)
        End If
    End Function

End Class
