' Measures an unfolded length along a sheet-metal profile, writes area and groove-length labels
' into model space, spreads label text points apart so they don't crowd or cross, and reads frame
' names from an XML file. Getfirst_AA walks the red polyline of a PolyPT segment by segment,
' adding up correction terms until it reaches the extreme vertex picked by AngleDT.
' AdjustLinePoints repeatedly checks every pair of label items and resolves each clash, first by
' rotating text points about their leader anchors and then by lengthening leaders. Both strategies
' change the caller's list in place, test each trial with IsPositionValid against the whole list,
' and restore the old point when no trial is accepted. GETarea and GETALLarea each add two yellow
' MText objects in one transaction on the active document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports obmelia.PrileNor
Partial Public Class Sheet_Metal

#Disable Warning BC42105 ' 函数没有使值返回到调用代码
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
    ''' <summary>
    ''' Returns poly.Lenght adjusted by the corrections gathered from vertex 1 up to the first
    ''' segment end that lies on the extreme chosen by AngleDT. If no segment end reaches that
    ''' extreme, the length comes back unchanged.
    ''' </summary>
    Public Function Getfirst_AA(ByVal poly As PolyPT, ByVal Deepen As List(Of Line)) As Double
        Dim prevCC As Double
        Dim TX As String
        Dim dend_A As Double
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
        ' All four extremes start at vertex 0. The strict comparisons below keep the first vertex
        ' found when several share the same extreme coordinate.
        Dim rightPT As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim leftPT As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim upPT As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim downPT As Point3d = poly.Poly_red.GetPoint3dAt(0)
        For i As Integer = 0 To poly.Poly_red.NumberOfVertices - 1
            Dim pt As Point3d = poly.Poly_red.GetPoint3dAt(i)
            If pt.X > rightPT.X Then
                rightPT = pt
            End If
            If pt.X < leftPT.X Then
                leftPT = pt
            End If
            If pt.Y > upPT.Y Then
                upPT = pt
            End If
            If pt.Y < downPT.Y Then
                downPT = pt
            End If
        Next
        ' Ylenght collects the negated YfrontAdd values and Ylenght_A collects the YfrontJD
        ' values. Both start at zero and are combined only when the loop returns.
        Dim Ylenght As Double = 0
        Dim Ylenght_A As Double = 0
        Dim pl As Polyline = poly.Poly_red
        Dim St, thicklenght As Double
        Dim TD As Integer = 0
        ' Each pass handles the segment from vertex i to vertex i+1, so the last pass is segment
        ' NumberOfVertices-2.
        For i As Integer = 0 To pl.NumberOfVertices - 2
            Dim ptS As Point3d = pl.GetPoint3dAt(i)
            Dim ptOM As Point3d = pl.GetPoint3dAt(i + 1)
            Dim OMbulge As Double = pl.GetBulgeAt(i)
            ' St holds the bulge of the next segment. On the last segment it is not read again and
            ' keeps the previous segment's value, which starts at 0.
            If i < pl.NumberOfVertices - 2 Then
                St = pl.GetBulgeAt(i + 1)
            End If
            If OMbulge = 0 Then  '判断此数值是否为0，如为直线段
                Dim lenght As Double = New Autodesk.AutoCAD.DatabaseServices.Line(ptS, ptOM).Length '线长拿来干嗎????后面没用到
                Dim angle As Double = 0
                Dim TZ As String = "无"
                ' direction needs a third vertex. When no segment follows, angle stays 0 and TZ
                ' keeps "无".
                If i + 1 <= pl.NumberOfVertices - 2 Then
                    '方向标记也有应该是方向：
                    direction(ptS, ptOM, pl.GetPoint3dAt(i + 2), angle, TZ)
                End If
                Dim cc As Double = 0
                ' A straight next segment takes cc from GETcc with TD reset to 0. An arc next
                ' segment derives cc from an offset copy of the red polyline in the Else branch.
                If St = 0 Then
                    TD = 0
                    GETcc(TZ, angle, cc, poly.Thickness, poly.RMthickness, Deepen, ptOM, poly.Poly_white.GetPoint3dAt(i + 1), TD)
                Else
                    '弧线线弓绘制
                    Dim ARCphSTART_red As Autodesk.AutoCAD.Geometry.CircularArc2d = poly.Poly_red.GetArcSegment2dAt(i + 1)
                    Dim ARCphSTART_white As Autodesk.AutoCAD.Geometry.CircularArc2d = poly.Poly_white.GetArcSegment2dAt(i + 1)
                    Dim T_1 As Boolean = False
                    ' T_1 marks the next arc as the inner one when the red arc's radius at segment
                    ' i+1 is smaller than the white arc's.
                    If ARCphSTART_red.Radius < ARCphSTART_white.Radius Then
                        T_1 = True
                    End If
                    Dim offsetCurves As DBObjectCollection
                    Dim plOFFSET As Polyline
                    ' The offset distance depends on NOpc, M201, M304 and the arc side. For
                    ' example, Thickness 1.2 and RMthickness 0.4 give an offset of -0.8 for the
                    ' (Thickness-RMthickness) cases and -0.4 for the RMthickness cases.
                    If NOpc = False Then '不是请选择第一个边时
                        If T_1 = True Then '内弧
                            If M201 Then
                                offsetCurves = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                            If M304 Then
                                offsetCurves = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        Else  '外弧
                            If M201 Then
                                offsetCurves = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                            End If
                            If M304 Then
                                offsetCurves = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                            End If
                        End If
                    Else '请选择第一个边时
                        If T_1 = True Then '内弧
                            offsetCurves = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - poly.RMthickness))
                        Else  '外弧
                            offsetCurves = poly.Poly_red.GetOffsetCurves(-poly.RMthickness)
                        End If
                    End If
                    ' Only the first curve GetOffsetCurves returns is used.
                    If offsetCurves.Count > 0 Then
                        plOFFSET = TryCast(offsetCurves(0), Polyline)
                    End If
                    ' These reads assume the offset polyline keeps the original vertex numbering,
                    ' so vertex i+1 on the offset lies opposite ptOM.
                    Dim ARCph_OFFSET As Autodesk.AutoCAD.Geometry.CircularArc2d = plOFFSET.GetArcSegment2dAt(i + 1)
                    Dim PtS_OFFSET As Point3d = plOFFSET.GetPoint3dAt(i + 1)
                    Dim PtEd_OFFSET As Point3d = plOFFSET.GetPoint3dAt(i + 2)
                    DisposeCurves(offsetCurves)
                    Dim startangle As Double = Math.Atan2(PtS_OFFSET.Y - ARCph_OFFSET.Center.Y, PtS_OFFSET.X - ARCph_OFFSET.Center.X)
                    Dim endangle As Double = Math.Atan2(PtEd_OFFSET.Y - ARCph_OFFSET.Center.Y, PtEd_OFFSET.X - ARCph_OFFSET.Center.X)
                    If i < poly.Poly_red.NumberOfVertices - 2 Then
                        ' LD is the straight distance from the bend vertex ptOM to its offset
                        ' counterpart. direction then writes the angle between the segment and
                        ' that link into thicklenght.
                        Dim LD As Double = New Autodesk.AutoCAD.DatabaseServices.Line(ptOM, PtS_OFFSET).Length
                        '弧线切线角度算法
                        direction(ptS, ptOM, PtS_OFFSET, thicklenght, TX)
                        ' cc is the part of LD along the segment, signed by the angle in degrees.
                        ' With LD 0.8 and an angle of 60, cc = 0.8·sin 30° = 0.4. An angle of 120
                        ' gives -0.4, and exactly 90 leaves cc at 0.
                        If thicklenght < 90 Then
                            cc = LD * Math.Sin((90 - thicklenght) * Math.PI / 180)
                        End If
                        If thicklenght > 90 Then
                            cc = -(LD * Math.Sin((thicklenght - 90) * Math.PI / 180))
                        End If
                    End If
                End If
                Dim YfrontAdd, YfrontJD, YendAdd, YendJD As Double
                YfrontAdd = 0
                YfrontJD = 0
                YendAdd = 0
                YendJD = 0
                '前应该是前面直线段的终点角度
                GETYlenght_A(ptS, ptOM, poly, YfrontAdd, YfrontJD, cc, prevCC)
                If i < pl.NumberOfVertices - 2 Then
                    Dim ptOM_1 As Point3d = pl.GetPoint3dAt(i + 2)
                    '后面的直线段的起点角度
                    GETYlenght(ptOM, ptOM_1, poly, YendAdd, YendJD)
                    Dim lenght_A As Double = New Autodesk.AutoCAD.DatabaseServices.Line(ptOM, ptOM_1).Length
                End If
                Ylenght -= YfrontAdd
                Ylenght_A += YfrontJD
                ' prevCC changes only on straight segments, so an arc segment in between does not
                ' reset it.
                prevCC = cc
            Else  '弧的值不为0
                ' An arc segment skips the cc work and passes its end points straight to
                ' GETYlenght.
                Dim YfrontAdd, YfrontJD As Double
                GETYlenght(ptS, ptOM, poly, YfrontAdd, YfrontJD)
                Ylenght -= YfrontAdd
                Ylenght_A += YfrontJD
            End If
            ' AngleDT 1 to 4 picks the topmost, bottommost, leftmost or rightmost vertex. Exact
            ' equality works because ptOM and the extremes are read from the same vertex data.
            ' With Lenght 100, Ylenght -3 and Ylenght_A 2, the result is 100 - (-3 - 2) = 105.
            If poly.AngleDT = 1 And ptOM.Y = upPT.Y Then
                dend_A = poly.Lenght - (Ylenght - Ylenght_A)
                Return dend_A
            ElseIf poly.AngleDT = 2 And ptOM.Y = downPT.Y Then
                dend_A = poly.Lenght - (Ylenght - Ylenght_A)
                Return dend_A
            ElseIf poly.AngleDT = 3 And ptOM.X = leftPT.X Then
                dend_A = poly.Lenght - (Ylenght - Ylenght_A)
                Return dend_A
            ElseIf poly.AngleDT = 4 And ptOM.X = rightPT.X Then
                dend_A = poly.Lenght - (Ylenght - Ylenght_A)
                Return dend_A
            End If
        Next
        ' Reached when AngleDT is not 1 to 4, or when the extreme is only at vertex 0, which is
        ' never a segment end here.
        dend_A = poly.Lenght

        Return dend_A
    End Function
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
#Enable Warning BC42105 ' 函数没有使值返回到调用代码
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
#Enable Warning BC42105 ' 函数没有使值返回到调用代码
#Enable Warning BC42105 ' 函数没有使值返回到调用代码
#Enable Warning BC42105 ' 函数没有使值返回到调用代码
    ''' <summary>
    ''' Adds an area label at PT and a groove-length label 2·W below it, both centred, W high and
    ''' colour index 2.
    ''' </summary>
    Public Sub GETarea(ByVal TXvalue As Double, ByVal PT As Point3d, W As Double, count As Double, PCl As Double)
        Dim doc As Document = DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' A count of exactly 1 prints the plain single values.
            If count = 1 Then
                Dim mt As New MText
                mt.Location = PT
                mt.TextHeight = W
                mt.Contents = "展开面积=" & TXvalue & "平方米"
                mt.Attachment = AttachmentPoint.MiddleCenter
                mt.ColorIndex = 2
                btr.AppendEntity(mt)
                tr.AddNewlyCreatedDBObject(mt, True)
                Dim mt2 As New MText
                ' The second label sits two text heights lower. With PT.Y 100 and W 5, it lands at
                ' Y 90.
                mt2.Location = New Point3d(PT.X, PT.Y - W * 2, 0)
                mt2.TextHeight = W
                mt2.Contents = "刨槽米数=" & PCl & "米"
                mt2.Attachment = AttachmentPoint.MiddleCenter
                mt2.ColorIndex = 2
                btr.AppendEntity(mt2)
                tr.AddNewlyCreatedDBObject(mt2, True)
            End If
            ' Any count above 1, fractional ones included, prints the per-piece value and its
            ' product. TXvalue 0.5 with count 3 shows "0.5 *数量3=1.5". A count below 1 adds no
            ' text, but the transaction still commits.
            If count > 1 Then
                Dim mt As New MText
                mt.Location = PT
                mt.TextHeight = W
                mt.Contents = "单件展开面积=" & TXvalue & " *数量" & count & "=" & TXvalue * count & "平方米"
                mt.Attachment = AttachmentPoint.MiddleCenter
                mt.ColorIndex = 2
                btr.AppendEntity(mt)
                tr.AddNewlyCreatedDBObject(mt, True)
                Dim mt2 As New MText
                mt2.Location = New Point3d(PT.X, PT.Y - W * 2, 0)
                mt2.TextHeight = W
                mt2.Contents = "单件刨槽米数=" & PCl & " *数量" & count & "=" & PCl * count & "米"
                mt2.Attachment = AttachmentPoint.MiddleCenter
                mt2.ColorIndex = 2
                btr.AppendEntity(mt2)
                tr.AddNewlyCreatedDBObject(mt2, True)
            End If
            ' Without Commit, disposing the transaction at End Using would discard the new MText
            ' objects.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Writes the grand-total area and groove-length labels, always both, with the same layout as
    ''' GETarea.
    ''' </summary>
    Public Sub GETALLarea(ByVal TXvalue As Double, ByVal PT As Point3d, W As Double, PCl As Double)
        Dim doc As Document = DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim mt As New MText
            mt.Location = PT
            mt.TextHeight = W
            mt.Contents = "总展开面积=" & TXvalue & "平方米"
            mt.Attachment = AttachmentPoint.MiddleCenter
            mt.ColorIndex = 2
            btr.AppendEntity(mt)
            tr.AddNewlyCreatedDBObject(mt, True)
            Dim mt2 As New MText
            mt2.Location = New Point3d(PT.X, PT.Y - W * 2, 0)
            mt2.TextHeight = W
            mt2.Contents = "总刨槽米数=" & PCl & "米"
            mt2.Attachment = AttachmentPoint.MiddleCenter
            mt2.ColorIndex = 2
            btr.AppendEntity(mt2)
            tr.AddNewlyCreatedDBObject(mt2, True)
            tr.Commit()
        End Using
    End Sub
    Public Shared Function GETCp(ByVal line1 As Line, ByVal line2 As Line) As Point3d
        ' Returns the foot of the perpendicular from line1's midpoint to the infinite line through
        ' line2. For example, line1 (0,0)-(2,2) and line2 (0,0)-(4,0) give (1,0).
        Dim line1Center As New Point3d((line1.StartPoint.X + line1.EndPoint.X) / 2, (line1.StartPoint.Y + line1.EndPoint.Y) / 2, (line1.StartPoint.Z + line1.EndPoint.Z) / 2)
        ' 获取第一条线的方向向量
        Dim direction1 As Vector3d = line1.EndPoint - line1.StartPoint
        ' 获取第二条线的方向向量
        Dim direction2 As Vector3d = line2.EndPoint - line2.StartPoint
        ' The foot is not limited to line2's extent and can lie beyond either end.
        Dim footPoint As Point3d = GetFootPoint(line1Center, line2.StartPoint, direction2)
        Return footPoint
    End Function
    ''' <summary>
    ''' Projects point onto the line through linePoint along direction using t = (point-linePoint)·d
    ''' / d·d. Point (5,3), linePoint (0,0) and d (2,0) give t 2.5 and the result (5,0). A
    ''' zero-length direction raises ArgumentException.
    ''' </summary>
    Private Shared Function GetFootPoint(ByVal point As Point3d, ByVal linePoint As Point3d, ByVal direction As Vector3d) As Point3d
        ' 计算偏移向量
        Dim offsetVector As Vector3d = point - linePoint
        ' 计算方向向量的点积
        Dim dp As Double = direction.DotProduct(direction)
        ' 检查方向向量是否为零向量
        If dp < Double.Epsilon Then
            Throw New ArgumentException("方向向量长度为零")
        End If
        ' 计算点到直线上的最近点的t值
        Dim t As Double = offsetVector.DotProduct(direction) / dp
        ' 计算最近点的坐标
        Dim nearestPoint As New Point3d(linePoint.X + direction.X * t, linePoint.Y + direction.Y * t, linePoint.Z + direction.Z * t)
        Return nearestPoint
    End Function
    Public Function GETAngle(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        Dim xDiff As Double = pt2.X - pt1.X
        Dim yDiff As Double = pt2.Y - pt1.Y
        ' Atan2 gives -180 to 180 degrees measured from pt1 to pt2. (0,0)→(0,1) gives 90 and
        ' (0,0)→(-1,0) gives 180.
        Dim angle As Double = Math.Atan2(yDiff, xDiff)
        Return angle * (180.0 / Math.PI)
    End Function
#Disable Warning BC42105 ' 函数没有使值返回到调用代码
    ''' <summary>
    ''' Sweeps over every pair of label items until one full sweep finds no clash, with at most 500
    ''' sweeps. Rotation steps are 5° up to 45°, and the leader stretch factor is 1.2.
    ''' </summary>
    Public Function AdjustLinePoints(ByRef textANDline As List(Of textANDline), ByVal minD As Double)
        '定义优先旋转的角值,增加2d值
        Dim RP As Double = 5
        Dim MAX_RP As Double = 45
        Dim EXlength As Double = 1.2
        Dim MAX_ITERATIONS As Integer = 500
        Dim iteration As Integer = 0
        Dim hasChanges As Boolean = True

        ' Any clash found in a sweep forces one more sweep, even when it was resolved. A clash
        ' that cannot be resolved keeps the loop going until the limit.
        While hasChanges AndAlso iteration < MAX_ITERATIONS
            iteration += 1
            hasChanges = False

            ' 检查每个点与后续所有点的距离
            For i As Integer = 0 To textANDline.Count - 2
                For j As Integer = i + 1 To textANDline.Count - 1
                    ' The items are read again for each pair because an earlier fix in the same
                    ' sweep may already have moved them.
                    Dim currentItem = textANDline.Item(i)
                    Dim otherItem = textANDline.Item(j)

                    ' 1. 检查文字点距离
                    Dim distance As Double = PointDistance2D(currentItem.textPT, otherItem.textPT)
                    Dim textInLine As Boolean = LinesIntersect(currentItem.textPT, currentItem.linePT, otherItem.textPT, otherItem.linePT)

                    ' A pair clashes when its text points are closer than minD or its two leaders
                    ' cross.
                    If distance < minD OrElse textInLine Then
                        hasChanges = True

                        ' 尝试多种冲突解决策略
                        ' 策略1: 尝试旋转调整（复杂布局）
                        ' 策略2: 如果旋转无效，尝试引线延长
                        If Not ResolveConflictWithRotation(textANDline, i, j, minD, RP, MAX_RP) Then

                            ' Extension is tried only when every rotation attempt fails.
                            ResolveConflictWithExtension(textANDline, i, j, minD, EXlength)
                        End If

                    End If
                Next
            Next
        End While

    End Function
    ' 尝试优化TextPoint位置，避免与其他元素重叠
    Private Function ResolveConflictWithRotation(ByRef items As List(Of textANDline), ByVal indexA As Integer, ByVal indexB As Integer, ByVal minD As Double, ByVal RP As Double, ByVal MAX_RP As Double) As Boolean
        ' 优先尝试只移动其中一个TextPoint
        If AdjustTextPointWithRotation(items, indexA, minD, RP, MAX_RP) Then
            Return True
        End If

        ' Reached only when rotating item A alone found no valid spot. Trying both together comes
        ' last.
        If AdjustTextPointWithRotation(items, indexB, minD, RP, MAX_RP) Then
            Return True
        End If

        ' 如果单只移动一个点不行，再尝试同时移动两个点
        Return AdjustBothTextPointsWithRotation(items, indexA, indexB, minD, RP, MAX_RP)
    End Function
    ''' <summary>
    ''' Lengthens leaders in the same order as rotation: A alone, then B alone, then both.
    ''' </summary>
    Private Function ResolveConflictWithExtension(ByRef items As List(Of textANDline), ByVal indexA As Integer, ByVal indexB As Integer, ByVal minD As Double, ByVal EXlength As Double) As Boolean
        ' 优先尝试只移动其中一个TextPoint
        If ExtendTextPoint(items, indexA, minD, EXlength) Then
            Return True
        End If

        If ExtendTextPoint(items, indexB, minD, EXlength) Then
            Return True
        End If

        ' 如果单只移动一个点不行，再尝试同时移动两个点
        Return ExtendBothTextPoints(items, indexA, indexB, minD, EXlength)
    End Function
    ' 尝试调整单个TextPoint位置
    Private Function AdjustTextPointWithRotation(ByRef items As List(Of textANDline), ByVal indexToAdjust As Integer,
                                                          ByVal minD As Double, ByVal RP As Double, ByVal MAX_RP As Double) As Boolean
        ' 获取当前项和其他项
        Dim currentItem = items.Item(indexToAdjust)
        ' The leader runs from the anchor linePT to the text point. Rotating about the anchor
        ' keeps the leader's length.
        Dim lineStart As Point3d = currentItem.linePT
        Dim lineEnd As Point3d = currentItem.textPT

        Dim originalDistance As Double = PointDistance2D(lineStart, lineEnd)

        ' 尝试不同角度旋转
        For angle As Double = RP To MAX_RP Step RP
            ' Candidates come in the order +5, -5, +10, -10 … +45, -45, which is 18 positions. The
            ' first one that passes is kept.
            For Each direction As Double In {angle, -angle} ' 尝试顺时针和逆时针
                ' 绕 lineStart 旋转 lineEnd
                Dim newPos As Point3d = RotatePoint(lineEnd, lineStart, direction)

                ' 创建新的坐标点
                currentItem.textPT = newPos
                ' The trial point is written into the list so IsPositionValid sees it among all
                ' the other items.
                items.Item(indexToAdjust) = currentItem

                ' 检查新位置是否有效
                If IsPositionValid(items, indexToAdjust, minD) Then
                    Return True
                End If
            Next
        Next

        ' 如果旋转不成功，恢复原位置
        currentItem.textPT = lineEnd
        ' Every trial failed, so the original text point is put back and the list is left as it
        ' was.
        items.Item(indexToAdjust) = currentItem
        Return False
    End Function
    ' 尝试同时调整两个TextPoint以解决冲突
    Private Function AdjustBothTextPointsWithRotation(ByRef items As List(Of textANDline), ByVal indexA As Integer, ByVal indexB As Integer,
                                                               ByVal minD As Double, ByVal RP As Double, ByVal MAX_RP As Double) As Boolean
        ' 复制原始数据用于恢复
        Dim itemA = items(indexA)
        ' The starting points are saved so both items can be restored if no combination passes.
        Dim itemB = items(indexB)
        Dim lineStartA As Point3d = itemA.linePT
        Dim lineStartB As Point3d = itemB.linePT
        Dim lineEndA As Point3d = itemA.textPT
        Dim lineEndB As Point3d = itemB.textPT

        ' 尝试不同角度组合
        For angleA As Double = RP To MAX_RP Step RP * 2
            ' Stepping by 2·RP gives 5, 15, 25, 35 and 45. With both signs that is 10 angles per
            ' item and 100 combinations.
            For Each directionA As Double In {angleA, -angleA}

                ' 绕 lineStartA 旋转 lineEndA
                Dim newPosA As Point3d = RotatePoint(lineEndA, lineStartA, directionA)

                For angleB As Double = RP To MAX_RP Step RP * 2
                    For Each directionB As Double In {angleB, -angleB}

                        ' 绕 lineStartB 旋转 lineEndB
                        Dim newPosB As Point3d = RotatePoint(lineEndB, lineStartB, directionB)

                        ' 创建新的坐标点
                        itemA.textPT = newPosA
                        itemB.textPT = newPosB
                        items(indexA) = itemA
                        items(indexB) = itemB

                        ' 检查新位置是否有效
                        If IsPositionValid(items, indexA, minD) AndAlso IsPositionValid(items, indexB, minD) AndAlso Not LinesIntersect(newPosA, itemA.linePT, newPosB, itemB.linePT) Then
                            ' The pair is accepted only when each item passes against the whole
                            ' list and the two leaders do not cross. Both new points then stay in
                            ' the list.
                            Return True
                        End If
                    Next
                Next
            Next
        Next

        ' 恢复原位置
        itemA.textPT = lineEndA
        itemB.textPT = lineEndB
        items(indexA) = itemA
        items(indexB) = itemB
        Return False
    End Function
    ' 尝试延长单个TextPoint的引线
    Private Function ExtendTextPoint(ByRef items As List(Of textANDline), ByVal indexToExtend As Integer, ByVal minD As Double, ByVal EXlength As Double) As Boolean
        ' 获取当前项
        Dim currentItem = items.Item(indexToExtend)
        Dim lineStart As Point3d = currentItem.linePT
        Dim lineEnd As Point3d = currentItem.textPT
        ' The vector is flat (Z 0), and the new point takes its Z from the anchor.
        Dim direction As Vector3d = New Vector3d(lineEnd.X - lineStart.X, lineEnd.Y - lineStart.Y, 0)

        ' 创建新的坐标点
        Dim newPos As Point3d = New Point3d(
        lineStart.X + direction.X * EXlength,
        lineStart.Y + direction.Y * EXlength,
        lineStart.Z)
        ' The leader grows by a factor of 1.2 and is put back if the new position is not valid. A
        ' leader of 10 becomes 12.
        currentItem.textPT = newPos
        items.Item(indexToExtend) = currentItem

        ' 检查新位置是否有效
        If IsPositionValid(items, indexToExtend, minD) Then
            Return True
        End If
        ' The new point failed the check, so the text point is put back.
        currentItem.textPT = lineEnd
        items.Item(indexToExtend) = currentItem
        Return False
    End Function
    ' 尝试同时延长两个TextPoint的引线以解决冲突
    Private Function ExtendBothTextPoints(ByRef items As List(Of textANDline), ByVal indexA As Integer, ByVal indexB As Integer, ByVal minD As Double, ByVal EXlength As Double) As Boolean
        ' Both calls run before the results are combined, so both leaders are always tried,
        ' even when the first one fails.
        Dim resultA = ExtendTextPoint(items, indexA, minD, EXlength)
        Dim resultB = ExtendTextPoint(items, indexB, minD, EXlength)
        ' When only one of the two extensions passes, that one keeps its longer leader even though
        ' False is returned. Later sweeps can stretch a leader again, so 10 becomes 12 and then
        ' 14.4.
        Return resultA AndAlso resultB AndAlso Not LinesIntersect(items(indexA).textPT, items(indexA).linePT, items(indexB).textPT, items(indexB).linePT)

    End Function
    ' 检查当前TextPoint位置是否与其他所有对象无冲突
    Private Function IsPositionValid(ByVal items As List(Of textANDline), ByVal currentIndex As Integer, ByVal minD As Double) As Boolean
        ' Checks the item at currentIndex against every other item in the list. With fewer than
        ' two items it returns True.
        Dim currentItem As textANDline = items.Item(currentIndex)
        Dim textPt As Point3d = currentItem.textPT
        ' Stops at the first other item whose text point is too close or whose leader crosses this
        ' one.
        For j As Integer = 0 To items.Count - 1
            If j <> currentIndex Then
                ' 检查TextPoint之间的距离
                If PointDistance2D(textPt, items.Item(j).textPT) < minD Then
                    Return False
                End If

                ' 检查线段之间的交叉
                If LinesIntersect(textPt, currentItem.linePT, items.Item(j).textPT, items.Item(j).linePT) Then
                    Return False
                End If

            End If
        Next

        Return True
    End Function

    ' 计算二维距离
    Private Function PointDistance2D(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        ' Ignores Z, so labels at different elevations are compared as if flat.
        Return Math.Sqrt(Math.Pow(pt1.X - pt2.X, 2) + Math.Pow(pt1.Y - pt2.Y, 2))
    End Function
    ' 旋转坐标点
    Private Function RotatePoint(ByVal point As Point3d, ByVal center As Point3d, ByVal angleDegrees As Double) As Point3d
        ' Positive angles turn counterclockwise about center and Z is kept. For example, (1,0)
        ' turned 90° about the origin gives about (0,1).
        Dim angleRadians As Double = angleDegrees * Math.PI / 180.0
        Dim dx As Double = point.X - center.X
        Dim dy As Double = point.Y - center.Y
        Dim xNew As Double = center.X + dx * Math.Cos(angleRadians) - dy * Math.Sin(angleRadians)
        Dim yNew As Double = center.Y + dx * Math.Sin(angleRadians) + dy * Math.Cos(angleRadians)
        Return New Point3d(xNew, yNew, point.Z)
    End Function
    ' 检查两条线段是否相交
    Public Function LinesIntersect(ByVal line1Start As Point3d, ByVal line1End As Point3d, ByVal line2Start As Point3d, ByVal line2End As Point3d) As Boolean
        ' 标准的跨立实验
        Dim v1 As New Vector2d(line1End.X - line1Start.X, line1End.Y - line1Start.Y)
        ' A strict straddle test: each segment's ends must lie on opposite sides of the other
        ' segment's line.
        Dim v2 As New Vector2d(line2End.X - line2Start.X, line2End.Y - line2Start.Y)

        ' For (0,0)-(2,2) against (0,2)-(2,0), cross1 is 4 and cross2 is -4. Their product -16
        ' means the ends straddle.
        Dim cross1 = VectorCross(v1, New Vector2d(line2Start.X - line1Start.X, line2Start.Y - line1Start.Y))
        Dim cross2 = VectorCross(v1, New Vector2d(line2End.X - line1Start.X, line2End.Y - line1Start.Y))

        ' A zero product means an endpoint lies on the other line. Touching, collinear and
        ' zero-length segments therefore count as not crossing.
        If cross1 * cross2 >= 0 Then Return False

        Dim cross3 = VectorCross(v2, New Vector2d(line1Start.X - line2Start.X, line1Start.Y - line2Start.Y))
        Dim cross4 = VectorCross(v2, New Vector2d(line1End.X - line2Start.X, line1End.Y - line2Start.Y))

        ' The same test runs the other way. In the example, cross3 -4 and cross4 4 also straddle,
        ' so the result is True.
        If cross3 * cross4 >= 0 Then Return False


        ' Segments that share an exact endpoint are never reported as crossing.
        If line1Start = line2Start Or line1Start = line2End Or line1End = line2Start Or line1End = line2End Then
            Return False
        Else
            Return True
        End If

    End Function
    ' 向量叉积
    Private Function VectorCross(ByVal v1 As Vector2d, ByVal v2 As Vector2d) As Double
        ' The Z part of the 2D cross product. It is positive when v2 turns counterclockwise from
        ' v1 and zero when they are parallel.
        Return v1.X * v2.Y - v1.Y * v2.X
    End Function

#Enable Warning BC42105 ' 函数没有使值返回到调用代码
    ''' <summary>
    ''' 获取所有框架数据列表
    ''' </summary>
    ''' <returns>所有框架数据列表</returns>
    Public Function GetALLframe() As String()
        ' Frame.xml is read from the folder that holds the running assembly, not from the
        ' drawing's folder.
        Dim frameList As New List(Of String)()

        ' 构造XML文件路径
        Dim xmlFilePath As String = Path.Combine(
            Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location),
            "Frame.xml")

        ' Only AutoCAD runtime exceptions are rewrapped with a message. The missing-file and
        ' wrong-root exceptions thrown below pass out as they are.
        Try
            ' 确认XML文件存在
            If Not File.Exists(xmlFilePath) Then
                Throw New FileNotFoundException($"XML文件未找到: {xmlFilePath}")
            End If

            ' 加载XML文档
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(xmlFilePath)

            ' 获取根元素
            Dim rootElement As XmlElement = xmlDoc.DocumentElement

            ' 验证根元素是否存在
            If rootElement Is Nothing OrElse rootElement.Name <> "all_FrameE" Then
                ' The root must be named exactly all_FrameE, with matching case.
                Throw New System.Exception("XML根元素不是all_FrameE")
            End If

            ' 遍历根元素的所有子节点
            For Each node As XmlNode In rootElement.ChildNodes
                ' 只处理元素节点
                If node.NodeType = XmlNodeType.Element Then

                    ' 添加该框架到列表
                    frameList.Add(node.Name)

                End If
            Next

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' 错误处理
            Throw New System.Exception($"读取XML文件时出错: {ex.Message}")
        End Try

        ' The array holds the names of the root's child elements in document order, duplicates
        ' included. Comments and text nodes are skipped, and an empty root gives an empty array.
        Return frameList.ToArray()
    End Function


End Class
