' The JMN command checks for a hardware key, loads settings and asks the user to pick a
' cross-section drawing and a place to put the result. The drawing is made of polylines, lines and
' an optional size table. It then draws an unfolded sheet-metal box layout into model space.
' Selected polylines are paired by nearest vertex distance into two outside/back pairs. Box_open
' orients these pairs, finds their corner points and a quadrant. It then hands multi-section cases
' to several_open, or draws one layout per width/height row. Public fields such as Slot, Aid_H and
' Aid_V hold state that helpers receiving this instance (Open gets Me) can read.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Math
Imports System.Windows.Forms
Imports valrirel
Imports System.Linq
Imports bradebex.SoftKey
Imports bradebex.htools7
Imports jaldalor

Partial Public Class Newbox
    ''' <summary>
    ''' Supplies settings (NOpc, Precision, PrecisionINL, colors) and polyline helpers such as
    ''' RDVpolyline and ReversePolyline. SM.parameter must run before GETvalue reads SM.NOpc.
    ''' </summary>
    Public SM As New Sheet_Metal
    ''' <summary>
    ''' Passed to FindD8 during the key check and later, together with mD8, to one.Calculate at the
    ''' end of Box_open.
    ''' </summary>
    Dim KeyPath As String
    Dim mD8 As New D8
    Public Thickness, RMThickness As Double
    Public Deepen As List(Of Line)
    Public Slot As Integer
    Public Slotvalue As Double
    ''' <summary>
    ''' GETvalue resets these and every other public Boolean field to False by reflection, then
    ''' reloads them from settings.
    ''' </summary>
    Public JTSlot, Aid_H, Aid_V, ErrMG As Boolean
    Public PCLP As Boolean

    Public GT As New valrirel.GETvalue
    Public Maxbaseplate, Minbaseplate As Point3d
    ''' <summary>
    ''' Uses reflection to clear every public instance Boolean field first. A flag that a run set,
    ''' such as Aid_H in several_open, therefore does not carry into the next command. Then it
    ''' rereads the Page26 values.
    ''' </summary>
    Public Sub GETvalue()
        Dim fields = Me.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
        For Each field In fields
            If field.FieldType Is GetType(Boolean) Then
                field.SetValue(Me, False)
            End If
        Next
        ' Slot is an Integer, so the Double read here is rounded by VB's implicit conversion,
        ' which rounds halves to even (2.5 becomes 2).
        Slot = GT.GETdouble("Page26", "", "Slot")
        Slotvalue = GT.GETdouble("Page26", "", "Slotvalue")
        JTSlot = GT.GETBoolean("Page26", "", "JTSlot")
        Aid_H = GT.GETBoolean("Page26", "", "Aid_H")
        Aid_V = GT.GETBoolean("Page26", "", "Aid_V")
        ErrMG = GT.GETBoolean("Page26", "", "ErrMG")
        PCLP = GT.GETBoolean("Page26", "", "PCLP")
        ' The NOpc override comes before the PCLP test, so when NOpc is set, PCLP is forced off
        ' and Slot keeps its loaded value.
        If SM.NOpc = True Then
            PCLP = False
        End If
        If PCLP = True Then
            Slot = 0

        End If
    End Sub
    <CommandMethod("JMN")>
    Public Sub Boxstart()
        ' A result of 0 means the key was found; any other value shows an error box and stops
        ' before any drawing work.
        Dim result As Integer = mD8.FindD8(0, "DONGLE_KEY_PLACEHOLDER", KeyPath)
        If result <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        Else
            BoxstartRun()
        End If
    End Sub
    ''' <summary>
    ''' What JMN does once the key is found.
    ''' </summary>
    Public Sub BoxstartRun()
            ' parameter must come first because GETvalue reads SM.NOpc.
            SM.parameter()
            GETvalue()
            Dim Doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ED = Doc.Editor
            Dim DB = Doc.Database
            Dim PSO As New PromptSelectionOptions
            PSO.MessageForAdding = "请选择材料截面图 "
            Dim refPSR = ED.GetSelection(PSO)
            If refPSR.Status <> PromptStatus.OK Then
                ED.WriteMessage("未选择截面图形")
                Return
            Else
                Dim PPOP As New PromptPointOptions("请选择放置位置: ")
                ' If the point prompt is cancelled, the routine just ends without a message.
                Dim refPPR As PromptPointResult = ED.GetPoint(PPOP)
                Dim polysection As Point3d
                Dim Polyline2 As List(Of Polyline)
                Dim W_HS As List(Of WandH)
                Dim Numbrs As List(Of MText)
                Dim TW As List(Of Tuple(Of Polyline, Polyline))
                Dim table1 As Table
                If refPPR.Status = PromptStatus.OK Then
                    '在这里可以将选择的点赋值给后续使用的polysection变量
                    polysection = refPPR.Value
                    '接下来，可以根据图形处理的逻辑编写相应的代码
                    Polyline2 = New List(Of Polyline)
                    Numbrs = New List(Of MText)
                    Deepen = New List(Of Line)
                    ' Selected entities are cloned so the lists hold copies that stay usable after
                    ' this read-only transaction ends. Only polylines, lines and tables are kept.
                    ' If several tables are selected, the last one wins.
                    Using Trans As Transaction = Doc.TransactionManager.StartTransaction()
                        For Each objID As ObjectId In refPSR.Value.GetObjectIds()
                            Dim Ent As Entity = TryCast(Trans.GetObject(objID, OpenMode.ForRead), Entity)
                            If (TypeOf (Ent) Is Polyline) Then
                                Polyline2.Add(Ent.Clone())
                            Else
                                If (TypeOf (Ent) Is Line) Then
                                    Deepen.Add(Ent.Clone())
                                End If
                            End If
                            If (TypeOf (Ent) Is Table) Then
                                table1 = Ent.Clone()
                            End If
                        Next
                        Trans.Commit()
                    End Using
                    ' At least two polylines are needed to form even one outside/back pair.
                    If (Polyline2.Count < 2) Then
                        ED.WriteMessage("未找到截面图")
                        Return
                    Else
                        TW = New List(Of Tuple(Of Polyline, Polyline))

                        ' Greedy pairing: each polyline at index i is matched with the later
                        ' polyline whose closest vertex is nearest to it. That partner is then
                        ' removed so it cannot be paired again.
                        For i As Integer = 0 To Polyline2.Count - 2
                            Dim minDistance As Double = Double.MaxValue ' 当前找到的最小距离
                            Dim matchedPoly As Polyline = Nothing ' 与当前 polyline 最小距离的对象
                            ' 从 i+1 开始，遍历剩余的Polyline对象
                            For j As Integer = i + 1 To Polyline2.Count - 1
                                Dim distance As Double = FindMinDistanceBetweenPolylines(Polyline2(i), Polyline2(j))
                                If distance < minDistance Then
                                    minDistance = distance
                                    matchedPoly = Polyline2(j)
                                End If
                            Next
                            If Not matchedPoly Is Nothing Then
                                TW.Add(New Tuple(Of Polyline, Polyline)(Polyline2(i), matchedPoly))
                                Polyline2.Remove(matchedPoly)
                            End If
                        Next
                    End If
                    ' Exactly two pairs, one per face of the corner, are required to continue.
                    If (TW.Count <> 2) Then
                        ED.WriteMessage("请选择合适的截面")
                        Return
                    Else
                        W_HS = New List(Of WandH)
                        ' Column 0 is the part number, column 1 the width and column 2 the height.
                        ' Rows whose width or height do not parse, such as a header, are skipped.
                        ' A row "A1", "300", "200" becomes WandH("A1", 300, 200).
                        If (table1 IsNot Nothing) Then
                            For i As Integer = 0 To table1.Rows.Count - 1
                                Dim number As String = table1.Cells(i, 0).TextString
                                Dim WD As String = table1.Cells(i, 1).TextString
                                Dim HG As String = table1.Cells(i, 2).TextString
                                Dim WD2 As Double = 0
                                Dim HG2 As Double = 0
                                If Double.TryParse(WD, WD2) AndAlso Double.TryParse(HG, HG2) Then
                                    W_HS.Add(New WandH(number, WD2, HG2))
                                End If
                            Next
                        End If
                        Box_open(TW, polysection, W_HS)
                    End If
                End If
            End If
    End Sub

    ''' <summary>
    ''' Measures only vertex-to-vertex distances, not distances along segments or arcs, so the
    ''' result is the smallest distance between any two vertices.
    ''' </summary>
    Private Function FindMinDistanceBetweenPolylines(poly1 As Polyline, poly2 As Polyline) As Double
        Dim minDistance As Double = Double.MaxValue
        For i As Integer = 0 To poly1.NumberOfVertices - 1
            Dim pt1 As Point3d = poly1.GetPoint3dAt(i)

            For j As Integer = 0 To poly2.NumberOfVertices - 1
                Dim pt2 As Point3d = poly2.GetPoint3dAt(j)
                Dim distance As Double = pt1.DistanceTo(pt2)
                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
        Next
        Return minDistance
    End Function
    ''' <summary>
    ''' Runs the whole layout inside one transaction. Any helper that returns a non-empty message
    ''' ends the routine early. Disposing an uncommitted transaction discards its changes, so
    ''' nothing is drawn on those paths.
    ''' </summary>
    Public Sub Box_open(TW As List(Of Tuple(Of Polyline, Polyline)), Startpoint As Point3d, WH As List(Of WandH))
        Dim Doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ED = Doc.Editor
        Dim DB = Doc.Database

        Using trans As Transaction = DB.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = trans.GetObject(DB.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim outsidepoly1, outsidepoly2, backpoly1, backpoly2 As Polyline
            ' Splits the two pairs into outside and back polylines through ByRef arguments; a
            ' non-empty string is an error message.
            Dim message As String = getfaceback(TW, outsidepoly1, outsidepoly2, backpoly1, backpoly2)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If
            ' trimpoly turns outsidepoly1 to run the same way as backpoly1.
            message = trimpoly(outsidepoly1, backpoly1)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If
            ' Both arguments come back replaced by their collinear-stripped copies, so every
            ' vertex index used later refers to the stripped outlines.
            message = trimpoly(outsidepoly2, backpoly2)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If

            ' Corner points where the two outside outlines meet and where the two back outlines
            ' meet. The message is set by reference on failure.
            Dim linksig1 As Point3d = intersectionPoints(outsidepoly1, outsidepoly2, message)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If
            Dim linksig2 As Point3d = intersectionPoints(backpoly1, backpoly2, message)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If
            ' The quadrant sets exactly two opening flags: 1 gives XMINUS and XPLUS, 2 gives
            ' XMINUS and YMINUS, 3 gives YPLUS and YMINUS, 4 gives YPLUS and XPLUS. Any other
            ' value leaves all four False.
            Dim QD As Double = getQD(linksig1, linksig2)
            Dim XMINUS, YPLUS, YMINUS, XPLUS As Boolean
            XMINUS = False
            YPLUS = False
            YMINUS = False
            XPLUS = False
            If QD = 3 Or QD = 4 Then
                YPLUS = True
            End If
            If QD = 1 Or QD = 2 Then
                XMINUS = True
            End If
            If QD = 1 Or QD = 4 Then
                XPLUS = True
            End If
            If QD = 2 Or QD = 3 Then
                YMINUS = True
            End If
            ' TMN takes the flags in the order XMINUS, YPLUS, XPLUS, YMINUS, not the declaration
            ' order above.
            Dim tmn As New TMN(XMINUS, YPLUS, XPLUS, YMINUS)
            message = GETTh(linksig1, linksig2)
            If message <> "" Then
                ED.WriteMessage(message)
                Return
            End If 'QD象限取得厚度方向
            Dim poly1_dirction, poly2_dirction As String 'linksig1 linksig2 也会跟象限相匹配
            Dim poly1_length, poly2_length As Double
            Dim poly1_startpoint, poly2_qdpoint As Integer
            Dim updown As Boolean 'updown 开口实体在 0-1点（True）,1-2(False)
            updown = False
            ' Fills the direction strings, measured lengths, start vertex indices and updown by
            ' reference.
            getdirection(outsidepoly1, outsidepoly2, poly1_dirction, poly2_dirction, linksig1, poly1_length, poly2_length, poly1_startpoint, poly2_qdpoint, updown) 'poly1_length, poly2_length,   poly1_startpoint, poly2_qdpoint为下读入数据
            ' A VB string compared with = Nothing is also true for an empty string, so both count
            ' as a rejected shape.
            If poly1_dirction = Nothing Or poly2_dirction = Nothing Then
                ED.WriteMessage("图形不合理，请重新绘制")
                Return
            Else
                ' When the open side lies on the second segment, correct adjusts all four
                ' polylines before any index is taken from them.
                If updown = True Then
                    correct(outsidepoly1, outsidepoly2, backpoly1, backpoly2)
                End If
                ' For each guide line that crosses both outlines of a pair, the outside segment
                ' holding its first intersection is recorded. This builds the section split
                ' indices: L1 for pair 1 and L2 for pair 2.
                Dim Lineup = GETLBline()
                Dim L1 As New List(Of Integer)
                Dim L2 As New List(Of Integer)
                '在上下面描边线里找和展开图有交点的，生成多截面的index
                For Each L In Lineup
                    If IsLineCrossingBothPolylines(L, outsidepoly1, backpoly1) = True Then
                        Dim pfo As Point3d = GetIntersections(L, outsidepoly1)(0)
                        ED.WriteMessage("相交1")
                        For i As Integer = 0 To outsidepoly1.NumberOfVertices - 2
                            ' 获取当前顶点和下一个顶点的坐标
                            Dim currentPoint As Point3d = outsidepoly1.GetPoint3dAt(i)
                            Dim nextPoint As Point3d = outsidepoly1.GetPoint3dAt(i + 1)

                            ' 判断点是否都在线段上
                            If IsPointOnSegment1(pfo, currentPoint, nextPoint) = True Then
                                L1.Add(i)
                            End If
                        Next
                    End If
                    If IsLineCrossingBothPolylines(L, outsidepoly2, backpoly2) = True Then
                        ED.WriteMessage("相交2")
                        Dim pfo As Point3d = GetIntersections(L, outsidepoly2)(0) '相同代号->相同顺序
                        For i As Integer = 0 To outsidepoly2.NumberOfVertices - 2
                            ' 获取当前顶点和下一个顶点的坐标
                            Dim currentPoint As Point3d = outsidepoly2.GetPoint3dAt(i)
                            Dim nextPoint As Point3d = outsidepoly2.GetPoint3dAt(i + 1)
                            ' 判断点是否都在线段上
                            If IsPointOnSegment1(pfo, currentPoint, nextPoint) = True Then
                                L2.Add(i)
                            End If
                        Next
                    End If
                Next
                ' Split lines are allowed on only one of the two faces.
                If L1.Count > 0 And L2.Count > 0 Then
                    ED.WriteMessage("多截面表达有误" + vbCrLf)
                    Return
                End If
                ' Both the original and the reversed outlines are bundled so the drawing helpers
                ' can walk the profile in either direction.
                Dim TWpoly_dev As New TWpoly(outsidepoly1, outsidepoly2, backpoly1, backpoly2)
                Dim TWpoly_dev_rverse As New TWpoly(SM.ReversePolyline(outsidepoly1), SM.ReversePolyline(outsidepoly2), SM.ReversePolyline(backpoly1), SM.ReversePolyline(backpoly2))
                ' The multi-section path and the single-size block below exclude each other: this
                ' one runs when exactly one list has entries.
                If L1.Count > 0 Or L2.Count > 0 Then
                    several_open(L1, L2, poly1_dirction, poly1_startpoint, poly2_dirction, poly2_qdpoint, TWpoly_dev, TWpoly_dev_rverse, acBlkTblRec, trans, DB, QD, poly1_length, poly2_length, Startpoint, tmn) '多截面 起始点一样，开口情况一样
                End If


                '---------------------------------单种规格 主程序-----
                If L1.Count = 0 And L2.Count = 0 Then
                    ' With no table rows, one layout is drawn from the lengths measured by
                    ' getdirection, and its number text is empty.
                    If WH.Count = 0 Then
                        WH.Add(New WandH("", poly1_length, poly2_length))
                    End If
                    Dim Startpt As Point3d = Startpoint
                    For w As Integer = 0 To WH.Count - 1
                        Dim L11, L21 As Double
                        L11 = WH(w).W
                        L21 = WH(w).H
                        ' When PrecisionINL is -1, sizes are rounded to Precision+1 decimals; with
                        ' Precision 1, 300.1234 becomes 300.12.
                        If SM.PrecisionINL = -1 Then
                            L11 = Math.Round(WH(w).W, SM.Precision + 1)
                            L21 = Math.Round(WH(w).H, SM.Precision + 1)
                        End If
                        ' Each layout is shifted along X by 1.5 times its own width plus 1.5 times
                        ' the previous width. Widths 300 then 200 move the second start by 300 +
                        ' 450 = 750.
                        If w > 0 Then
                            Startpt = New Point3d(Startpt.X + (L11) * 1.5 + WH(w - 1).W * 1.5, Startpt.Y, 0)
                        End If
                        Dim LIST1 As New List(Of Entity)

                        Dim lineback1, lineback2 As Double
                        lineback1 = New Line(backpoly1.GetPoint3dAt(poly1_startpoint), backpoly1.GetPoint3dAt(poly1_startpoint + 1)).Length
                        lineback2 = New Line(backpoly2.GetPoint3dAt(poly2_qdpoint), backpoly2.GetPoint3dAt(poly2_qdpoint + 1)).Length

                        Dim DimList As New List(Of RotatedDimension)
                        Dim ALLBSpline As AllStpt
                        ' Draws the main unfolded outline. It returns its entities, fills
                        ' ALLBSpline with the edge points used below and collects dimensions into
                        ' DimList.
                        LIST1 = base(poly1_dirction, poly2_dirction, Startpt, L11, L21, QD, TWpoly_dev, TWpoly_dev_rverse, poly1_startpoint, poly2_qdpoint, 0, ALLBSpline, DimList)

                        For Each Dim1 In DimList
                            SM.GETdimStyle_Layer(Dim1, trans, DB, 2)
                            acBlkTblRec.AppendEntity(Dim1)
                            trans.AddNewlyCreatedDBObject(Dim1, True)
                        Next

                        Dim leftopen, rightopen, upopen, lowopen As Open
                        Dim left1, left2, right1, right2 As AngelDT
                        left1 = New AngelDT
                        left2 = New AngelDT
                        right1 = New AngelDT
                        right2 = New AngelDT


                        Dim poly1W As Polyline = TWpoly_dev_rverse.outside1
                        Dim poly2W As Polyline = TWpoly_dev_rverse.outside2
                        Dim poly1B As Polyline = TWpoly_dev_rverse.back1
                        Dim poly2B As Polyline = TWpoly_dev_rverse.back2

                        ' Fills the four AngelDT values by reference. Each Open then pairs one of
                        ' them with a size, an edge point from ALLBSpline and one quadrant flag:
                        ' left1 with height and XMINUS, left2 with height and YPLUS, right1 with
                        ' width and XPLUS, right2 with width and YMINUS.
                        GETallADT(left1, left2, right1, right2, outsidepoly1, outsidepoly2, poly1W, poly2W, poly1_startpoint, poly2_qdpoint, poly1_dirction, poly2_dirction, QD, 1, 1)
                        leftopen = New Open(Me, left1, L21, ALLBSpline.left.CC, XMINUS)
                        rightopen = New Open(Me, left2, L21, ALLBSpline.right.CC, YPLUS)
                        upopen = New Open(Me, right1, L11, ALLBSpline.up.CC, XPLUS)
                        lowopen = New Open(Me, right2, L11, ALLBSpline.lower.CC, YMINUS)
                        ' Adds the flaps described by the four Open objects, together with LIST1,
                        ' to model space through this transaction.
                        basic_open(TWpoly_dev, TWpoly_dev_rverse, poly1_dirction, poly2_dirction, leftopen, rightopen, upopen, lowopen, poly1_startpoint, poly2_qdpoint, ALLBSpline, acBlkTblRec, trans, DB, LIST1, L11, L21)

                        ' A width*height label is added only when several sizes are drawn. It sits
                        ' 3 units up and right of the left edge end, with height H/15 (20 for H =
                        ' 300).
                        If WH.Count > 1 Then
                            Dim RP As New MText
                            RP.Location = New Point3d(ALLBSpline.left.en.X + 3, ALLBSpline.left.en.Y + 3, 0)
                            RP.TextHeight = L21 / 15
                            RP.Contents = L11 & "*" & L21
                            RP.Attachment = AttachmentPoint.BottomLeft
                            RP.ColorIndex = SM.acColor_BQ
                            acBlkTblRec.AppendEntity(RP)
                            trans.AddNewlyCreatedDBObject(RP, True)
                        End If
                        '底部标记
                        Dim Mtxt As New MText
                        ' The part number is centred on the layout's start point.
                        Mtxt.Location = Startpt
                        Mtxt.TextHeight = L21 / 15
                        Mtxt.Contents = WH(w).Number
                        Mtxt.Attachment = AttachmentPoint.MiddleCenter
                        Mtxt.ColorIndex = SM.acColor_BQ
                        acBlkTblRec.AppendEntity(Mtxt)
                        trans.AddNewlyCreatedDBObject(Mtxt, True)
                    Next
                End If
            End If
            ' Reached only when no check failed. one.Calculate below likewise runs only after a
            ' successful commit.
            trans.Commit()
        End Using
        Dim _one As New one
        _one.Calculate(KeyPath, mD8)
    End Sub

    ''' <summary>
    ''' Collinear vertices are stripped first, and both outlines must then have the same vertex
    ''' count. Two unit segment directions whose difference is under 0.1, about 5.7 degrees apart,
    ''' count as the same direction. Segments where poly1 has a bulge are not judged. An empty
    ''' string means success.
    ''' </summary>
    Private Function trimpoly(ByRef poly1 As Polyline, ByRef poly2 As Polyline) As String
        ' Segments are compared index by index. A single mismatched straight segment reverses the
        ' whole first outline, while the second is only stripped. For example, (1,0) against
        ' (-1,0) gives a difference of length 2, which causes a reversal.
        Dim outPolyline1 As Polyline = SM.RDVpolyline(poly1)
        Dim outPolyline2 As Polyline = SM.RDVpolyline(poly2) '去掉共线点
        Dim JC As Boolean '判定两条同向
        JC = True
        Dim newPolyline3 As Polyline
        ' On a vertex count mismatch the ByRef arguments are left unchanged.
        If outPolyline1.NumberOfVertices = outPolyline2.NumberOfVertices Then
            For i As Integer = 0 To outPolyline1.NumberOfVertices - 2

                Dim vertex1a As Point3d = outPolyline1.GetPoint3dAt(i)
                Dim vertex2a As Point3d = outPolyline1.GetPoint3dAt((i + 1))

                Dim vertex1b As Point3d = outPolyline2.GetPoint3dAt(i)
                Dim vertex2b As Point3d = outPolyline2.GetPoint3dAt((i + 1))
                Dim vector1 As Vector3d = vertex2a - vertex1a
                Dim vector2 As Vector3d = vertex2b - vertex1b

                Dim vector1bc As Vector3d = vector1.GetNormal()
                Dim vector2bc As Vector3d = vector2.GetNormal()
                Dim vector3 As Vector3d = vector1bc - vector2bc
                Dim length As Double = vector3.Length

                Dim tolerance As Double = 0.1
                Dim condition As Boolean
                If length < tolerance Then
                    ' 两个单位向量之差小于0.1，符合条件
                    condition = True
                Else
                    ' 两个单位向量之差大于或等于0.1，不符合条件
                    condition = False
                End If

                If outPolyline1.GetBulgeAt(i) = 0 And condition = False Then
                    JC = False
                    Exit For
                End If
            Next
        Else
            Return "图形不合理，请重新绘制或重新偏移材料厚度"
        End If
        If JC = True Then
            newPolyline3 = outPolyline1
        Else
            newPolyline3 = SM.ReversePolyline(outPolyline1)
        End If
        poly1 = newPolyline3
        poly2 = outPolyline2
        Return ""
    End Function
    ''' <summary>
    ''' Adds the main start index to each split list and sorts it, so the sections run in vertex
    ''' order. A list holding only that start index has count 1 and is skipped. Therefore only the
    ''' face that had crossing lines is drawn.
    ''' </summary>
    Private Sub several_open(p1st As List(Of Integer), p2st As List(Of Integer), poly1_direction As String, poly1_startpoint As Integer, poly2_direction As String, poly2_startpoint As Integer, TWpoly As TWpoly, TWpoly_RP As TWpoly, acBlkTblRec As BlockTableRecord, trans As Transaction, db As Database, Quadrant As Integer, poly1_length As Double, poly2_length As Double, Startpoint As Point3d, ALLtmn As TMN)
        Dim sx As New List(Of Rept)
        Dim poly1W As Polyline = TWpoly.outside1
        Dim poly2W As Polyline = TWpoly.outside2
        Dim poly1B As Polyline = TWpoly.back1
        Dim poly2B As Polyline = TWpoly.back2
        Dim poly1W_RP As Polyline = TWpoly_RP.outside1
        Dim poly2W_RP As Polyline = TWpoly_RP.outside2


        Dim poly1B_RP As Polyline = TWpoly_RP.back1
        Dim poly2B_RP As Polyline = TWpoly_RP.back2
        p1st.Add(poly1_startpoint)
        p2st.Add(poly2_startpoint)
        p1st.Sort()
        p2st.Sort()
        Dim alllist As New List(Of Entity)
        Dim allsptlist = New List(Of AllStpt)
        If p1st.Count > 1 Then
            ' The aid flags are set on the instance just before the call, replacing the loaded
            ' settings, so code reading them during p1stopen or p2stopen sees the face being
            ' split.
            Aid_H = True
            Aid_V = False
            p1stopen(Startpoint, p1st, TWpoly, TWpoly_RP, poly2_length, poly1_direction, poly2_direction, poly1_startpoint, poly2_startpoint, Quadrant, acBlkTblRec, trans, db, ALLtmn)
        End If

        If p2st.Count > 1 Then
            Aid_H = False
            Aid_V = True
            p2stopen(Startpoint, p2st, TWpoly, TWpoly_RP, poly1_length, poly1_direction, poly2_direction, poly1_startpoint, poly2_startpoint, Quadrant, acBlkTblRec, trans, db, ALLtmn)
        End If
    End Sub

End Class
