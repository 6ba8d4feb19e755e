' Three AutoCAD commands read the vertical segments, and for HBN also the horizontal ones, from a
' user selection of lines and polylines. HAD201 and HAD304 sort the vertical segments by X and
' turn the gap between each neighbouring pair into a length, padded by an allowance that depends
' on colour. They print these lengths and then draw them as one chain of axis-aligned lines from a
' picked point, turning at each pair whose right-hand line is red or green. The two commands
' differ only in the allowance given when a green line is involved. HBN passes sorted copies of
' both segment sets to a Jig, and only when the drag ends with OK does it add the dimensions the
' Jig built to model space, in a second transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class MyHBN

    ''' <summary>
    ''' Reads the allowance, the selection and the placement point in that order; cancelling any of
    ''' them returns before a transaction opens, so nothing is drawn. With fewer than two vertical
    ''' segments no distances are produced, and the transaction commits with nothing added.
    ''' </summary>
    <CommandMethod("HAD201")>
    Public Sub CountSegments()
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = adoc.Database
        Dim ed As Editor = adoc.Editor

        ' 获取刨余
        Dim promptOptions As New PromptDoubleOptions(vbLf & "刨余")
        Dim promptResult As PromptDoubleResult = ed.GetDouble(promptOptions)
        If promptResult.Status <> PromptStatus.OK Then
            ed.WriteMessage(vbLf & "无效的刨余输入.")
            Return
        End If

        ' 获取用户选择的线段
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & "选择线段或多段线: "
        Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts)
        If selRes.Status = PromptStatus.OK Then

            ' 获取用户指定的放置位置
            Dim placeRes As PromptPointResult = ed.GetPoint("放置")
            If placeRes.Status <> PromptStatus.OK Then Return
            Dim placementPoint As Point3d = placeRes.Value

            ' Model space is opened for write at the start because the drawing loop appends to it
            ' inside this same transaction; the selected entities opened for read here stay usable
            ' until the commit, so their colours can still be read after the filter loop.
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim selSet As SelectionSet = selRes.Value
                Dim verticalSegments As New List(Of Line)

                ' 过滤出竖线段
                Dim tolerance As Double = 0.001
                ' Entities that are neither a Line nor a Polyline are skipped; a Line counts as
                ' vertical when its end X values differ by less than 0.001, whatever its Y extent,
                ' so a zero-length line also passes.
                For Each objId As ObjectId In selSet.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(objId, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        ' 检查实体是否是直线
                        If TypeOf ent Is Line Then
                            ' The database Line itself is kept, so its own colour feeds the
                            ' allowance rules below.
                            Dim ln As Line = DirectCast(ent, Line)
                            ' 检查线段是否为竖线段（X坐标相等）
                            If Math.Abs(ln.StartPoint.X - ln.EndPoint.X) < tolerance Then
                                verticalSegments.Add(ln)
                            End If
                        ElseIf TypeOf ent Is Polyline Then
                            ' 检查实体是否是多段线
                            Dim pline As Polyline = DirectCast(ent, Polyline)
                            ' The loop stops at NumberOfVertices - 2 so that i + 1 is still a
                            ' valid vertex index; each consecutive vertex pair is treated as a
                            ' straight segment, and a polyline with fewer than two vertices adds
                            ' nothing.
                            For i As Integer = 0 To pline.NumberOfVertices - 2
                                Dim startPoint As Point3d = pline.GetPoint3dAt(i)
                                Dim endPoint As Point3d = pline.GetPoint3dAt(i + 1)
                                ' 检查线段是否为竖线段（X坐标相等）
                                If Math.Abs(startPoint.X - endPoint.X) < tolerance Then
                                    ' A polyline segment becomes a new Line holding only the two
                                    ' points, so the polyline's colour is not copied onto it and
                                    ' it never enters the database.
                                    verticalSegments.Add(New Line(startPoint, endPoint))
                                End If
                            Next
                        End If
                    End If
                Next

                ' 对竖线段进行排序
                verticalSegments.Sort(Function(a, b) a.StartPoint.X.CompareTo(b.StartPoint.X))

                ' 计算每两根相邻竖线段之间的距离和颜色
                Dim distancesAndColors As New List(Of Tuple(Of Double, Color, Color))
                ' After sorting, neighbours are compared, so n vertical segments give n - 1
                ' distances; the gap is measured between start X values only. List.Sort is not
                ' stable, so segments with equal start X may come out in either order.
                For i As Integer = 0 To verticalSegments.Count - 2
                    Dim color1 As Color = verticalSegments(i).Color
                    Dim color2 As Color = verticalSegments(i + 1).Color
                    ' The colour checks run in order and a later match overwrites an earlier one,
                    ' so white wins over every other rule.
                    ' With allowance 3 and lines at X=100 and X=350, red-red gives 250+6=256,
                    ' red-white gives 253 and red-green gives 250.
                    Dim 刨 As Double = 0
                    If color1.ColorNameForDisplay = "绿" Or color2.ColorNameForDisplay = "绿" Then
                        刨 = 0.0
                    End If
                    If color1.ColorNameForDisplay = "红" And color2.ColorNameForDisplay = "红" Then
                        刨 = promptResult.Value * 2.0
                    End If
                    If color1.ColorNameForDisplay = "白" Or color2.ColorNameForDisplay = "白" Then
                        刨 = promptResult.Value
                    End If
                    Dim distance As Double = (Math.Abs(verticalSegments(i + 1).StartPoint.X - verticalSegments(i).StartPoint.X)) + 刨
                    distancesAndColors.Add(New Tuple(Of Double, Color, Color)(distance, color1, color2))
                Next

                ' 输出每两根竖线段之间的距离和颜色
                ed.WriteMessage(vbLf & "每两条垂直线段之间的距离和颜色: ")
                ' x and y are the pen position: each drawn line starts there, and the pen then
                ' moves to that line's end, so the lines form one connected chain.
                Dim x As Double = placementPoint.X
                Dim y As Double = placementPoint.Y
                For i As Integer = 0 To distancesAndColors.Count - 1
                    ed.WriteMessage(vbLf & "距离 " & (i + 1) & ": " & distancesAndColors(i).Item1.ToString() & ", 颜色1: " & distancesAndColors(i).Item2.ToString() & ", 颜色2: " & distancesAndColors(i).Item3.ToString())

                    ' These locals have no initialiser, so VB keeps their values from the previous
                    ' pass of the loop instead of resetting them; the direction flags, the colour
                    ' flags and the last end point a, b all depend on that carry-over.
                    Dim a1 As Double
                    Dim a2 As Double
                    Dim a3 As Double
                    Dim a4 As Double
                    Dim a5 As Double
                    Dim a6 As Double
                    Dim a As Double
                    Dim b As Double

                    ' The first segment always runs to the right of the placement point. Adding
                    ' the String from ToString to a Double makes VB convert it back and add the
                    ' two as numbers.
                    If i = 0 Then
                        a = x + distancesAndColors(i).Item1.ToString
                        b = y

                    End If
                    ' a2, a4, a5 and a6 record whether the previous segment went up, down, right
                    ' or left. a1 and a3 record whether the previous pair's right-hand line is red
                    ' or green. Red turns clockwise (right to down, down to left, left to up, up
                    ' to right) and green turns counter-clockwise; any other colour goes straight
                    ' on. Only one coordinate changes per segment, so every segment is horizontal or
                    ' vertical.
                    If a2 = 1 And a1 = 1 Then
                        ' Each turn branch assigns only one coordinate; the other keeps the
                        ' previous pass's end point, which equals the current pen position because
                        ' the pen was moved there.
                        a = x + distancesAndColors(i).Item1.ToString
                    End If
                    If a2 = 1 And a3 = 1 Then
                        a = x - distancesAndColors(i).Item1.ToString
                    End If
                    If a4 = 1 And a1 = 1 Then
                        a = x - distancesAndColors(i).Item1.ToString
                    End If
                    If a4 = 1 And a3 = 1 Then
                        a = x + distancesAndColors(i).Item1.ToString
                    End If
                    If a5 = 1 And a3 = 1 Then
                        b = y + distancesAndColors(i).Item1.ToString
                    End If
                    If a5 = 1 And a1 = 1 Then
                        ' For example, with placement (0,0) and a first distance of 256 whose
                        ' right-hand line is red, pass 0 draws (0,0)-(256,0) and sets a5 and a1.
                        ' Pass 1, with distance 253, lands here: b = 0 - 253 and a stays 256,
                        ' which draws (256,0)-(256,-253).
                        b = y - distancesAndColors(i).Item1.ToString
                    End If
                    If a6 = 1 And a1 = 1 Then
                        b = y + distancesAndColors(i).Item1.ToString
                    End If
                    If a6 = 1 And a3 = 1 Then
                        b = y - distancesAndColors(i).Item1.ToString
                    End If
                    ' The i > 0 guard is needed because every flag is still zero on the first
                    ' pass, and this branch would otherwise overwrite the rightward end with the
                    ' start point. A straight run repeats the previous direction, since a5 - a6
                    ' and a2 - a4 are each -1, 0 or 1.
                    If i > 0 And a1 = 0 And a3 = 0 Then
                        a = x + (a5 - a6) * distancesAndColors(i).Item1
                        b = y + (a2 - a4) * distancesAndColors(i).Item1
                    End If
                    Dim a7 As Line = New Line(New Point3d(x, y, 0), New Point3d(a, b, 0))

                    ' AppendEntity followed by AddNewlyCreatedDBObject lets the transaction own
                    ' the new line; if Commit is never reached, the line is discarded along with
                    ' the rest.
                    acBlkTblRec.AppendEntity(a7)
                    trans.AddNewlyCreatedDBObject(a7, True)

                    ' The flags are cleared and then at most one is set from the new line's
                    ' direction; exact equality works because only one coordinate changed. If the
                    ' end equals the start, as with a zero distance, none is set and every later
                    ' pass stays at that point.
                    a2 = 0
                    a4 = 0
                    a5 = 0
                    a6 = 0
                    ' The first check that matches moves x or y to the end, so none of the checks
                    ' after it can match again.
                    If x = a And y < b Then
                        a2 = 1
                        y = b
                    End If
                    If x = a And y > b Then
                        a4 = 1
                        y = b
                    End If
                    If x < a And y = b Then
                        a5 = 1
                        x = a
                    End If
                    If x > a And y = b Then
                        a6 = 1
                        x = a
                    End If

                    ' a1 and a3 come from the ToString text of Item3, the right-hand colour of
                    ' this pair, and they steer the next pass, not this one; both zero means go
                    ' straight.
                    a1 = 0
                    a3 = 0
                    If distancesAndColors(i).Item3.ToString() = "红" Then
                        a1 = 1
                    End If
                    If distancesAndColors(i).Item3.ToString() = "绿" Then
                        a3 = 1
                    End If
                Next

                ' Every line drawn by the loop becomes part of the drawing only here.
                trans.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Follows the same flow and drawing rules as HAD201; the only difference is that a pair
    ''' involving a green line gets one allowance instead of none.
    ''' </summary>
    <CommandMethod("HAD304")>
    Public Sub CountSegments1()
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = adoc.Database
            Dim ed As Editor = adoc.Editor

            ' 获取刨余
            Dim promptOptions As New PromptDoubleOptions(vbLf & "刨余")
            Dim promptResult As PromptDoubleResult = ed.GetDouble(promptOptions)
            If promptResult.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & "无效的刨余输入.")
                Return
            End If

            ' 获取用户选择的线段
            Dim selOpts As New PromptSelectionOptions()
            selOpts.MessageForAdding = vbLf & "选择线段或多段线: "
            Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts)
        If selRes.Status = PromptStatus.OK Then
            ' 获取用户指定的放置位置
            Dim placeRes As PromptPointResult = ed.GetPoint("放置")
            If placeRes.Status <> PromptStatus.OK Then Return
            Dim placementPoint As Point3d = placeRes.Value
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                    acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim selSet As SelectionSet = selRes.Value
                    Dim verticalSegments As New List(Of Line)

                    ' 过滤出竖线段
                    Dim tolerance As Double = 0.001
                    ' Filtering matches HAD201: database Lines are kept as they are, and vertical
                    ' polyline segments become new, colourless Line objects.
                    For Each objId As ObjectId In selSet.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(objId, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        ' 检查实体是否是直线
                        If TypeOf ent Is Line Then
                            Dim ln As Line = DirectCast(ent, Line)
                            ' 检查线段是否为竖线段（X坐标相等）
                            If Math.Abs(ln.StartPoint.X - ln.EndPoint.X) < tolerance Then
                                verticalSegments.Add(ln)
                            End If
                        ElseIf TypeOf ent Is Polyline Then
                            ' 检查实体是否是多段线
                            Dim pline As Polyline = DirectCast(ent, Polyline)
                            For i As Integer = 0 To pline.NumberOfVertices - 2
                                Dim startPoint As Point3d = pline.GetPoint3dAt(i)
                                Dim endPoint As Point3d = pline.GetPoint3dAt(i + 1)
                                ' 检查线段是否为竖线段（X坐标相等）
                                If Math.Abs(startPoint.X - endPoint.X) < tolerance Then
                                    verticalSegments.Add(New Line(startPoint, endPoint))
                                End If
                            Next
                        End If
                    End If
                Next

                    ' 对竖线段进行排序
                    verticalSegments.Sort(Function(a, b) a.StartPoint.X.CompareTo(b.StartPoint.X))

                    ' 计算每两根相邻竖线段之间的距离和颜色
                    Dim distancesAndColors As New List(Of Tuple(Of Double, Color, Color))
                ' The rules are checked as green, then red-red, then white, and a later match
                ' overwrites an earlier one. With allowance 3 and a gap of 250, red-green gives
                ' 253 here and red-red gives 256.
                For i As Integer = 0 To verticalSegments.Count - 2
                    Dim color1 As Color = verticalSegments(i).Color
                    Dim color2 As Color = verticalSegments(i + 1).Color
                    Dim 刨 As Double = 0

                    If color1.ColorNameForDisplay = "绿" Or color2.ColorNameForDisplay = "绿" Then
                        刨 = promptResult.Value
                    End If
                    If color1.ColorNameForDisplay = "红" And color2.ColorNameForDisplay = "红" Then
                        刨 = promptResult.Value * 2.0
                    End If
                    If color1.ColorNameForDisplay = "白" Or color2.ColorNameForDisplay = "白" Then
                        刨 = promptResult.Value
                    End If
                    Dim distance As Double = (Math.Abs(verticalSegments(i + 1).StartPoint.X - verticalSegments(i).StartPoint.X)) + 刨
                    distancesAndColors.Add(New Tuple(Of Double, Color, Color)(distance, color1, color2))
                Next

                    ' 输出每两根竖线段之间的距离和颜色
                    ed.WriteMessage(vbLf & "每两条垂直线段之间的距离和颜色: ")

                    Dim x As Double = placementPoint.X
                    Dim y As Double = placementPoint.Y
                    For i As Integer = 0 To distancesAndColors.Count - 1
                    ed.WriteMessage(vbLf & "距离 " & (i + 1) & ": " & distancesAndColors(i).Item1.ToString() & ", 颜色1: " & distancesAndColors(i).Item2.ToString() & ", 颜色2: " & distancesAndColors(i).Item3.ToString())

                    ' As in HAD201, these keep their values between passes, and the eight turn
                    ' branches plus the straight-on branch below build the chain the same way.
                    Dim a1 As Double
                    Dim a2 As Double
                    Dim a3 As Double
                    Dim a4 As Double
                    Dim a5 As Double
                    Dim a6 As Double
                    Dim a As Double
                    Dim b As Double

                    If i = 0 Then
                            a = x + distancesAndColors(i).Item1.ToString
                            b = y

                        End If
                    If a2 = 1 And a1 = 1 Then
                            a = x + distancesAndColors(i).Item1.ToString
                        End If
                    If a2 = 1 And a3 = 1 Then
                            a = x - distancesAndColors(i).Item1.ToString
                        End If
                    If a4 = 1 And a1 = 1 Then
                            a = x - distancesAndColors(i).Item1.ToString
                        End If
                    If a4 = 1 And a3 = 1 Then
                            a = x + distancesAndColors(i).Item1.ToString
                        End If
                    If a5 = 1 And a3 = 1 Then
                            b = y + distancesAndColors(i).Item1.ToString
                        End If
                    If a5 = 1 And a1 = 1 Then
                            b = y - distancesAndColors(i).Item1.ToString
                        End If
                    If a6 = 1 And a1 = 1 Then
                            b = y + distancesAndColors(i).Item1.ToString
                        End If
                    If a6 = 1 And a3 = 1 Then
                            b = y - distancesAndColors(i).Item1.ToString
                        End If
                    ' On the first pass every flag is zero, so without i > 0 this branch would
                    ' replace the rightward end with the start point.
                    If i > 0 And a1 = 0 And a3 = 0 Then
                        a = x + (a5 - a6) * distancesAndColors(i).Item1
                        b = y + (a2 - a4) * distancesAndColors(i).Item1
                    End If
                    Dim a7 As Line = New Line(New Point3d(x, y, 0), New Point3d(a, b, 0))
                    ' Each line is registered with the transaction, and all of them are committed
                    ' together after the loop.
                    acBlkTblRec.AppendEntity(a7)
                    trans.AddNewlyCreatedDBObject(a7, True)
                        a2 = 0
                    a4 = 0
                    a5 = 0
                    a6 = 0
                    If x = a And y < b Then
                            a2 = 1
                            y = b
                        End If
                        If x = a And y > b Then
                            a4 = 1
                            y = b
                        End If
                        If x < a And y = b Then
                            a5 = 1
                            x = a
                        End If
                        If x > a And y = b Then
                            a6 = 1
                            x = a
                        End If

                        a1 = 0
                        a3 = 0
                    ' The right-hand colour of this pair decides whether the next segment turns
                    ' clockwise (red), turns counter-clockwise (green) or goes straight.
                    If distancesAndColors(i).Item3.ToString() = "红" Then
                        a1 = 1
                    End If
                    If distancesAndColors(i).Item3.ToString() = "绿" Then
                        a3 = 1
                    End If
                Next

                    ' Commit the transaction
                    trans.Commit()

            End Using
        End If
    End Sub


    ''' <summary>
    ''' Every segment, including a database Line, is copied into a new Line, so the lists hold only
    ''' geometry and the reading transaction can commit before the jig runs. Segments that are
    ''' neither vertical nor horizontal are dropped; a zero-length one counts as vertical because
    ''' that test comes first.
    ''' </summary>
    <CommandMethod("HBN")>
    Public Sub biaozhu()
        ' 获取活动文档和数据库
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' 获取用户选择的线段
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & "选择线段或多段线: "
        Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts)
        If selRes.Status = PromptStatus.OK Then
            ' 过滤出竖线段和横线段
            Dim verticalSegments As New List(Of Line)
            Dim horizontalSegments As New List(Of Line)
            Dim tolerance As Double = 0.001
            ' This transaction only reads the selection and commits once the copies are made, so
            ' no database object is held open during the drag.
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                For Each objId As ObjectId In selRes.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(objId, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing Then
                        ' 检查实体是否是直线
                        If TypeOf ent Is Line Then
                            Dim ln As Line = DirectCast(ent, Line)
                            ' 检查线段是否为竖线段（X坐标相等）
                            If Math.Abs(ln.StartPoint.X - ln.EndPoint.X) < tolerance Then
                                verticalSegments.Add(New Line(ln.StartPoint, ln.EndPoint))
                            ElseIf Math.Abs(ln.StartPoint.Y - ln.EndPoint.Y) < tolerance Then
                                horizontalSegments.Add(New Line(ln.StartPoint, ln.EndPoint))
                            End If
                        ElseIf TypeOf ent Is Polyline Then
                            ' 检查实体是否是多段线
                            Dim pline As Polyline = DirectCast(ent, Polyline)
                            ' Consecutive vertex pairs give the segments, and the loop bound keeps
                            ' i + 1 a valid index.
                            For i As Integer = 0 To pline.NumberOfVertices - 2
                                Dim startPoint As Point3d = pline.GetPoint3dAt(i)
                                Dim endPoint As Point3d = pline.GetPoint3dAt(i + 1)
                                ' 检查线段是否为竖线段（X坐标相等）
                                If Math.Abs(startPoint.X - endPoint.X) < tolerance Then
                                    verticalSegments.Add(New Line(startPoint, endPoint))
                                ElseIf Math.Abs(startPoint.Y - endPoint.Y) < tolerance Then
                                    horizontalSegments.Add(New Line(startPoint, endPoint))
                                End If
                            Next
                        End If
                    End If
                Next
                trans.Commit()
            End Using

            ' 对竖线段进行排序
            verticalSegments = verticalSegments.OrderBy(Function(ln) ln.StartPoint.X).ToList()
            ' Vertical segments end up left to right by start X and horizontal ones top to bottom
            ' by start Y; OrderBy is stable, so equal keys keep their selection order.
            horizontalSegments = horizontalSegments.OrderByDescending(Function(ln) ln.StartPoint.Y).ToList()
            ' 创建并显示自定义Jig
            Dim dimJig As New Jig(verticalSegments, horizontalSegments)
            ' The Jig receives both sorted lists and runs interactively; its Dimensions are read
            ' only when the drag returns OK, and any other status leaves the drawing unchanged.
            Dim jigResult = ed.Drag(dimJig)

            If jigResult.Status = PromptStatus.OK Then
                ' 获取当前数据库的块表和模型空间记录
                Using trans1 As Transaction = db.TransactionManager.StartTransaction()
                    ' A new transaction is needed because the first one has already committed
                    ' before the drag.
                    Dim blkTbl As BlockTable = trans1.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim blkTblRec As BlockTableRecord = trans1.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' 将标注对象添加到模型空间记录并提交事务
                    For Each dim1 As RotatedDimension In dimJig.Dimensions
                        ' Each dimension is appended to model space and registered with trans1, so
                        ' all of them are committed together.
                        blkTblRec.AppendEntity(dim1)
                        trans1.AddNewlyCreatedDBObject(dim1, True)
                    Next

                    ' If the Jig produced no dimensions, this commits an empty change.
                    trans1.Commit()
                End Using
            End If
        End If
    End Sub

End Class
