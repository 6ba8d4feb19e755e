' Turns a front-view sketch of a cabinet, drawn as closed polylines, into flat drawings of each
' part in AutoCAD model space. FindPolyline reads the settings into fields. It takes the two
' largest selected polylines as the outer and inner outlines and every other polyline as a
' partition, then sorts the partitions by the inner edges they touch. Left, right, up, lower and
' borban draw the side, top, bottom and back panels with their slots, tabs and dimensions, and
' Open_in_H and Open_in_W draw each partition with its notches. These methods share Startpoint,
' In_Startpoint, BACK_Start and the edge lists, so they must run in the order FindPolyline uses.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports Color = Autodesk.AutoCAD.Colors.Color

Namespace SoftKey
''' <summary>
''' Keeps one run's settings and derived geometry in public fields, which the drawing methods read
''' instead of taking them as arguments. Each FindPolyline run refreshes that state. public_value
''' resets the public Boolean fields and rereads every setting, and the eight edge lists are cleared
''' before they are refilled, so one instance can serve several runs.
''' </summary>
Public Class Solid_cabinet
    Public Event ProgressChanged(percentage As Integer)
    Public Event TaskCompleted()
    Public LastErr1 As Integer
    Private KeyPath As String
    Private mD8 As New D8
    ''' <summary>
    ''' Must run before any drawing method, because all of them read the fields it fills. It clears
    ''' the Boolean fields first, then loads the colour table, then reads the numbers. A missing or
    ''' malformed aci_colors.csv throws from LoadAciColorsFromFile before any number is read.
    ''' FindPolyline calls this method outside its Try block, so that exception passes on to
    ''' FindPolyline's caller.
    ''' </summary>
    Public Sub public_value()

        Dim aciColorFilePath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "aci_colors.csv")
        ' Reflection sets every public instance Boolean field to False. Nob is the only such field
        ' declared in this class, and it is assigned again at the end of this method.
        For Each field As FieldInfo In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            If field.FieldType = GetType(Boolean) Then
                field.SetValue(Me, False)
            End If
        Next
        ' The path built above points to the folder of the running assembly, so aci_colors.csv has
        ' to sit beside the assembly file.
        Dim aciColors As Dictionary(Of Integer, System.Drawing.Color) = LoadAciColorsFromFile(aciColorFilePath)

        ' Each colour setting is parsed as an "R,G,B" string and mapped to the nearest ACI index.
        ' The drawing methods then pass these indexes to Color.FromColorIndex with
        ' ColorMethod.ByAci for the dimension line, text and extension colours.
        acColor_BZWZ = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color7"))
        acColor_BZX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color8"))
        acColor_CCJX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color9"))


        back_tss = GT.GETdouble("Home", "Module3", "Bthickness")
        depth = GT.GETdouble("Home", "Module3", "Fdepth")
        H_width = GT.GETdouble("Home", "Module3", "Hdepth")
        W_width = GT.GETdouble("Home", "Module3", "Tdepth")
        H_MB = GT.GETdouble("Home", "Module3", "Hea")
        W_MB = GT.GETdouble("Home", "Module3", "Tea")
        Kong_width = GT.GETdouble("Page16", "", "Value1")
        Kong_BJ = GT.GETdouble("Page16", "", "Value2")
        Spacing = GT.GETdouble("Page16", "", "Value3")
        back_Spacing = GT.GETdouble("Page16", "", "Value4")
        ' K_K, HK and HK_HK are stored as half of the configured value, because each is applied on
        ' both sides of a slot or notch. A K_K setting of 2 gives 1, which widens a Kong_width
        ' slot to Kong_width + 2.
        K_K = GT.GETdouble("Page16", "", "Value5") / 2
        HK = GT.GETdouble("Page16", "", "Value6") / 2
        HK_HK = GT.GETdouble("Page16", "", "Value7") / 2
        Nob = GT.GETBoolean("Home", "Module3", "Nob")
        ' Counts the slot or tab positions across the depth, shared by the slot rows and end tabs
        ' of all panels and partitions. Example: H_width 560, Kong_BJ 50, Kong_width 18 and
        ' Spacing 100 give Floor(492 / 100) + 1 = 5. A Spacing of 0 makes the quotient infinite,
        ' and converting that to Integer throws an OverflowException.
        numCopies = Math.Floor(((H_width - Kong_BJ) - Kong_width) / Spacing) + 1


    End Sub
    ''' <summary>
    ''' Tolerance used in FindPolyline when comparing a partition's bounding-box edge with an inner
    ''' outline edge. Edges more than 0.000001 apart do not count as touching.
    ''' </summary>
    Public valueRCha As Double = 0.000001
    ''' <summary>
    ''' Drawn width of the side, top and bottom panels. It also sets the spacing of the layout: the
    ''' back panel starts 2 * depth right of Startpoint, and each partition drawing is placed 2 *
    ''' depth right of the previous one.
    ''' </summary>
    Public depth As Double
    ''' <summary>
    ''' The side, top and bottom panels draw their groove line back_tss in from the back edge. Back
    ''' tabs stick out back_tss beyond that line, and partition back tabs stick out back_tss from
    ''' the partition's left edge.
    ''' </summary>
    Public back_tss As Double
    ''' <summary>
    ''' Length of each slot, tab and notch along its row. Slots and notches that take a tab are
    ''' widened by 2 * K_K, while the tabs themselves are not.
    ''' </summary>
    Public Kong_width As Double
    ''' <summary>
    ''' Passed to Open_in_H as the drawn depth of each horizontal partition, and used in
    ''' public_value to derive numCopies.
    ''' </summary>
    Public H_width As Double 'Height
    ''' <summary>
    ''' Passed to Open_in_W as the drawn depth of each vertical partition.
    ''' </summary>
    Public W_width As Double 'Width
    ''' <summary>
    ''' Extra inset added to Kong_BJ for the closed partition slots in Left, right, up and lower.
    ''' Those slots start Kong_BJ + H_MB from the panel's front edge, while the edge notches and
    ''' tabs start Kong_BJ from it.
    ''' </summary>
    Public H_MB As Double
    Public W_MB As Double
    ''' <summary>
    ''' Distance from a panel or partition end to the first slot, tab or notch of a row. The same
    ''' value starts the back-tab rows, the front slot rows and the partition back-slot lists.
    ''' </summary>
    Public Kong_BJ As Double
    ''' <summary>
    ''' Pitch of the rows across the depth. The first item is drawn at Kong_BJ and copies follow
    ''' every Spacing, numCopies positions in all.
    ''' </summary>
    Public Spacing As Double
    ''' <summary>
    ''' Pitch of the back tabs and their notches and holes along back edges. The count for each edge
    ''' comes from that edge's length with the same Floor formula that numCopies uses.
    ''' </summary>
    Public back_Spacing As Double
    Public numCopies As Integer
    ''' <summary>
    ''' ACI indexes set by public_value. acColor_BZWZ colours dimension text, acColor_BZX dimension
    ''' lines and acColor_CCJX extension lines in every RotatedDimension this class draws.
    ''' </summary>
    Public acColor_BZWZ As Integer
    Public acColor_BZX As Integer
    Public acColor_CCJX As Integer
    ''' <summary>
    ''' FindPolyline fills these from partitions that touch each inner edge, and entries are added
    ''' in pairs so each pair of lists stays index-aligned. The left and right lists hold a
    ''' partition's bottom (lower) and top (up) Y, measured from the outer outline's bottom. The up
    ''' and lower lists hold its left and right X, measured from the inner outline's left edge.
    ''' </summary>
    Public left_kakoukong_up As New List(Of Double)
    Public left_kakoukong_lower As New List(Of Double)

    Public right_kakoukong_up As New List(Of Double)
    Public right_kakoukong_lower As New List(Of Double)

    Public up_kakoukong_left As New List(Of Double)
    Public up_kakoukong_right As New List(Of Double)

    Public lower_kakoukong_left As New List(Of Double)
    Public lower_kakoukong_right As New List(Of Double)

    ''' <summary>
    ''' The point the user picks. The left side panel's front edge is drawn through it, centred
    ''' vertically, and every other panel is placed at an offset from it.
    ''' </summary>
    Public Startpoint As New Point3d()
    ''' <summary>
    ''' Lower-left corner of the next partition drawing. right sets it 1000 past the right panel's
    ''' front edge, and FindPolyline moves it 2 * depth to the right after each partition.
    ''' </summary>
    Public In_Startpoint As New Point3d()
    ''' <summary>
    ''' BACK_Start is the lower-left corner of the back panel. It is assigned only in borban, while
    ''' Open_in_H and Open_in_W read it.
    ''' </summary>
    Public BACK_Start As Point3d
    ''' <summary>
    ''' HK widens each partition notch on both sides of a crossing. HK_HK is how far the notch
    ''' reaches past the partition's midline.
    ''' </summary>
    Public HK As Double
    Public HK_HK As Double
    ''' <summary>
    ''' Clearance added on each side of slots, notches and back-panel holes, so a Kong_width tab
    ''' fits into a Kong_width + 2 * K_K opening.
    ''' </summary>
    Public K_K As Double
    Public Nob As Boolean
    Public GT As New GETvalue

    ''' <summary>
    ''' Returns the ACI index whose colour exactly matches targetColor. If none matches, it returns
    ''' the index with the smallest straight-line RGB distance. targetColor needs at least three
    ''' comma-separated integers, or Integer.Parse or the array index throws. With an empty
    ''' dictionary the loop never runs and 0 is returned.
    ''' </summary>
    Private Function FindAciIndexByRgb(ByVal aciColors As Dictionary(Of Integer, System.Drawing.Color), ByVal targetColor As String) As Integer
        ' 将目标颜色字符串解析为 R, G, B 值
        Dim targetR As Integer = Integer.Parse(targetColor.Split(","c)(0))
        Dim targetG As Integer = Integer.Parse(targetColor.Split(","c)(1))
        Dim targetB As Integer = Integer.Parse(targetColor.Split(","c)(2))

        ' Starting at Double.MaxValue makes the first entry's distance the first minimum.
        Dim minDistance As Double = Double.MaxValue
        Dim nearestIndex As Integer = 0

        ' 遍历字典，寻找与目标颜色最接近的颜色
        For Each kvp As KeyValuePair(Of Integer, System.Drawing.Color) In aciColors
            ' 检查完全匹配
            If kvp.Value.R = targetR AndAlso kvp.Value.G = targetG AndAlso kvp.Value.B = targetB Then
                Return kvp.Key ' 找到完全匹配的颜色，返回对应的索引
            End If

            ' 计算颜色之间的欧几里得距离（RGB色彩空间）
            Dim distance As Double = Math.Sqrt(Math.Pow(kvp.Value.R - targetR, 2) +
                                               Math.Pow(kvp.Value.G - targetG, 2) +
                                               Math.Pow(kvp.Value.B - targetB, 2))

            ' 如果找到更小的距离，记录最小距离和对应的索引
            If distance < minDistance Then
                ' Because the test is strict, the first entry found at a given distance is kept.
                ' Example: target 250,0,0 against 255,0,0 (distance 5) and 240,0,0 (distance 10)
                ' picks the first.
                minDistance = distance
                nearestIndex = kvp.Key ' 记录距离最小的颜色索引
            End If
        Next

        ' 如果没有找到完全匹配的颜色，返回最接近的颜色索引
        Return nearestIndex
    End Function
    ''' <summary>
    ''' Reads a CSV whose first line is a header and whose other lines start with index,R,G,B; any
    ''' further columns are ignored. A later line with an index already seen overwrites the earlier
    ''' colour. A blank line throws FormatException and a short line throws
    ''' IndexOutOfRangeException. A component outside 0 to 255 makes Color.FromArgb throw
    ''' ArgumentException. None of these are caught here.
    ''' </summary>
    Private Function LoadAciColorsFromFile(ByVal filePath As String) As Dictionary(Of Integer, System.Drawing.Color)
        ' 尝试读取文件并创建 ACI 颜色字典
        Dim aciColors As New Dictionary(Of Integer, System.Drawing.Color)()

        ' 检查文件是否存在
        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("ACI颜色文件未找到：" & filePath)
        End If

        ' 使用 StreamReader 读取文件
        Using reader As New StreamReader(filePath)
            ' 跳过表头部分
            reader.ReadLine() ' 假设第一行是表头，跳过

            ' 逐行读取并解析每一行的数据
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                Dim values As String() = line.Split(","c)

                Dim aciIndex As Integer = Convert.ToInt32(values(0))
                Dim red As Integer = Convert.ToInt32(values(1))
                Dim green As Integer = Convert.ToInt32(values(2))
                Dim blue As Integer = Convert.ToInt32(values(3))

                ' 将颜色添加到字典中
                aciColors(aciIndex) = System.Drawing.Color.FromArgb(red, green, blue)
            End While
        End Using

        ' 返回加载的 ACI 颜色字典
        Return aciColors
    End Function
    ''' <summary>
    ''' Entry point for a run. Each drawing method it calls opens its own transaction, nested inside
    ''' tr, so nothing is kept unless tr.Commit at the end is reached. An early Return, a missing
    ''' outline or a caught Autodesk exception leaves tr uncommitted. When tr is disposed, every
    ''' part already drawn in this run is discarded.
    ''' </summary>
    Public Sub FindPolyline()
        ' The local LastErr1 takes the result of mD8.FindD8, called with the literal key and
        ' KeyPath. A nonzero result shows the error box, calls
        ' System.Windows.Forms.Application.Exit and returns before any setting is read or anything
        ' is drawn.
        Dim LastErr1 As Integer = mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath)
        If LastErr1 <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        Else

            ' Called on every run, so settings changed between runs take effect. It runs before
            ' the Try block.
            public_value()
            ' 获取当前激活的文档和编辑器
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Dim db As Database = doc.Database
            ' 获取当前程序集路径
            Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

            ' 启动事务处理
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' 获取块表和块表记录
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Try
                    ' 选择所有具有“Extents”属性的图形
                    Dim selOpts As New PromptSelectionOptions()
                    selOpts.MessageForAdding = "请选择图形 "
                    ' Any entities may be selected. Both loops below use only Polyline objects and
                    ' ignore every other type.
                    Dim selRes As PromptSelectionResult = ed.GetSelection(selOpts)

                    If selRes.Status <> PromptStatus.OK Then
                        ed.WriteMessage(vbLf & "无法找到矩形")
                        Return
                    End If

                    Dim selSet As SelectionSet = selRes.Value
                    ' The polyline with the largest bounding-box area becomes the outer outline,
                    ' and the second largest becomes the inner outline. The area is width times
                    ' height of GeometricExtents, not the enclosed area.
                    Dim maxArea As Polyline = Nothing
                    Dim secondMaxArea As Polyline = Nothing
                    Dim maxAreaValue As Double = 0.0
                    Dim secondMaxValue As Double = 0.0

                    ' 遍历选择集，找到按外边界长宽乘积排序的第一和第二大的图形
                    For Each objId As ObjectId In selSet.GetObjectIds()
                        Dim ent As Entity = tr.GetObject(objId, OpenMode.ForRead)

                        If TypeOf ent Is Polyline Then
                            Dim poly As Polyline = TryCast(ent, Polyline)

                            ' 获取多段线的几何外边界
                            Dim geometricExtents As Extents3d = poly.GeometricExtents
                            Dim width As Double = geometricExtents.MaxPoint.X - geometricExtents.MinPoint.X
                            Dim height As Double = geometricExtents.MaxPoint.Y - geometricExtents.MinPoint.Y
                            Dim areaValue As Double = width * height ' 计算外边界长宽乘积

                            ' 比较并比较外边界长宽乘积大小
                            If maxArea Is Nothing OrElse areaValue > maxAreaValue Then
                                secondMaxArea = maxArea
                                secondMaxValue = maxAreaValue
                                maxArea = poly
                                maxAreaValue = areaValue
                            ElseIf secondMaxArea Is Nothing OrElse areaValue > secondMaxValue Then
                                secondMaxArea = poly
                                secondMaxValue = areaValue
                            End If
                        End If
                    Next

                    ' 如果没有找到足够的图形，返回
                    If maxArea Is Nothing OrElse secondMaxArea Is Nothing Then
                        ed.WriteMessage(vbLf & "无法找到图形." & vbLf)
                    Else

                        Dim otherLines As New List(Of Polyline)


                        Dim extents1 = secondMaxArea.GeometricExtents
                        Dim x3 As Double = extents1.MinPoint.X
                        Dim x4 As Double = extents1.MaxPoint.X
                        Dim y3 As Double = extents1.MaxPoint.Y
                        Dim y4 As Double = extents1.MinPoint.Y
                        ' Gaps between the outer and inner outlines: x1 on the left, x2 on the
                        ' right, y1 at the top and y2 at the bottom. They are passed to the panel
                        ' methods as valueL, valueR, valueU and valueD. Example: outer X 0..1000
                        ' and inner X 18..982 give x1 = 18 and x2 = 18.
                        Dim x1 As Double = extents1.MinPoint.X - maxArea.GeometricExtents.MinPoint.X
                        Dim x2 As Double = maxArea.GeometricExtents.MaxPoint.X - secondMaxArea.GeometricExtents.MaxPoint.X
                        Dim y1 As Double = maxArea.GeometricExtents.MaxPoint.Y - secondMaxArea.GeometricExtents.MaxPoint.Y
                        Dim y2 As Double = secondMaxArea.GeometricExtents.MinPoint.Y - maxArea.GeometricExtents.MinPoint.Y

                        ' The side and back panels use the outer outline's size. The top and
                        ' bottom panels are drawn Min_width long, the inner outline's width.
                        Dim Max_width As Double = maxArea.GeometricExtents.MaxPoint.X - maxArea.GeometricExtents.MinPoint.X
                        Dim Max_height As Double = maxArea.GeometricExtents.MaxPoint.Y - maxArea.GeometricExtents.MinPoint.Y
                        Dim Min_width As Double = secondMaxArea.GeometricExtents.MaxPoint.X - secondMaxArea.GeometricExtents.MinPoint.X
                        Dim Min_height As Double = secondMaxArea.GeometricExtents.MaxPoint.Y - secondMaxArea.GeometricExtents.MinPoint.Y

                        ' 获取用户指定的放置点
                        Dim ptOptions As New PromptPointOptions(vbLf & "请选择放置位置: " & vbLf)
                        Dim ptResult As PromptPointResult = ed.GetPoint(ptOptions)
                        If ptResult.Status <> PromptStatus.OK Then
                            Return
                        End If
                        ' Startpoint must be set before Left runs, because every panel position
                        ' derives from it. Cancelling the prompt returns before anything is drawn.
                        Startpoint = ptResult.Value

                        ' Every selected polyline that is neither outline counts as a partition,
                        ' whatever its shape or position.
                        For Each objId As ObjectId In selSet.GetObjectIds()
                            Dim ent As Entity = tr.GetObject(objId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                Dim poly As Polyline = TryCast(ent, Polyline)
                                If poly.ObjectId <> maxArea.ObjectId AndAlso poly.ObjectId <> secondMaxArea.ObjectId Then
                                    otherLines.Add(poly)
                                End If
                            End If
                        Next

                        Dim max_depth As Double = 0
                        Dim max_depth_x As Double = 0
                        For Each poly1 In otherLines
                            Dim depth_x As Double = poly1.GeometricExtents.MaxPoint.X - poly1.GeometricExtents.MinPoint.X
                            Dim depth_y As Double = poly1.GeometricExtents.MaxPoint.Y - poly1.GeometricExtents.MinPoint.Y

                            If depth_x < depth_y AndAlso depth_y > max_depth Then
                                max_depth = depth_y
                            End If
                            If depth_x > depth_y AndAlso depth_x > max_depth_x Then
                                max_depth_x = depth_x
                            End If

                        Next
                        ' These lists are fields, so without the Clear calls they would keep the
                        ' entries from the previous run and draw extra slots.
                        left_kakoukong_up.Clear()
                        left_kakoukong_lower.Clear()
                        right_kakoukong_up.Clear()
                        right_kakoukong_lower.Clear()


                        up_kakoukong_left.Clear()
                        up_kakoukong_right.Clear()
                        lower_kakoukong_left.Clear()
                        lower_kakoukong_right.Clear()


                        ' Each partition is checked against all four inner edges, within
                        ' valueRCha. A partition spanning the full inner width touches both the
                        ' left and right edges and goes into both lists. A partition touching no
                        ' edge goes into none, so the panels get no slot for it.
                        For Each poly As Polyline In otherLines
                            ' 获取多段线的几何外边界
                            Dim width_x As Double = poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                            Dim width_y As Double = poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y

                            ' 检查最小 X 坐标是否接近 x3
                            If Math.Abs(poly.GeometricExtents.MinPoint.X - extents1.MinPoint.X) < valueRCha Then
                                ' Adding y2 makes these Y values relative to the outer bottom,
                                ' which is where Left and right start drawing. Example: inner
                                ' bottom at Y 18 and outer bottom at 0 (y2 = 18), with a partition
                                ' spanning Y 400..418, give lower 400 and up 418.
                                Dim value_left_kakoukong_up As Double = poly.GeometricExtents.MaxPoint.Y - extents1.MinPoint.Y + y2
                                Dim value_left_kakoukong_lower As Double = poly.GeometricExtents.MinPoint.Y - extents1.MinPoint.Y + y2
                                left_kakoukong_up.Add(value_left_kakoukong_up)
                                left_kakoukong_lower.Add(value_left_kakoukong_lower)
                            End If

                            If Math.Abs(poly.GeometricExtents.MaxPoint.X - extents1.MaxPoint.X) < valueRCha Then
                                Dim value_right_kakoukong_up As Double = poly.GeometricExtents.MaxPoint.Y - extents1.MinPoint.Y + y2
                                Dim value_right_kakoukong_lower As Double = poly.GeometricExtents.MinPoint.Y - extents1.MinPoint.Y + y2
                                right_kakoukong_up.Add(value_right_kakoukong_up)
                                right_kakoukong_lower.Add(value_right_kakoukong_lower)
                            End If

                            If Math.Abs(poly.GeometricExtents.MaxPoint.Y - extents1.MaxPoint.Y) < valueRCha Then
                                ' No x1 is added here, because up and lower start their
                                ' Min_width-long panels at the inner outline's left edge.
                                Dim value_up_kakoukong_left As Double = poly.GeometricExtents.MinPoint.X - extents1.MinPoint.X
                                Dim value_up_kakoukong_right As Double = poly.GeometricExtents.MaxPoint.X - extents1.MinPoint.X
                                up_kakoukong_left.Add(value_up_kakoukong_left)
                                up_kakoukong_right.Add(value_up_kakoukong_right)
                            End If
                            If Math.Abs(poly.GeometricExtents.MinPoint.Y - extents1.MinPoint.Y) < valueRCha Then
                                Dim value_lower_kakoukong_left As Double = poly.GeometricExtents.MinPoint.X - extents1.MinPoint.X
                                Dim value_lower_kakoukong_right As Double = poly.GeometricExtents.MaxPoint.X - extents1.MinPoint.X
                                lower_kakoukong_left.Add(value_lower_kakoukong_left)
                                lower_kakoukong_right.Add(value_lower_kakoukong_right)
                            End If
                        Next
                        ' The order of these calls matters. right sets In_Startpoint, which every
                        ' inner panel below draws from. The inner panels read BACK_Start, which
                        ' only borban assigns.
                        Left(Max_height, Max_width, Min_height, Min_width, x1, x2, y1, y2)
                        right(Max_height, Max_width, Min_height, Min_width, x1, x2, y1, y2)
                        up(Max_height, Max_width, Min_height, Min_width, x1, x2, y1, y2)
                        lower(Max_height, Max_width, Min_height, Min_width, x1, x2, y1, y2)
                        ' Nob True skips the back panel and also suppresses the back tabs and
                        ' back-panel holes of the partitions.
                        If Not Nob Then
                            borban(Max_height, Max_width, Min_height, Min_width, x1, x2, y1, y2)
                        End If

                        ' 创建用于存放交点的集合
                        Dim interPts As New Point3dCollection()
                        Dim A_Kong As New List(Of TaggedNumber)
                        Dim A_Kong_jiao As New List(Of TaggedNumber)

                        ' 遍历所有折线，检查每个折线是否与图案相交
                        For Each poly1 As Polyline In otherLines

                            Dim extents = poly1.GeometricExtents
                            Dim width As Double = extents.MaxPoint.X - extents.MinPoint.X
                            Dim height As Double = extents.MaxPoint.Y - extents.MinPoint.Y

                            ' A partition wider than tall is horizontal. Its crossing list holds
                            ' the start and end X of each vertical partition that crosses it,
                            ' measured from this partition's left end. A Clear at the start keeps
                            ' entries from the previous partition out of the list.
                            If width > height Then
                                A_Kong.Clear()
                                A_Kong_jiao.Clear()

                                For Each poly2 As Polyline In otherLines

                                    Dim width1 As Double = poly2.GeometricExtents.MaxPoint.X - poly2.GeometricExtents.MinPoint.X
                                    Dim height1 As Double = poly2.GeometricExtents.MaxPoint.Y - poly2.GeometricExtents.MinPoint.Y
                                    If width1 < height1 Then
                                        interPts.Clear()
                                        poly1.IntersectWith(poly2, Intersect.OnBothOperands, interPts, IntPtr.Zero, IntPtr.Zero)
                                        ' Exactly four intersection points are taken as two
                                        ' rectangles crossing each other. Any other count, such as
                                        ' two points from a partition that ends inside this one,
                                        ' adds no notch.
                                        If interPts.Count = 4 Then
                                            ' Starts and ends go into separate lists with the same
                                            ' "A" tag, and Open_in_H pairs them by index.
                                            A_Kong.Add(New TaggedNumber(poly2.GeometricExtents.MinPoint.X - poly1.GeometricExtents.MinPoint.X, "A"))
                                            A_Kong_jiao.Add(New TaggedNumber(poly2.GeometricExtents.MaxPoint.X - poly1.GeometricExtents.MinPoint.X, "A"))
                                        End If
                                    End If
                                Next
                                ' 对列表进行排序
                                A_Kong.Sort(Function(x, y) x.Value.CompareTo(y.Value))
                                A_Kong_jiao.Sort(Function(x, y) x.Value.CompareTo(y.Value))


                                '  计算flf
                                Dim flf As Integer = Math.Floor(((width - Kong_BJ) - Kong_width) / back_Spacing) + 1


                                ' Kstart is the partition's lower-left corner relative to the
                                ' inner outline's lower-left corner, raised by the bottom gap y2.
                                ' The inner panel methods add
                                ' it to BACK_Start to place holes on the back panel. flf is the
                                ' back-slot count along this partition: width 900, Kong_BJ 50,
                                ' Kong_width 18 and back_Spacing 150 give Floor(832 / 150) + 1 =
                                ' 6.
                                Dim Kstart As New Point3d(poly1.GeometricExtents.MinPoint.X - secondMaxArea.GeometricExtents.MinPoint.X, poly1.GeometricExtents.MinPoint.Y - secondMaxArea.GeometricExtents.MinPoint.Y + y2, 0.0)
                                ' The partition's length becomes HIGHT and H_width its drawn
                                ' depth. x1 and x2 become the lengths of the end tabs, flf the
                                ' back-tab count, and height (its thickness) the size of its
                                ' back-panel hole.
                                Open_in_H(width, A_Kong, A_Kong_jiao, H_width, x1, x2, flf, Kstart, height)

                            End If
                            ' A partition taller than wide is vertical. A square one (width equal
                            ' to height) matches neither branch and is not drawn, although
                            ' In_Startpoint still moves on below.
                            If width < height Then
                                ' 创建用于存放交点的集合
                                A_Kong.Clear()
                                A_Kong_jiao.Clear()
                                For Each poly2 As Polyline In otherLines

                                    Dim width1 As Double = poly2.GeometricExtents.MaxPoint.X - poly2.GeometricExtents.MinPoint.X
                                    Dim height1 As Double = poly2.GeometricExtents.MaxPoint.Y - poly2.GeometricExtents.MinPoint.Y

                                    If width1 > height1 Then
                                        interPts.Clear()
                                        poly1.IntersectWith(poly2, Intersect.OnBothOperands, interPts, IntPtr.Zero, IntPtr.Zero)
                                        ' Uses the same four-point rule as the horizontal case.
                                        ' These offsets are Y values measured from this
                                        ' partition's bottom.
                                        If interPts.Count = 4 Then
                                            A_Kong.Add(New TaggedNumber(poly2.GeometricExtents.MinPoint.Y - poly1.GeometricExtents.MinPoint.Y, "A"))
                                            A_Kong_jiao.Add(New TaggedNumber(poly2.GeometricExtents.MaxPoint.Y - poly1.GeometricExtents.MinPoint.Y, "A"))
                                        End If
                                    End If
                                Next
                                '  计算flf
                                Dim flf As Integer = Math.Floor(((height - Kong_BJ) - Kong_width) / back_Spacing) + 1

                                ' For vertical partitions, x1 is added to Kstart.X here, and the
                                ' bottom gap reaches the hole later through valueD in Open_in_W.
                                ' The horizontal case does the reverse: it adds y2 to Kstart and
                                ' x1 inside Open_in_H.
                                Dim Kstart As New Point3d(poly1.GeometricExtents.MinPoint.X - secondMaxArea.GeometricExtents.MinPoint.X + x1, poly1.GeometricExtents.MinPoint.Y - secondMaxArea.GeometricExtents.MinPoint.Y, 0.0)
                                ' Back-slot positions start Kong_BJ from the partition's bottom
                                ' and repeat every back_Spacing, each Kong_width long. Example:
                                ' Kong_BJ 50, Kong_width 18 and back_Spacing 150 give 50..68,
                                ' 200..218, 350..368 and so on, flf entries in all, or none when
                                ' Nob is set.
                                Dim A_KONG_Aa_K As Double = Kong_BJ
                                Dim A_KONG_Aa_KA As Double = Kong_BJ + Kong_width
                                For q As Integer = 0 To If(Nob, -1, flf - 1) Step 1
                                    A_Kong.Add(New TaggedNumber(A_KONG_Aa_K, "K"))
                                    A_Kong_jiao.Add(New TaggedNumber(A_KONG_Aa_KA, "K"))
                                    A_KONG_Aa_K += back_Spacing
                                    A_KONG_Aa_KA = A_KONG_Aa_K + Kong_width
                                Next
                                ' 对列表进行排序
                                A_Kong.Sort(Function(x, y) x.Value.CompareTo(y.Value))
                                A_Kong_jiao.Sort(Function(x, y) x.Value.CompareTo(y.Value))

                                ' Walks backwards so that RemoveAt does not shift entries still to
                                ' be visited. A back slot starting within Kong_width before a
                                ' crossing, or within 12.0 after one, is dropped from both lists.
                                ' With fewer than two entries the loop body never runs.
                                For h As Integer = A_Kong.Count - 1 To 1 Step -1
                                    Dim item1 As TaggedNumber = A_Kong(h - 1)
                                    Dim item2 As TaggedNumber = A_Kong(h)
                                    ' Both lists are trimmed at the same index so their pairs stay
                                    ' aligned. Example with Kong_width 18: a K at 350 followed by
                                    ' an A starting at 360 (gap 10) drops the K. An A starting at
                                    ' 400 followed by a K at 410 drops that K as well.
                                    If item1.Label = "K" And item2.Label = "A" Then
                                        If item2.Value - item1.Value <= Kong_width Then
                                            A_Kong.RemoveAt(h - 1)
                                            A_Kong_jiao.RemoveAt(h - 1)
                                        End If
                                    End If
                                    If item1.Label = "A" And item2.Label = "K" Then
                                        If item2.Value - item1.Value <= 12.0 Then
                                            A_Kong.RemoveAt(h)
                                            A_Kong_jiao.RemoveAt(h)
                                        End If

                                    End If
                                Next
                                ' y1 and y2 become the top and bottom end-tab lengths, W_width the
                                ' drawn depth, and width (the partition's thickness) the size of
                                ' its back-panel holes.
                                Open_in_W(height, A_Kong, A_Kong_jiao, W_width, y1, y2, flf, Kstart, width)
                            End If

                            ' Moves the next partition drawing 2 * depth to the right. This runs
                            ' for every partition, including ones neither branch drew.
                            In_Startpoint = New Point3d(In_Startpoint.X + depth * 2, In_Startpoint.Y, 0.0)

                        Next
                        ' 提交事务
                        tr.Commit()
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only Autodesk.AutoCAD.Runtime.Exception is caught. After the message, the
                    ' Using block disposes tr without Commit, which also discards the nested panel
                    ' transactions already committed. Other exception types pass to the caller.
                    ed.WriteMessage(vbLf & "ErrorFP: " & ex.Message & vbLf)
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws the left side panel. Its front edge is the vertical line through Startpoint,
    ''' Max_height tall and centred on Startpoint.Y, and its back groove line is at Startpoint.X +
    ''' depth - back_tss. Partitions on the left list get closed slots, the top and bottom edges get
    ''' open notches valueU and valueD deep, and the back line carries back tabs. Its transaction is
    ''' nested in FindPolyline's.
    ''' </summary>
    Public Sub Left(Max_height As Double, Max_width As Double, Min_height As Double, Min_width As Double, valueL As Double, valueR As Double, valueU As Double, valueD As Double)


        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim Max_L1 As New Line(New Point3d(Startpoint.X, Startpoint.Y - Max_height / 2, 0.0), New Point3d(Startpoint.X, Startpoint.Y + Max_height / 2, 0.0))
            btr.AppendEntity(Max_L1)
            tr.AddNewlyCreatedDBObject(Max_L1, True)

            ' One slot row per left-list partition, starting Kong_BJ + H_MB from the front edge
            ' and running from the partition's bottom to its top. Each slot is Kong_width + 2 *
            ' K_K wide. Example: Kong_BJ 50, H_MB 20, Kong_width 18 and K_K 1 put the first slot
            ' at 69..89 from the front edge.
            For I As Integer = 0 To left_kakoukong_up.Count - 1 Step 1
                Dim Max_Left_kakoukong_up As Point3d = New Point3d(Startpoint.X + Kong_BJ + H_MB, Startpoint.Y - Max_height / 2 + left_kakoukong_lower(I), 0.0)
                Dim kakoukong_wigth As Double = left_kakoukong_up(I) - left_kakoukong_lower(I)


                ' 创建开口块的闭合 Polyline
                Dim Max_Left_kakoukong_up1 As New Polyline()
                Max_Left_kakoukong_up1.AddVertexAt(0, New Point2d(Max_Left_kakoukong_up.X - K_K, Max_Left_kakoukong_up.Y), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(1, New Point2d(Max_Left_kakoukong_up.X + Kong_width + K_K, Max_Left_kakoukong_up.Y), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(2, New Point2d(Max_Left_kakoukong_up.X + Kong_width + K_K, Max_Left_kakoukong_up.Y + kakoukong_wigth), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(3, New Point2d(Max_Left_kakoukong_up.X - K_K, Max_Left_kakoukong_up.Y + kakoukong_wigth), 0, 0, 0)
                Max_Left_kakoukong_up1.Closed = True ' 闭合多段线
                btr.AppendEntity(Max_Left_kakoukong_up1)
                tr.AddNewlyCreatedDBObject(Max_Left_kakoukong_up1, True)

                ' Copies step by Spacing along +X into the panel's depth, numCopies slots in all.
                ' With numCopies of 1 this loop adds nothing and only the original slot remains.
                For x As Integer = 1 To numCopies - 1 Step 1
                    Dim A_i As Double = Spacing * x

                    ' 创建副本
                    Dim copiedPolyline As Polyline = DirectCast(Max_Left_kakoukong_up1.Clone(), Polyline)

                    ' 设置副本沿 X 轴方向平移 A_i 单位
                    copiedPolyline.TransformBy(Matrix3d.Displacement(New Vector3d(A_i, 0, 0)))

                    ' 将副本添加到模型空间中
                    btr.AppendEntity(copiedPolyline)
                    tr.AddNewlyCreatedDBObject(copiedPolyline, True)
                Next
            Next
            '开口块左上
            Dim Max_L_up1_Top As New Line(New Point3d(Startpoint.X, Startpoint.Y + Max_height / 2, 0.0), New Point3d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y + Max_height / 2, 0.0))
            btr.AppendEntity(Max_L_up1_Top)
            tr.AddNewlyCreatedDBObject(Max_L_up1_Top, True)
            Dim pline_1_Out_up As New Polyline()
            pline_1_Out_up.AddVertexAt(0, New Point2d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y + Max_height / 2), 0, 0, 0)
            ' The notch is open at the top edge and valueU deep, the top gap between the two
            ' outlines. The top panel's tabs drawn by up sit at the same positions but are 2 * K_K
            ' narrower.
            pline_1_Out_up.AddVertexAt(1, New Point2d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y + Max_height / 2 - valueU), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(2, New Point2d(Startpoint.X + Kong_BJ + Kong_width + K_K, Startpoint.Y + Max_height / 2 - valueU), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(3, New Point2d(Startpoint.X + Kong_BJ + Kong_width + K_K, Startpoint.Y + Max_height / 2), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_up)
            tr.AddNewlyCreatedDBObject(pline_1_Out_up, True)
            Dim A_KONG_L_White_up As Double = Startpoint.X + Kong_BJ + Kong_width + K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_up As Polyline = DirectCast(pline_1_Out_up.Clone(), Polyline)


                ' 设置副本沿 X 轴方向平移 Spacing * i 单位
                copied_pline_1_Out_up.TransformBy(Matrix3d.Displacement(New Vector3d(Spacing * i, 0, 0)))
                btr.AppendEntity(copied_pline_1_Out_up)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_up, True)

                Dim MAX_KAKOU_Left_top As New Line(New Point3d(A_KONG_L_White_up, Startpoint.Y + Max_height / 2, 0.0), New Point3d(A_KONG_L_White_up + (Spacing - Kong_width - (K_K * 2)), Startpoint.Y + Max_height / 2, 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_top)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_top, True)
                A_KONG_L_White_up += Spacing
            Next

            ' A_KONG_L_White_up now lies just past the last notch, so this line joins the edge to
            ' the groove line.
            Dim t_c_Line As New Line(New Point3d(A_KONG_L_White_up, Startpoint.Y + Max_height / 2, 0.0), New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y + Max_height / 2, 0.0))
            btr.AppendEntity(t_c_Line)
            tr.AddNewlyCreatedDBObject(t_c_Line, True)
            '开口块左下
            Dim Max_L_L As New Line(New Point3d(Startpoint.X, Startpoint.Y - Max_height / 2, 0.0), New Point3d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y - Max_height / 2, 0.0))
            btr.AppendEntity(Max_L_L)
            tr.AddNewlyCreatedDBObject(Max_L_L, True)
            Dim pline_1_Out_lower As New Polyline()
            pline_1_Out_lower.AddVertexAt(0, New Point2d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y - Max_height / 2), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(1, New Point2d(Startpoint.X + Kong_BJ - K_K, Startpoint.Y - Max_height / 2 + valueD), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(2, New Point2d(Startpoint.X + Kong_BJ + Kong_width + K_K, Startpoint.Y - Max_height / 2 + valueD), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(3, New Point2d(Startpoint.X + Kong_BJ + Kong_width + K_K, Startpoint.Y - Max_height / 2), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_lower)
            tr.AddNewlyCreatedDBObject(pline_1_Out_lower, True)
            Dim A_KONG_L_White_lower As Double = Startpoint.X + Kong_BJ + Kong_width + K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_lower As Polyline = DirectCast(pline_1_Out_lower.Clone(), Polyline)
                copied_pline_1_Out_lower.TransformBy(Matrix3d.Displacement(New Vector3d(Spacing * i, 0, 0)))
                btr.AppendEntity(copied_pline_1_Out_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_lower, True)
                Dim MAX_KAKOU_Left_lower As New Line(New Point3d(A_KONG_L_White_lower, Startpoint.Y - Max_height / 2, 0.0), New Point3d(A_KONG_L_White_lower + (Spacing - Kong_width - (K_K * 2)), Startpoint.Y - Max_height / 2, 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_lower)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_lower, True)
                A_KONG_L_White_lower += Spacing
            Next

            Dim t_c_Line1_lower As New Line(New Point3d(A_KONG_L_White_lower, Startpoint.Y - Max_height / 2, 0.0), New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y - Max_height / 2, 0.0))
            btr.AppendEntity(t_c_Line1_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line1_lower, True)
            ' The back line starts with a plain stretch Kong_BJ long below the first back tab.
            Dim t_c_Line2_lower As New Line(New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y - Max_height / 2, 0.0), New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y - Max_height / 2 + Kong_BJ, 0.0))
            btr.AppendEntity(t_c_Line2_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line2_lower, True)
            '开口块后
            Dim pline_BACK As New Polyline()
            ' The back tab is Kong_width tall and reaches back_tss from the groove line out to
            ' Startpoint.X + depth, without K_K. borban cuts the matching notch in the back panel
            ' 2 * K_K wider, starting Kong_BJ - K_K above the bottom.
            pline_BACK.AddVertexAt(0, New Point2d(Startpoint.X + depth - back_tss, Startpoint.Y - Max_height / 2 + Kong_BJ), 0, 0, 0) 'back_tss
            pline_BACK.AddVertexAt(1, New Point2d((Startpoint.X + depth), Startpoint.Y - Max_height / 2 + Kong_BJ), 0, 0, 0)
            pline_BACK.AddVertexAt(2, New Point2d((Startpoint.X + depth), Startpoint.Y - Max_height / 2 + Kong_BJ + Kong_width), 0, 0, 0)
            pline_BACK.AddVertexAt(3, New Point2d((Startpoint.X + depth - back_tss), Startpoint.Y - Max_height / 2 + Kong_BJ + Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_BACK)
            tr.AddNewlyCreatedDBObject(pline_BACK, True)
            ' Back-tab count along the height. Example: Max_height 720, Kong_BJ 50, Kong_width 18
            ' and back_Spacing 150 give Floor(652 / 150) + 1 = 5. borban uses the same formula for
            ' its left and right edges, so the tab and notch counts match.
            Dim flf As Integer = Math.Floor(((Max_height - Kong_BJ) - Kong_width) / back_Spacing) + 1
            Dim aif As Double = Startpoint.Y - Max_height / 2 + Kong_BJ + Kong_width
            For WW As Integer = 1 To flf - 1 Step 1

                Dim copied_pline_BACK As Polyline = DirectCast(pline_BACK.Clone(), Polyline)
                copied_pline_BACK.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, back_Spacing * WW, 0.0)))
                btr.AppendEntity(copied_pline_BACK)
                tr.AddNewlyCreatedDBObject(copied_pline_BACK, True)

                ' Each gap line runs from the top of one tab to the bottom of the next,
                ' back_Spacing - Kong_width long.
                Dim L_White As New Line(New Point3d(Startpoint.X + depth - back_tss, aif, 0.0), New Point3d(Startpoint.X + depth - back_tss, aif + back_Spacing - Kong_width, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next

            ' aif now lies past the last tab, so this line closes the back line up to the panel's
            ' top.
            Dim L_White2 As New Line(New Point3d(Startpoint.X + depth - back_tss, aif, 0.0), New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y + Max_height / 2, 0.0))
            btr.AppendEntity(L_White2)
            tr.AddNewlyCreatedDBObject(L_White2, True)
            '标注开始的代码
            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d
            ' Two dimensions are drawn. The first measures depth - back_tss, from the front edge
            ' to the groove line, with text depth/2 above the top. The second measures the full
            ' height, with text depth/2 left of the front edge; Rotation of π/2 makes it measure
            ' along Y.
            ac_width_start = New Point3d(Startpoint.X, Startpoint.Y + Max_height / 2, 0.0)
            ac_width_end = New Point3d(Startpoint.X + depth - back_tss, Startpoint.Y + Max_height / 2, 0.0)
            ac_width_ot = New Point3d(Startpoint.X + depth / 2, Startpoint.Y + Max_height / 2 + depth / 2, 0.0)
            ac_height_start = New Point3d(Startpoint.X, Startpoint.Y - Max_height / 2, 0.0)
            ac_height_end = New Point3d(Startpoint.X, Startpoint.Y + Max_height / 2, 0.0)
            ac_height_ot = New Point3d(Startpoint.X - depth / 2, Startpoint.Y, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_width_start
            rotatedDimension3.TextPosition = ac_width_ot
            rotatedDimension3.XLine2Point = ac_width_end
            rotatedDimension3.DimLinePoint = ac_width_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_height_start
            rotatedDimension4.TextPosition = ac_height_ot
            rotatedDimension4.XLine2Point = ac_height_end
            rotatedDimension4.DimLinePoint = ac_height_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Draws the right side panel as a mirror image of Left. Its back edge is at middle_Point.X and
    ''' its front edge depth further right, so slots, notches and copies step in -X from the front.
    ''' After committing, it sets In_Startpoint, which the partition drawings start from.
    ''' </summary>
    Public Sub right(Max_height As Double, Max_width As Double, Min_height As Double, Min_width As Double, valueL As Double, valueR As Double, valueU As Double, valueD As Double)

        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' 计算中点
            Dim middle_Point As New Point3d(Startpoint.X + depth * 2 + Max_width + depth, Startpoint.Y, 0.0)
            Dim Max_L1 As New Line(New Point3d(middle_Point.X + depth, middle_Point.Y - Max_height / 2, 0.0), New Point3d(middle_Point.X + depth, middle_Point.Y + Max_height / 2, 0.0))
            btr.AppendEntity(Max_L1)
            tr.AddNewlyCreatedDBObject(Max_L1, True)

            For I As Integer = 0 To right_kakoukong_up.Count - 1 Step 1
                ' Slots start Kong_BJ + H_MB in from the front edge at middle_Point.X + depth and
                ' extend towards -X.
                Dim Max_Left_kakoukong_up As Point3d = New Point3d(middle_Point.X + depth - Kong_BJ - H_MB, Startpoint.Y - Max_height / 2 + right_kakoukong_lower(I), 0.0)
                Dim kakoukong_wigth As Double = right_kakoukong_up(I) - right_kakoukong_lower(I)

                Dim Max_Left_kakoukong_up1 As New Polyline()
                Max_Left_kakoukong_up1.AddVertexAt(0, New Point2d(Max_Left_kakoukong_up.X + K_K, Max_Left_kakoukong_up.Y), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(1, New Point2d(Max_Left_kakoukong_up.X - Kong_width - K_K, Max_Left_kakoukong_up.Y), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(2, New Point2d(Max_Left_kakoukong_up.X - Kong_width - K_K, Max_Left_kakoukong_up.Y + kakoukong_wigth), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(3, New Point2d(Max_Left_kakoukong_up.X + K_K, Max_Left_kakoukong_up.Y + kakoukong_wigth), 0, 0, 0)
                Max_Left_kakoukong_up1.Closed = True ' 闭合多段线
                btr.AppendEntity(Max_Left_kakoukong_up1)
                tr.AddNewlyCreatedDBObject(Max_Left_kakoukong_up1, True)

                For x As Integer = 1 To numCopies - 1 Step 1
                    Dim A_i As Double = Spacing * x * (-1)

                    ' 创建副本
                    Dim copiedPolyline As Polyline = DirectCast(Max_Left_kakoukong_up1.Clone(), Polyline)

                    ' 设置副本沿 X 轴方向平移 A_i 单位
                    copiedPolyline.TransformBy(Matrix3d.Displacement(New Vector3d(A_i, 0, 0)))

                    ' 将副本添加到模型空间中
                    btr.AppendEntity(copiedPolyline)
                    tr.AddNewlyCreatedDBObject(copiedPolyline, True)
                Next
            Next


            Dim Max_L_up1_Top As New Line(New Point3d(middle_Point.X + depth, middle_Point.Y + Max_height / 2, 0.0), New Point3d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y + Max_height / 2, 0.0))
            btr.AppendEntity(Max_L_up1_Top)
            tr.AddNewlyCreatedDBObject(Max_L_up1_Top, True)
            '开口块左上

            Dim pline_1_Out_up As New Polyline()
            pline_1_Out_up.AddVertexAt(0, New Point2d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y + Max_height / 2), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(1, New Point2d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y + Max_height / 2 - valueU), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(2, New Point2d(middle_Point.X + depth - Kong_BJ - Kong_width - K_K, middle_Point.Y + Max_height / 2 - valueU), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(3, New Point2d(middle_Point.X + depth - Kong_BJ - Kong_width - K_K, middle_Point.Y + Max_height / 2), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_up)
            tr.AddNewlyCreatedDBObject(pline_1_Out_up, True)

            Dim A_KONG_L_White_up As Double = middle_Point.X + depth - Kong_BJ - Kong_width - K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_up As Polyline = DirectCast(pline_1_Out_up.Clone(), Polyline)
                copied_pline_1_Out_up.TransformBy(Matrix3d.Displacement(New Vector3d(Spacing * i * (-1), 0, 0)))
                btr.AppendEntity(copied_pline_1_Out_up)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_up, True)

                Dim MAX_KAKOU_Left_top As New Line(New Point3d(A_KONG_L_White_up, middle_Point.Y + Max_height / 2, 0.0), New Point3d(A_KONG_L_White_up - (Spacing - Kong_width - (K_K * 2)), middle_Point.Y + Max_height / 2, 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_top)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_top, True)
                A_KONG_L_White_up -= Spacing
            Next

            ' Joins the end of the last top notch to the groove line at middle_Point.X + back_tss.
            Dim t_c_Line As New Line(New Point3d(A_KONG_L_White_up, middle_Point.Y + Max_height / 2, 0.0), New Point3d(middle_Point.X + back_tss, middle_Point.Y + Max_height / 2, 0.0))
            btr.AppendEntity(t_c_Line)
            tr.AddNewlyCreatedDBObject(t_c_Line, True)
            '开口块左下
            Dim Max_L_L As New Line(New Point3d(middle_Point.X + depth, middle_Point.Y - Max_height / 2, 0.0), New Point3d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y - Max_height / 2, 0.0))
            btr.AppendEntity(Max_L_L)
            tr.AddNewlyCreatedDBObject(Max_L_L, True)
            Dim pline_1_Out_lower As New Polyline()
            pline_1_Out_lower.AddVertexAt(0, New Point2d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y - Max_height / 2), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(1, New Point2d(middle_Point.X + depth - Kong_BJ + K_K, middle_Point.Y - Max_height / 2 + valueD), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(2, New Point2d(middle_Point.X + depth - Kong_BJ - Kong_width - K_K, middle_Point.Y - Max_height / 2 + valueD), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(3, New Point2d(middle_Point.X + depth - Kong_BJ - Kong_width - K_K, middle_Point.Y - Max_height / 2), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_lower)
            tr.AddNewlyCreatedDBObject(pline_1_Out_lower, True)
            Dim A_KONG_L_White_lower As Double = middle_Point.X + depth - Kong_BJ - Kong_width - K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_lower As Polyline = DirectCast(pline_1_Out_lower.Clone(), Polyline)
                copied_pline_1_Out_lower.TransformBy(Matrix3d.Displacement(New Vector3d(Spacing * i * (-1), 0, 0)))
                btr.AppendEntity(copied_pline_1_Out_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_lower, True)
                Dim MAX_KAKOU_Left_lower As New Line(New Point3d(A_KONG_L_White_lower, middle_Point.Y - Max_height / 2, 0.0), New Point3d(A_KONG_L_White_lower - (Spacing - Kong_width - (K_K * 2)), middle_Point.Y - Max_height / 2, 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_lower)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_lower, True)
                A_KONG_L_White_lower -= Spacing
            Next

            Dim t_c_Line1_lower As New Line(New Point3d(A_KONG_L_White_lower, middle_Point.Y - Max_height / 2, 0.0), New Point3d(middle_Point.X + back_tss, middle_Point.Y - Max_height / 2, 0.0))
            btr.AppendEntity(t_c_Line1_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line1_lower, True)
            ' middle_Point.Y equals Startpoint.Y, so either one gives the same coordinates in this
            ' method.
            Dim t_c_Line2_lower As New Line(New Point3d(middle_Point.X + back_tss, Startpoint.Y - Max_height / 2, 0.0), New Point3d(middle_Point.X + back_tss, middle_Point.Y - Max_height / 2 + Kong_BJ, 0.0))
            btr.AppendEntity(t_c_Line2_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line2_lower, True)
            '开口块后
            Dim pline_BACK As New Polyline()
            ' The back tab reaches from the groove line at middle_Point.X + back_tss out to the
            ' back edge at middle_Point.X.
            pline_BACK.AddVertexAt(0, New Point2d(middle_Point.X + back_tss, Startpoint.Y - Max_height / 2 + Kong_BJ), 0, 0, 0) 'back_tss
            pline_BACK.AddVertexAt(1, New Point2d((middle_Point.X), Startpoint.Y - Max_height / 2 + Kong_BJ), 0, 0, 0)
            pline_BACK.AddVertexAt(2, New Point2d((middle_Point.X), Startpoint.Y - Max_height / 2 + Kong_BJ + Kong_width), 0, 0, 0)
            pline_BACK.AddVertexAt(3, New Point2d((middle_Point.X + back_tss), Startpoint.Y - Max_height / 2 + Kong_BJ + Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_BACK)
            tr.AddNewlyCreatedDBObject(pline_BACK, True)

            Dim flf As Integer = Math.Floor(((Max_height - Kong_BJ) - Kong_width) / back_Spacing) + 1

            Dim aif As Double = middle_Point.Y - Max_height / 2 + Kong_BJ + Kong_width
            For WW As Integer = 1 To flf - 1 Step 1

                Dim copied_pline_BACK As Polyline = DirectCast(pline_BACK.Clone(), Polyline)
                copied_pline_BACK.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, back_Spacing * WW, 0.0)))
                btr.AppendEntity(copied_pline_BACK)
                tr.AddNewlyCreatedDBObject(copied_pline_BACK, True)

                Dim L_White As New Line(New Point3d(middle_Point.X + back_tss, aif, 0.0), New Point3d(middle_Point.X + back_tss, aif + back_Spacing - Kong_width, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next

            Dim L_White2 As New Line(New Point3d(middle_Point.X + back_tss, aif, 0.0), New Point3d(middle_Point.X + back_tss, middle_Point.Y + Max_height / 2, 0.0))
            btr.AppendEntity(L_White2)
            tr.AddNewlyCreatedDBObject(L_White2, True)

            '标注开始的代码
            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d
            ac_width_start = New Point3d(middle_Point.X + back_tss, middle_Point.Y + Max_height / 2, 0.0)
            ac_width_end = New Point3d(middle_Point.X + depth, middle_Point.Y + Max_height / 2, 0.0)
            ac_width_ot = New Point3d(middle_Point.X + depth / 2, middle_Point.Y + Max_height / 2 + depth / 2, 0.0)
            ac_height_start = New Point3d(middle_Point.X + back_tss, middle_Point.Y - Max_height / 2, 0.0)
            ac_height_end = New Point3d(middle_Point.X + back_tss, middle_Point.Y + Max_height / 2, 0.0)
            ' The height text sits depth/2 left of the back edge, in the gap between this panel
            ' and the back panel.
            ac_height_ot = New Point3d(middle_Point.X - depth / 2, middle_Point.Y, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_width_start
            rotatedDimension3.TextPosition = ac_width_ot
            rotatedDimension3.XLine2Point = ac_width_end
            rotatedDimension3.DimLinePoint = ac_width_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20           '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_height_start
            rotatedDimension4.TextPosition = ac_height_ot
            rotatedDimension4.XLine2Point = ac_height_end
            rotatedDimension4.DimLinePoint = ac_height_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)
            tr.Commit()
            ' Assigned after Commit. The first partition starts 1000 to the right of this panel's
            ' front edge, level with the side panels' bottom.
            In_Startpoint = New Point3d(middle_Point.X + depth + 1000, middle_Point.Y - Max_height / 2, 0.0)
        End Using
    End Sub

    ''' <summary>
    ''' Draws the top panel above the side panels. min_point1 sits 2 * depth right of Startpoint and
    ''' depth above the side panels' top. The front edge is the Min_width-long line at min_point1.Y
    ''' + depth, and the back groove line is at min_point1.Y + back_tss. Partition slots come from
    ''' the up lists, end tabs stick out valueL and valueR beyond its ends, and back tabs run along
    ''' +X.
    ''' </summary>
    Public Sub up(Max_height As Double, Max_width As Double, Min_height As Double, Min_width As Double, valueL As Double, valueR As Double, valueU As Double, valueD As Double)


        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim min_point1 As Point3d = New Point3d(Startpoint.X + depth * 2, Startpoint.Y + Max_height / 2 + depth, 0.0)


            Dim Max_L1 As New Line(New Point3d(min_point1.X, min_point1.Y + depth, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y + depth, 0.0))
            btr.AppendEntity(Max_L1)
            tr.AddNewlyCreatedDBObject(Max_L1, True)

            For I As Integer = 0 To up_kakoukong_left.Count - 1 Step 1
                ' A slot row per up-list partition, starting Kong_BJ + H_MB below the front edge
                ' and as wide as the partition's thickness. Copies step in -Y toward the back.
                ' Example: Kong_BJ 50, H_MB 20, K_K 1 and Kong_width 18 place the first slot
                ' 69..89 below the front edge.
                Dim min_Left_kakoukong_up As Point3d = New Point3d(min_point1.X + up_kakoukong_left(I), min_point1.Y + depth - Kong_BJ - H_MB, 0.0)
                Dim kakoukong_wigth As Double = up_kakoukong_right(I) - up_kakoukong_left(I)


                ' 创建开口块的闭合 Polyline
                Dim Max_Left_kakoukong_up1 As New Polyline()
                Max_Left_kakoukong_up1.AddVertexAt(0, New Point2d(min_Left_kakoukong_up.X, min_Left_kakoukong_up.Y + K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(1, New Point2d(min_Left_kakoukong_up.X + kakoukong_wigth, min_Left_kakoukong_up.Y + K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(2, New Point2d(min_Left_kakoukong_up.X + kakoukong_wigth, min_Left_kakoukong_up.Y - Kong_width - K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(3, New Point2d(min_Left_kakoukong_up.X, min_Left_kakoukong_up.Y - Kong_width - K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.Closed = True ' 闭合多段线
                btr.AppendEntity(Max_Left_kakoukong_up1)
                tr.AddNewlyCreatedDBObject(Max_Left_kakoukong_up1, True)

                For x As Integer = 1 To numCopies - 1 Step 1
                    Dim A_i As Double = Spacing * x * (-1)

                    ' 创建副本
                    Dim copiedPolyline As Polyline = DirectCast(Max_Left_kakoukong_up1.Clone(), Polyline)

                    ' 设置副本沿 Y 轴方向平移 A_i 单位
                    copiedPolyline.TransformBy(Matrix3d.Displacement(New Vector3d(0, A_i, 0)))

                    ' 将副本添加到模型空间中
                    btr.AppendEntity(copiedPolyline)
                    tr.AddNewlyCreatedDBObject(copiedPolyline, True)
                Next
            Next

            '开口块左上
            Dim Max_L_up1_Top As New Line(New Point3d(min_point1.X, min_point1.Y + depth, 0.0), New Point3d(min_point1.X, min_point1.Y + depth - Kong_BJ, 0.0))
            btr.AppendEntity(Max_L_up1_Top)
            tr.AddNewlyCreatedDBObject(Max_L_up1_Top, True)

            Dim pline_1_Out_up As New Polyline()
            pline_1_Out_up.AddVertexAt(0, New Point2d(min_point1.X, min_point1.Y + depth - Kong_BJ), 0, 0, 0)
            ' The tab points outward (-X), is valueL long and Kong_width high, and has no K_K. Its
            ' position matches the top-edge notch Left draws Kong_BJ - K_K from the front.
            pline_1_Out_up.AddVertexAt(1, New Point2d(min_point1.X - valueL, min_point1.Y + depth - Kong_BJ), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(2, New Point2d(min_point1.X - valueL, min_point1.Y + depth - Kong_BJ - Kong_width), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(3, New Point2d(min_point1.X, min_point1.Y + depth - Kong_BJ - Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_up)
            tr.AddNewlyCreatedDBObject(pline_1_Out_up, True)

            ' Gap lines are Spacing - Kong_width long, with no K_K, because these tabs are not
            ' widened.
            Dim A_KONG_L_White_up As Double = min_point1.Y + depth - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_up As Polyline = DirectCast(pline_1_Out_up.Clone(), Polyline)


                ' 设置副本沿 Y 轴方向平移 Spacing * i 单位
                copied_pline_1_Out_up.TransformBy(Matrix3d.Displacement(New Vector3d(0, i * (-1) * Spacing, 0)))
                btr.AppendEntity(copied_pline_1_Out_up)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_up, True)

                Dim MAX_KAKOU_Left_top As New Line(New Point3d(min_point1.X, A_KONG_L_White_up, 0.0), New Point3d(min_point1.X, A_KONG_L_White_up - (Spacing - Kong_width), 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_top)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_top, True)

                A_KONG_L_White_up -= Spacing
            Next

            ' Joins the end of the last tab to the groove line at min_point1.Y + back_tss.
            Dim t_c_Line As New Line(New Point3d(min_point1.X, A_KONG_L_White_up, 0.0), New Point3d(min_point1.X, min_point1.Y + back_tss, 0.0))
            btr.AppendEntity(t_c_Line)
            tr.AddNewlyCreatedDBObject(t_c_Line, True)
            '开口块左下
            Dim Max_L_L As New Line(New Point3d(min_point1.X + Min_width, min_point1.Y + depth, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y + depth - Kong_BJ, 0.0))
            btr.AppendEntity(Max_L_L)
            tr.AddNewlyCreatedDBObject(Max_L_L, True)

            Dim pline_1_Out_lower As New Polyline()
            pline_1_Out_lower.AddVertexAt(0, New Point2d(min_point1.X + Min_width, min_point1.Y + depth - Kong_BJ), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(1, New Point2d(min_point1.X + Min_width + valueR, min_point1.Y + depth - Kong_BJ), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(2, New Point2d(min_point1.X + Min_width + valueR, min_point1.Y + depth - Kong_BJ - Kong_width), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(3, New Point2d(min_point1.X + Min_width, min_point1.Y + depth - Kong_BJ - Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_lower)
            tr.AddNewlyCreatedDBObject(pline_1_Out_lower, True)

            Dim A_KONG_L_White_lower As Double = min_point1.Y + depth - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_lower As Polyline = DirectCast(pline_1_Out_lower.Clone(), Polyline)

                ' 设置副本沿 Y 轴方向平移 Spacing * i 单位
                copied_pline_1_Out_lower.TransformBy(Matrix3d.Displacement(New Vector3d(0, i * (-1) * Spacing, 0)))
                btr.AppendEntity(copied_pline_1_Out_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_lower, True)

                Dim MAX_KAKOU_Left_lower As New Line(New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower, 0.0), New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower - (Spacing - Kong_width), 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_lower)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_lower, True)

                A_KONG_L_White_lower -= Spacing
            Next

            Dim t_c_Line1_lower As New Line(New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y + back_tss, 0.0))
            btr.AppendEntity(t_c_Line1_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line1_lower, True)
            ' The groove line starts with a plain stretch Kong_BJ long before the first back tab.
            Dim t_c_Line2_lower As New Line(New Point3d(min_point1.X, min_point1.Y + back_tss, 0.0), New Point3d(min_point1.X + Kong_BJ, min_point1.Y + back_tss, 0.0))
            btr.AppendEntity(t_c_Line2_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line2_lower, True)
            '开口块后
            Dim pline_BACK As New Polyline()
            ' The back tab reaches from the groove line to the back edge at min_point1.Y and is
            ' Kong_width long along X. borban's top-edge notches start Kong_BJ - K_K from the
            ' inner outline's left edge, so they line up with these tabs.
            pline_BACK.AddVertexAt(0, New Point2d(min_point1.X + Kong_BJ, min_point1.Y + back_tss), 0, 0, 0) 'back_tss
            pline_BACK.AddVertexAt(1, New Point2d(min_point1.X + Kong_BJ, min_point1.Y), 0, 0, 0)
            pline_BACK.AddVertexAt(2, New Point2d(min_point1.X + Kong_BJ + Kong_width, min_point1.Y), 0, 0, 0)
            pline_BACK.AddVertexAt(3, New Point2d(min_point1.X + Kong_BJ + Kong_width, min_point1.Y + back_tss), 0, 0, 0)
            btr.AppendEntity(pline_BACK)
            tr.AddNewlyCreatedDBObject(pline_BACK, True)

            ' Example: Min_width 964, Kong_BJ 50, Kong_width 18 and back_Spacing 150 give
            ' Floor(896 / 150) + 1 = 6 back tabs. borban uses the same formula for the top and
            ' bottom edges of the back panel.
            Dim flf As Integer = Math.Floor(((Min_width - Kong_BJ) - Kong_width) / back_Spacing) + 1

            Dim aif As Double = min_point1.X + Kong_BJ + Kong_width
            For WW As Integer = 1 To flf - 1 Step 1

                Dim copied_pline_BACK As Polyline = DirectCast(pline_BACK.Clone(), Polyline)
                copied_pline_BACK.TransformBy(Matrix3d.Displacement(New Vector3d(back_Spacing * WW, 0.0, 0.0)))
                btr.AppendEntity(copied_pline_BACK)
                tr.AddNewlyCreatedDBObject(copied_pline_BACK, True)

                Dim L_White As New Line(New Point3d(aif, min_point1.Y + back_tss, 0.0), New Point3d(aif + back_Spacing - Kong_width, min_point1.Y + back_tss, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next

            Dim L_White2 As New Line(New Point3d(aif, min_point1.Y + back_tss, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y + back_tss, 0.0))
            btr.AppendEntity(L_White2)
            tr.AddNewlyCreatedDBObject(L_White2, True)
            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d
            ' The width dimension runs along the front edge, Min_width long. The vertical
            ' dimension measures from the groove line to the front edge, depth - back_tss.
            ac_width_start = New Point3d(min_point1.X, min_point1.Y + depth, 0.0)
            ac_width_end = New Point3d(min_point1.X + Min_width, min_point1.Y + depth, 0.0)
            ac_width_ot = New Point3d(min_point1.X + Min_width / 2, min_point1.Y + depth + depth / 2, 0.0)
            ac_height_start = New Point3d(min_point1.X, min_point1.Y + back_tss, 0.0)
            ac_height_end = New Point3d(min_point1.X, min_point1.Y + depth, 0.0)
            ac_height_ot = New Point3d(min_point1.X - depth / 2, min_point1.Y + depth / 2, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_width_start
            rotatedDimension3.TextPosition = ac_width_ot
            rotatedDimension3.XLine2Point = ac_width_end
            rotatedDimension3.DimLinePoint = ac_width_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20            '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_height_start
            rotatedDimension4.TextPosition = ac_height_ot
            rotatedDimension4.XLine2Point = ac_height_end
            rotatedDimension4.DimLinePoint = ac_height_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws the bottom panel below the side panels as a mirror of up in Y. min_point1 is 2 * depth
    ''' to the right of Startpoint and depth below the side panels' bottom. The front edge is at
    ''' min_point1.Y - depth and the back groove line at min_point1.Y - back_tss.
    ''' </summary>
    Public Sub lower(Max_height As Double, Max_width As Double, Min_height As Double, Min_width As Double, valueL As Double, valueR As Double, valueU As Double, valueD As Double)


        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Example: Startpoint.Y 0, Max_height 720, depth 560 and back_tss 18 give a side-panel
            ' bottom at -360, min_point1.Y at -920, the front edge at -1480 and the groove line at
            ' -938.
            Dim min_point1 As Point3d = New Point3d(Startpoint.X + depth * 2, Startpoint.Y - Max_height / 2 - depth, 0.0)

            Dim Max_L1 As New Line(New Point3d(min_point1.X, min_point1.Y - depth, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y - depth, 0.0))
            btr.AppendEntity(Max_L1)
            tr.AddNewlyCreatedDBObject(Max_L1, True)

            For I As Integer = 0 To lower_kakoukong_left.Count - 1 Step 1
                ' Slots start Kong_BJ + H_MB above the front edge, and copies step in +Y toward
                ' the back.
                Dim min_Left_kakoukong_up As Point3d = New Point3d(min_point1.X + lower_kakoukong_left(I), min_point1.Y - depth + Kong_BJ + H_MB, 0.0)
                Dim kakoukong_wigth As Double = lower_kakoukong_right(I) - lower_kakoukong_left(I)


                ' 创建开口块的闭合 Polyline
                Dim Max_Left_kakoukong_up1 As New Polyline()
                Max_Left_kakoukong_up1.AddVertexAt(0, New Point2d(min_Left_kakoukong_up.X, min_Left_kakoukong_up.Y - K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(1, New Point2d(min_Left_kakoukong_up.X + kakoukong_wigth, min_Left_kakoukong_up.Y - K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(2, New Point2d(min_Left_kakoukong_up.X + kakoukong_wigth, min_Left_kakoukong_up.Y + Kong_width + K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.AddVertexAt(3, New Point2d(min_Left_kakoukong_up.X, min_Left_kakoukong_up.Y + Kong_width + K_K), 0, 0, 0)
                Max_Left_kakoukong_up1.Closed = True ' 闭合多段线
                btr.AppendEntity(Max_Left_kakoukong_up1)
                tr.AddNewlyCreatedDBObject(Max_Left_kakoukong_up1, True)

                For x As Integer = 1 To numCopies - 1 Step 1
                    Dim A_i As Double = Spacing * x

                    ' 创建副本
                    Dim copiedPolyline As Polyline = DirectCast(Max_Left_kakoukong_up1.Clone(), Polyline)

                    ' 设置副本沿 Y 轴方向平移 A_i 单位
                    copiedPolyline.TransformBy(Matrix3d.Displacement(New Vector3d(0, A_i, 0)))

                    ' 将副本添加到模型空间中
                    btr.AppendEntity(copiedPolyline)
                    tr.AddNewlyCreatedDBObject(copiedPolyline, True)
                Next
            Next
            '开口块左上
            Dim Max_L_up1_Top As New Line(New Point3d(min_point1.X, min_point1.Y - depth, 0.0), New Point3d(min_point1.X, min_point1.Y - depth + Kong_BJ, 0.0))
            btr.AppendEntity(Max_L_up1_Top)
            tr.AddNewlyCreatedDBObject(Max_L_up1_Top, True)
            Dim pline_1_Out_up As New Polyline()
            pline_1_Out_up.AddVertexAt(0, New Point2d(min_point1.X, min_point1.Y - depth + Kong_BJ), 0, 0, 0)
            ' The tab points outward (-X), valueL long, and matches the bottom-edge notches Left
            ' cuts.
            pline_1_Out_up.AddVertexAt(1, New Point2d(min_point1.X - valueL, min_point1.Y - depth + Kong_BJ), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(2, New Point2d(min_point1.X - valueL, min_point1.Y - depth + Kong_BJ + Kong_width), 0, 0, 0)
            pline_1_Out_up.AddVertexAt(3, New Point2d(min_point1.X, min_point1.Y - depth + Kong_BJ + Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_up)
            tr.AddNewlyCreatedDBObject(pline_1_Out_up, True)

            Dim A_KONG_L_White_up As Double = min_point1.Y - depth + Kong_BJ + Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_up As Polyline = DirectCast(pline_1_Out_up.Clone(), Polyline)


                ' 设置副本沿 Y 轴方向平移 Spacing * i 单位
                copied_pline_1_Out_up.TransformBy(Matrix3d.Displacement(New Vector3d(0, i * Spacing, 0)))
                btr.AppendEntity(copied_pline_1_Out_up)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_up, True)

                Dim MAX_KAKOU_Left_top As New Line(New Point3d(min_point1.X, A_KONG_L_White_up, 0.0), New Point3d(min_point1.X, A_KONG_L_White_up + (Spacing - Kong_width), 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_top)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_top, True)

                A_KONG_L_White_up += Spacing
            Next

            Dim t_c_Line As New Line(New Point3d(min_point1.X, A_KONG_L_White_up, 0.0), New Point3d(min_point1.X, min_point1.Y - back_tss, 0.0))
            btr.AppendEntity(t_c_Line)
            tr.AddNewlyCreatedDBObject(t_c_Line, True)
            '开口块左下
            Dim Max_L_L As New Line(New Point3d(min_point1.X + Min_width, min_point1.Y - depth, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y - depth + Kong_BJ, 0.0))
            btr.AppendEntity(Max_L_L)
            tr.AddNewlyCreatedDBObject(Max_L_L, True)

            Dim pline_1_Out_lower As New Polyline()
            pline_1_Out_lower.AddVertexAt(0, New Point2d(min_point1.X + Min_width, min_point1.Y - depth + Kong_BJ), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(1, New Point2d(min_point1.X + Min_width + valueR, min_point1.Y - depth + Kong_BJ), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(2, New Point2d(min_point1.X + Min_width + valueR, min_point1.Y - depth + Kong_BJ + Kong_width), 0, 0, 0)
            pline_1_Out_lower.AddVertexAt(3, New Point2d(min_point1.X + Min_width, min_point1.Y - depth + Kong_BJ + Kong_width), 0, 0, 0)
            btr.AppendEntity(pline_1_Out_lower)
            tr.AddNewlyCreatedDBObject(pline_1_Out_lower, True)

            Dim A_KONG_L_White_lower As Double = min_point1.Y - depth + Kong_BJ + Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_1_Out_lower As Polyline = DirectCast(pline_1_Out_lower.Clone(), Polyline)

                ' 设置副本沿 Y 轴方向平移 Spacing * i 单位
                copied_pline_1_Out_lower.TransformBy(Matrix3d.Displacement(New Vector3d(0, i * Spacing, 0)))
                btr.AppendEntity(copied_pline_1_Out_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_1_Out_lower, True)

                Dim MAX_KAKOU_Left_lower As New Line(New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower, 0.0), New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower + (Spacing - Kong_width), 0.0))
                btr.AppendEntity(MAX_KAKOU_Left_lower)
                tr.AddNewlyCreatedDBObject(MAX_KAKOU_Left_lower, True)

                A_KONG_L_White_lower += Spacing
            Next

            Dim t_c_Line1_lower As New Line(New Point3d(min_point1.X + Min_width, A_KONG_L_White_lower, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y - back_tss, 0.0))
            btr.AppendEntity(t_c_Line1_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line1_lower, True)
            Dim t_c_Line2_lower As New Line(New Point3d(min_point1.X, min_point1.Y - back_tss, 0.0), New Point3d(min_point1.X + Kong_BJ, min_point1.Y - back_tss, 0.0))
            btr.AppendEntity(t_c_Line2_lower)
            tr.AddNewlyCreatedDBObject(t_c_Line2_lower, True)
            '开口块后
            Dim pline_BACK As New Polyline()
            ' The back tab reaches from the groove line up to the back edge at min_point1.Y.
            pline_BACK.AddVertexAt(0, New Point2d(min_point1.X + Kong_BJ, min_point1.Y - back_tss), 0, 0, 0) 'back_tss
            pline_BACK.AddVertexAt(1, New Point2d(min_point1.X + Kong_BJ, min_point1.Y), 0, 0, 0)
            pline_BACK.AddVertexAt(2, New Point2d(min_point1.X + Kong_BJ + Kong_width, min_point1.Y), 0, 0, 0)
            pline_BACK.AddVertexAt(3, New Point2d(min_point1.X + Kong_BJ + Kong_width, min_point1.Y - back_tss), 0, 0, 0)
            btr.AppendEntity(pline_BACK)
            tr.AddNewlyCreatedDBObject(pline_BACK, True)

            Dim flf As Integer = Math.Floor(((Min_width - Kong_BJ) - Kong_width) / back_Spacing) + 1

            Dim aif As Double = min_point1.X + Kong_BJ + Kong_width
            For WW As Integer = 1 To flf - 1 Step 1
                Dim copied_pline_BACK As Polyline = DirectCast(pline_BACK.Clone(), Polyline)
                copied_pline_BACK.TransformBy(Matrix3d.Displacement(New Vector3d(back_Spacing * WW, 0.0, 0.0)))
                btr.AppendEntity(copied_pline_BACK)
                tr.AddNewlyCreatedDBObject(copied_pline_BACK, True)

                Dim L_White As New Line(New Point3d(aif, min_point1.Y - back_tss, 0.0), New Point3d(aif + back_Spacing - Kong_width, min_point1.Y - back_tss, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next

            Dim L_White2 As New Line(New Point3d(aif, min_point1.Y - back_tss, 0.0), New Point3d(min_point1.X + Min_width, min_point1.Y - back_tss, 0.0))
            btr.AppendEntity(L_White2)
            tr.AddNewlyCreatedDBObject(L_White2, True)
            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d
            ac_width_start = New Point3d(min_point1.X, min_point1.Y - back_tss, 0.0)
            ac_width_end = New Point3d(min_point1.X + Min_width, min_point1.Y - back_tss, 0.0)
            ' The width text sits depth/2 above the panel's back edge, between this panel and the
            ' side panels' bottom.
            ac_width_ot = New Point3d(min_point1.X + Min_width / 2, min_point1.Y + depth / 2, 0.0)
            ac_height_start = New Point3d(min_point1.X, min_point1.Y - back_tss, 0.0)
            ac_height_end = New Point3d(min_point1.X, min_point1.Y - depth, 0.0)
            ac_height_ot = New Point3d(min_point1.X - depth / 2, min_point1.Y - depth / 2, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_width_start
            rotatedDimension3.TextPosition = ac_width_ot
            rotatedDimension3.XLine2Point = ac_width_end
            rotatedDimension3.DimLinePoint = ac_width_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_height_start
            rotatedDimension4.TextPosition = ac_height_ot
            rotatedDimension4.XLine2Point = ac_height_end
            rotatedDimension4.DimLinePoint = ac_height_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)

            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Draws the back panel, Max_width by Max_height, with its lower-left corner BACK_Start 2 *
    ''' depth right of Startpoint and level with the side panels' bottom. All four edges carry open
    ''' notches for the back tabs of the side, top and bottom panels. The left and right notches are
    ''' valueL and valueR deep; the top and bottom ones are valueU and valueD deep. Each notch is
    ''' Kong_width + 2 * K_K wide.
    ''' </summary>
    Public Sub borban(Max_height As Double, Max_width As Double, Min_height As Double, Min_width As Double, valueL As Double, valueR As Double, valueU As Double, valueD As Double)

        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Stored in a field because the inner panel methods place shapes
            ' relative to it.
            BACK_Start = New Point3d(Startpoint.X + depth * 2, Startpoint.Y - Max_height / 2, 0.0)
            Dim L1 As New Line(New Point3d(BACK_Start.X, BACK_Start.Y, 0.0), New Point3d(BACK_Start.X, BACK_Start.Y + Kong_BJ - K_K, 0.0))
            btr.AppendEntity(L1)
            tr.AddNewlyCreatedDBObject(L1, True)
            Dim back_Kong As New Polyline()
            ' The first left notch starts Kong_BJ - K_K above the bottom, centring the Kong_width
            ' tab that Left draws at Kong_BJ.
            back_Kong.AddVertexAt(0, New Point2d(BACK_Start.X, BACK_Start.Y + Kong_BJ - K_K), 0, 0, 0) 'back_tss
            back_Kong.AddVertexAt(1, New Point2d((BACK_Start.X + valueL), BACK_Start.Y + Kong_BJ - K_K), 0, 0, 0)
            back_Kong.AddVertexAt(2, New Point2d((BACK_Start.X + valueL), BACK_Start.Y + Kong_BJ + Kong_width + K_K), 0, 0, 0)
            back_Kong.AddVertexAt(3, New Point2d((BACK_Start.X), BACK_Start.Y + Kong_BJ + Kong_width + K_K), 0, 0, 0)
            btr.AppendEntity(back_Kong)
            tr.AddNewlyCreatedDBObject(back_Kong, True)
            Dim aif As Double = BACK_Start.Y + Kong_BJ + Kong_width + K_K

            ' The bound is the same count Left uses for its back tabs, minus the notch already
            ' drawn. Example: Max_height 720, Kong_BJ 50, Kong_width 18 and back_Spacing 150 give
            ' 5 notches in all.
            For WW As Integer = 1 To Math.Floor(((Max_height - Kong_BJ) - Kong_width) / back_Spacing) + 1 - 1 Step 1

                Dim copied_pline_Left_Int As Polyline = DirectCast(back_Kong.Clone(), Polyline)
                copied_pline_Left_Int.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, WW * back_Spacing, 0.0)))
                btr.AppendEntity(copied_pline_Left_Int)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_Int, True)
                ' Gap lines are back_Spacing - Kong_width - 2 * K_K long, so each ends where the
                ' next widened notch begins.
                Dim L_White As New Line(New Point3d(BACK_Start.X, aif, 0.0), New Point3d(BACK_Start.X, aif + back_Spacing - Kong_width - (K_K * 2), 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next
            Dim L_White2 As New Line(New Point3d(BACK_Start.X, aif, 0.0), New Point3d(BACK_Start.X, BACK_Start.Y + Max_height, 0.0))
            btr.AppendEntity(L_White2)
            tr.AddNewlyCreatedDBObject(L_White2, True)


            Dim L2 As New Line(New Point3d(BACK_Start.X + Max_width, BACK_Start.Y, 0.0), New Point3d(BACK_Start.X + Max_width, BACK_Start.Y + Kong_BJ - K_K, 0.0))
            btr.AppendEntity(L2)
            tr.AddNewlyCreatedDBObject(L2, True)
            Dim back_Kong1 As New Polyline()
            ' The right edge mirrors the left edge, with notches pointing -X and valueR deep to
            ' take the right panel's back tabs.
            back_Kong1.AddVertexAt(0, New Point2d(BACK_Start.X + Max_width, BACK_Start.Y + Kong_BJ - K_K), 0, 0, 0) 'back_tss
            back_Kong1.AddVertexAt(1, New Point2d((BACK_Start.X + Max_width - valueR), BACK_Start.Y + Kong_BJ - K_K), 0, 0, 0)
            back_Kong1.AddVertexAt(2, New Point2d((BACK_Start.X + Max_width - valueR), BACK_Start.Y + Kong_BJ + Kong_width + K_K), 0, 0, 0)
            back_Kong1.AddVertexAt(3, New Point2d((BACK_Start.X + Max_width), BACK_Start.Y + Kong_BJ + Kong_width + K_K), 0, 0, 0)
            btr.AppendEntity(back_Kong1)
            tr.AddNewlyCreatedDBObject(back_Kong1, True)


            aif = BACK_Start.Y + Kong_BJ + Kong_width + K_K
            For WW As Integer = 1 To Math.Floor(((Max_height - Kong_BJ) - Kong_width) / back_Spacing) + 1 - 1 Step 1

                Dim copied_pline_Left_Int As Polyline = DirectCast(back_Kong1.Clone(), Polyline)
                copied_pline_Left_Int.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, WW * back_Spacing, 0.0)))
                btr.AppendEntity(copied_pline_Left_Int)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_Int, True)
                Dim L_White As New Line(New Point3d(BACK_Start.X + Max_width, aif, 0.0), New Point3d(BACK_Start.X + Max_width, aif + back_Spacing - Kong_width - (K_K * 2), 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                aif += back_Spacing
            Next
            Dim L_White3 As New Line(New Point3d(BACK_Start.X + Max_width, aif, 0.0), New Point3d(BACK_Start.X + Max_width, BACK_Start.Y + Max_height, 0.0))
            btr.AppendEntity(L_White3)
            tr.AddNewlyCreatedDBObject(L_White3, True)
            ' The top row starts valueL + Kong_BJ - K_K from the left corner, because the inner
            ' outline begins x1 in and up draws its first back tab Kong_BJ from its own end.
            ' Example: x1 18, Kong_BJ 50, K_K 1 and Kong_width 18 give a first notch at 67..87.
            Dim L_Top As New Line(New Point3d(BACK_Start.X, BACK_Start.Y + Max_height, 0.0), New Point3d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y + Max_height, 0.0))
            btr.AppendEntity(L_Top)
            tr.AddNewlyCreatedDBObject(L_Top, True)

            Dim topPline As New Polyline()
            topPline.AddVertexAt(0, New Point2d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y + Max_height), 0, 0, 0)
            topPline.AddVertexAt(1, New Point2d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y + Max_height - valueU), 0, 0, 0)
            topPline.AddVertexAt(2, New Point2d(BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K, BACK_Start.Y + Max_height - valueU), 0, 0, 0)
            topPline.AddVertexAt(3, New Point2d(BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K, BACK_Start.Y + Max_height), 0, 0, 0)
            btr.AppendEntity(topPline)
            tr.AddNewlyCreatedDBObject(topPline, True)

            Dim A_KONG_H_White_TOP As Double = BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            ' The count comes from Min_width with the same formula up uses for its back tabs.
            For i As Integer = 1 To Math.Floor(((Min_width - Kong_BJ) - Kong_width) / back_Spacing) + 1 - 1 Step 1
                Dim copied_PL_TOP As Polyline = DirectCast(topPline.Clone(), Polyline)

                ' 设置副本沿 X 轴方向平移 back_Spacing * i 单位
                copied_PL_TOP.TransformBy(Matrix3d.Displacement(New Vector3d(back_Spacing * i, 0, 0)))
                btr.AppendEntity(copied_PL_TOP)
                tr.AddNewlyCreatedDBObject(copied_PL_TOP, True)

                Dim L_White As New Line(New Point3d(A_KONG_H_White_TOP, BACK_Start.Y + Max_height, 0.0), New Point3d(A_KONG_H_White_TOP + back_Spacing - Kong_width - (K_K * 2), BACK_Start.Y + Max_height, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                A_KONG_H_White_TOP += back_Spacing
            Next
            Dim L_Top_WW As New Line(New Point3d(A_KONG_H_White_TOP, BACK_Start.Y + Max_height, 0.0), New Point3d(BACK_Start.X + Max_width, BACK_Start.Y + Max_height, 0.0))
            btr.AppendEntity(L_Top_WW)
            tr.AddNewlyCreatedDBObject(L_Top_WW, True)
            ' The bottom row repeats the top row, with notches valueD deep for the back tabs drawn
            ' by lower.
            Dim L3 As New Line(New Point3d(BACK_Start.X, BACK_Start.Y, 0.0), New Point3d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y, 0.0))
            btr.AppendEntity(L3)
            tr.AddNewlyCreatedDBObject(L3, True)
            Dim pline_Left_DOWB As New Polyline()
            pline_Left_DOWB.AddVertexAt(0, New Point2d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y), 0, 0, 0)
            pline_Left_DOWB.AddVertexAt(1, New Point2d(BACK_Start.X + valueL + Kong_BJ - K_K, BACK_Start.Y + valueD), 0, 0, 0)
            pline_Left_DOWB.AddVertexAt(2, New Point2d(BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K, BACK_Start.Y + valueD), 0, 0, 0)
            pline_Left_DOWB.AddVertexAt(3, New Point2d(BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K, BACK_Start.Y), 0, 0, 0)
            btr.AppendEntity(pline_Left_DOWB)
            tr.AddNewlyCreatedDBObject(pline_Left_DOWB, True)

            Dim A_KONG_H_White_DOWB As Double = BACK_Start.X + valueL + Kong_BJ + Kong_width + K_K ' 从 Kong_BJ + Kong_width 开始计算间距

            For i As Integer = 1 To Math.Floor(((Min_width - Kong_BJ) - Kong_width) / back_Spacing) + 1 - 1 Step 1
                Dim copied_PL_DOWB As Polyline = DirectCast(pline_Left_DOWB.Clone(), Polyline)

                ' 设置副本沿 X 轴方向平移 back_Spacing * i 单位
                copied_PL_DOWB.TransformBy(Matrix3d.Displacement(New Vector3d(back_Spacing * i, 0, 0)))
                btr.AppendEntity(copied_PL_DOWB)
                tr.AddNewlyCreatedDBObject(copied_PL_DOWB, True)

                Dim L_White As New Line(New Point3d(A_KONG_H_White_DOWB, BACK_Start.Y, 0.0), New Point3d(A_KONG_H_White_DOWB + back_Spacing - Kong_width - (K_K * 2), BACK_Start.Y, 0.0))
                btr.AppendEntity(L_White)
                tr.AddNewlyCreatedDBObject(L_White, True)
                A_KONG_H_White_DOWB += back_Spacing
            Next
            Dim L_DOWB_WW As New Line(New Point3d(A_KONG_H_White_DOWB, BACK_Start.Y, 0.0), New Point3d(BACK_Start.X + Max_width, BACK_Start.Y, 0.0))
            btr.AppendEntity(L_DOWB_WW)
            tr.AddNewlyCreatedDBObject(L_DOWB_WW, True)

            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d

            '标注开始的代码

            ac_width_start = New Point3d(BACK_Start.X, BACK_Start.Y + Max_height, 0.0)
            ac_width_end = New Point3d(BACK_Start.X + Max_width, BACK_Start.Y + Max_height, 0.0)
            ac_width_ot = New Point3d(BACK_Start.X + Max_width / 2, BACK_Start.Y + Max_height + depth / 2, 0.0)
            ac_height_start = New Point3d(BACK_Start.X, BACK_Start.Y, 0.0)
            ac_height_end = New Point3d(BACK_Start.X, BACK_Start.Y + Max_height, 0.0)
            ac_height_ot = New Point3d(BACK_Start.X - depth / 2, BACK_Start.Y + Max_height / 2, 0.0)

            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_width_start
            rotatedDimension3.TextPosition = ac_width_ot
            rotatedDimension3.XLine2Point = ac_width_end
            rotatedDimension3.DimLinePoint = ac_width_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_height_start
            rotatedDimension4.TextPosition = ac_height_ot
            rotatedDimension4.XLine2Point = ac_height_end
            rotatedDimension4.DimLinePoint = ac_height_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a horizontal partition laid on its side: its length HIGHT runs along +Y from
    ''' In_Startpoint and its depth Width along +X. The left edge gets back tabs, the ends get tabs
    ''' valueL and valueR long at the side-panel slot pitch, and the edge at X + Width gets a notch for each
    ''' crossing in int1 and int2.
    ''' </summary>
    Public Sub Open_in_H(HIGHT As Double, int1 As List(Of TaggedNumber), int2 As List(Of TaggedNumber), Width As Double, valueL As Double, valueR As Double, back_numCopies As Integer, Kstart As Point3d, ness As Double)

        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            '第一步开始画左边的//计算外边块

            Dim back_tss1 As Double = depth
            Dim back_tss2 As Double = back_tss


            ' The left edge faces the back panel. It starts with a plain stretch Kong_BJ long, and
            ' back tabs sticking out back_tss toward -X follow every back_Spacing.
            Dim L_L1 As New Line(New Point3d(In_Startpoint.X, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + Kong_BJ, 0.0))
            btr.AppendEntity(L_L1)
            tr.AddNewlyCreatedDBObject(L_L1, True)
            Dim pline_Left_UP As New Polyline()
            pline_Left_UP.AddVertexAt(0, New Point2d(In_Startpoint.X, In_Startpoint.Y + Kong_BJ), 0, 0, 0)
            pline_Left_UP.AddVertexAt(1, New Point2d(In_Startpoint.X - back_tss, In_Startpoint.Y + Kong_BJ), 0, 0, 0)
            pline_Left_UP.AddVertexAt(2, New Point2d(In_Startpoint.X - back_tss, In_Startpoint.Y + Kong_BJ + Kong_width), 0, 0, 0)
            pline_Left_UP.AddVertexAt(3, New Point2d(In_Startpoint.X, In_Startpoint.Y + Kong_BJ + Kong_width), 0, 0, 0)
            If Nob = False Then
                btr.AppendEntity(pline_Left_UP)
                tr.AddNewlyCreatedDBObject(pline_Left_UP, True)
            End If

            Dim pline_Left_Int As New Polyline()
            ' Places the back-panel hole for the first back tab. BACK_Start + Kstart is the
            ' partition's place in the sketch. Adding valueL + Kong_BJ - K_K covers the left gap
            ' x1, which Kstart leaves out here, and reaches the first tab. Example: Kstart.X 200,
            ' x1 18, Kong_BJ 50 and K_K 1 give a hole at BACK_Start.X + 267..287, ness tall.
            Dim Kstart_dw As New Point3d(BACK_Start.X + Kstart.X + valueL + Kong_BJ - K_K, BACK_Start.Y + Kstart.Y, 0.0)

            pline_Left_Int.AddVertexAt(0, New Point2d(Kstart_dw.X, Kstart_dw.Y), 0, 0, 0)
            pline_Left_Int.AddVertexAt(1, New Point2d(Kstart_dw.X + Kong_width + K_K * 2, Kstart_dw.Y), 0, 0, 0)
            pline_Left_Int.AddVertexAt(2, New Point2d(Kstart_dw.X + Kong_width + K_K * 2, Kstart_dw.Y + ness), 0, 0, 0)
            pline_Left_Int.AddVertexAt(3, New Point2d(Kstart_dw.X, Kstart_dw.Y + ness), 0, 0, 0)
            pline_Left_Int.Closed = True
            If Nob = False Then
                btr.AppendEntity(pline_Left_Int)
                tr.AddNewlyCreatedDBObject(pline_Left_Int, True)
            End If

            Dim aif As Double = In_Startpoint.Y + Kong_BJ + If(Nob, 0, Kong_width)
            ' With Nob True no back tab and no back-panel hole is drawn, and the left edge is
            ' closed by one line from the first tab's place.
            If Nob = False Then
                ' Tab copies step in +Y along the partition drawing, while hole copies step in +X
                ' across the back panel, because the partition is drawn turned relative to its
                ' place in the sketch.
                For WW As Integer = 1 To back_numCopies - 1 Step 1

                    Dim copied_pline_Left_UP As Polyline = DirectCast(pline_Left_UP.Clone(), Polyline)
                    copied_pline_Left_UP.TransformBy(Matrix3d.Displacement(New Vector3d(0.0, WW * back_Spacing, 0.0)))
                    btr.AppendEntity(copied_pline_Left_UP)
                    tr.AddNewlyCreatedDBObject(copied_pline_Left_UP, True)
                    Dim L_White As New Line(New Point3d(In_Startpoint.X, aif, 0.0), New Point3d(In_Startpoint.X, aif + back_Spacing - Kong_width, 0.0))
                    btr.AppendEntity(L_White)
                    tr.AddNewlyCreatedDBObject(L_White, True)
                    aif += back_Spacing

                    Dim copied_pline_Left_Int As Polyline = DirectCast(pline_Left_Int.Clone(), Polyline)
                    copied_pline_Left_Int.TransformBy(Matrix3d.Displacement(New Vector3d(WW * back_Spacing, 0.0, 0.0)))
                    btr.AppendEntity(copied_pline_Left_Int)
                    tr.AddNewlyCreatedDBObject(copied_pline_Left_Int, True)


                Next
            End If
            ' Closes the left edge from the last tab, or from Kong_BJ when Nob is set, up to the
            ' partition's far end.
            Dim L_L2 As New Line(New Point3d(In_Startpoint.X, aif, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_L2)
            tr.AddNewlyCreatedDBObject(L_L2, True)

            ' End tabs start Kong_BJ from the edge at X + Width and repeat every Spacing towards
            ' the left, numCopies in all. Each is Kong_width wide and reaches valueL beyond the
            ' bottom end, or valueR beyond the top end.
            Dim L_H1_top As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y, 0.0))
            btr.AppendEntity(L_H1_top)
            tr.AddNewlyCreatedDBObject(L_H1_top, True)
            Dim pline_Left_top As New Polyline()
            pline_Left_top.AddVertexAt(0, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y), 0, 0, 0)
            pline_Left_top.AddVertexAt(1, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y - valueL), 0, 0, 0)
            pline_Left_top.AddVertexAt(2, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y - valueL), 0, 0, 0)
            pline_Left_top.AddVertexAt(3, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y), 0, 0, 0)
            btr.AppendEntity(pline_Left_top)
            tr.AddNewlyCreatedDBObject(pline_Left_top, True)
            Dim A_KONG_L_White_top As Double = In_Startpoint.X + Width - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距
            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_Left_top As Polyline = DirectCast(pline_Left_top.Clone(), Polyline)
                copied_pline_Left_top.TransformBy(Matrix3d.Displacement(New Vector3d(i * (-1) * Spacing, 0, 0)))
                btr.AppendEntity(copied_pline_Left_top)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_top, True)
                Dim L_L_H1 As New Line(New Point3d(A_KONG_L_White_top, In_Startpoint.Y, 0.0), New Point3d(A_KONG_L_White_top - Spacing + Kong_width, In_Startpoint.Y, 0.0))
                btr.AppendEntity(L_L_H1)
                tr.AddNewlyCreatedDBObject(L_L_H1, True)
                A_KONG_L_White_top -= Spacing
            Next
            Dim L_H1_top_value As New Line(New Point3d(A_KONG_L_White_top, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y, 0.0))
            btr.AppendEntity(L_H1_top_value)
            tr.AddNewlyCreatedDBObject(L_H1_top_value, True)
            Dim L_H1_lower As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0), New Point3d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_H1_lower)
            tr.AddNewlyCreatedDBObject(L_H1_lower, True)
            Dim pline_Left_lower As New Polyline()
            pline_Left_lower.AddVertexAt(0, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT), 0, 0, 0)
            pline_Left_lower.AddVertexAt(1, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT + valueR), 0, 0, 0)
            pline_Left_lower.AddVertexAt(2, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y + HIGHT + valueR), 0, 0, 0)
            pline_Left_lower.AddVertexAt(3, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y + HIGHT), 0, 0, 0)
            btr.AppendEntity(pline_Left_lower)
            tr.AddNewlyCreatedDBObject(pline_Left_lower, True)
            Dim A_KONG_L_White_lower As Double = In_Startpoint.X + Width - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距
            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_Left_lower As Polyline = DirectCast(pline_Left_lower.Clone(), Polyline)
                copied_pline_Left_lower.TransformBy(Matrix3d.Displacement(New Vector3d(i * (-1) * Spacing, 0, 0)))
                btr.AppendEntity(copied_pline_Left_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_lower, True)
                Dim L_L_H2 As New Line(New Point3d(A_KONG_L_White_lower, In_Startpoint.Y + HIGHT, 0.0), New Point3d(A_KONG_L_White_lower - Spacing + Kong_width, In_Startpoint.Y + HIGHT, 0.0))
                btr.AppendEntity(L_L_H2)
                tr.AddNewlyCreatedDBObject(L_L_H2, True)
                A_KONG_L_White_lower -= Spacing
            Next
            Dim L_H2_LOWER_value As New Line(New Point3d(A_KONG_L_White_lower, In_Startpoint.Y + HIGHT, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_H2_LOWER_value)
            tr.AddNewlyCreatedDBObject(L_H2_LOWER_value, True)
            ' Notches on the edge at X + Width, one per crossing in list order, so both lists must
            ' be ascending and paired by index. Each runs from int1 - HK to int2 + HK and reaches
            ' HK_HK past the midline. Example: a crossing at 300..318 with HK 1, HK_HK 1 and Width
            ' 560 gives a notch spanning Y 299..319 and cut from X + 560 to X + 279.
            Dim Yc As Double = In_Startpoint.Y
            Dim Yc_dui As Double = In_Startpoint.Y

            For p = 0 To int1.Count - 1 Step 1
                Dim int1_value As TaggedNumber = int1(p)
                Dim int2_value As TaggedNumber = int2(p)

                ' 第一步画对称线的短线
                Dim L_DUI_t1 As New Line(New Point3d(In_Startpoint.X + Width, Yc, 0.0), New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + int1_value.Value - HK, 0.0))
                btr.AppendEntity(L_DUI_t1)
                tr.AddNewlyCreatedDBObject(L_DUI_t1, True)
                Dim L_DUI_y1 As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + int1_value.Value - HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 - HK_HK, In_Startpoint.Y + int1_value.Value - HK, 0.0))
                btr.AppendEntity(L_DUI_y1)
                tr.AddNewlyCreatedDBObject(L_DUI_y1, True)
                Dim L_DUI_y2 As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + int2_value.Value + HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 - HK_HK, In_Startpoint.Y + int2_value.Value + HK, 0.0))
                btr.AppendEntity(L_DUI_y2)
                tr.AddNewlyCreatedDBObject(L_DUI_y2, True)
                Dim L_DUI_t2 As New Line(New Point3d(In_Startpoint.X + Width / 2 - HK_HK, In_Startpoint.Y + int1_value.Value - HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 - HK_HK, In_Startpoint.Y + int2_value.Value + HK, 0.0))
                btr.AppendEntity(L_DUI_t2)
                tr.AddNewlyCreatedDBObject(L_DUI_t2, True)
                ' Yc records where the last notch ended, so the next edge segment and the final
                ' closing line start there.
                Yc = In_Startpoint.Y + int2_value.Value + HK

            Next
            Dim L_HX_top_value_H As New Line(New Point3d(In_Startpoint.X + Width, Yc, 0.0), New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_HX_top_value_H)
            tr.AddNewlyCreatedDBObject(L_HX_top_value_H, True)

            Dim ac_width_start As Point3d = New Point3d
            Dim ac_width_end As Point3d = New Point3d
            Dim ac_width_ot As Point3d = New Point3d
            Dim ac_height_start As Point3d = New Point3d
            Dim ac_height_end As Point3d = New Point3d
            Dim ac_height_ot As Point3d = New Point3d

            ' The length dimension runs along the left edge with text depth/2 to its left. The
            ' depth dimension runs along the top with text 100 above.
            ac_width_start = New Point3d(In_Startpoint.X, In_Startpoint.Y, 0.0)
            ac_width_end = New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0)
            ac_width_ot = New Point3d(In_Startpoint.X - depth / 2, In_Startpoint.Y + HIGHT / 2, 0.0)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_width_start
            rotatedDimension4.TextPosition = ac_width_ot
            rotatedDimension4.XLine2Point = ac_width_end
            rotatedDimension4.DimLinePoint = ac_width_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)

            ac_height_start = New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0)
            ac_height_end = New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0)
            ac_height_ot = New Point3d(In_Startpoint.X + Width / 2, In_Startpoint.Y + HIGHT + 100, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_height_start
            rotatedDimension3.TextPosition = ac_height_ot
            rotatedDimension3.XLine2Point = ac_height_end
            rotatedDimension3.DimLinePoint = ac_height_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 20             '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Draws a vertical partition laid on its side, its length HIGHT along +Y from In_Startpoint
    ''' and its depth Width along +X. The edge at X + Width stays straight, and both ends get tabs
    ''' valueD and valueU long at the Spacing pitch. The left edge faces the back panel and walks
    ''' int1/int2: an "A" entry adds a notch, and a "K" entry adds a back tab plus its hole on the
    ''' back panel.
    ''' </summary>
    Public Sub Open_in_W(HIGHT As Double, int1 As List(Of TaggedNumber), int2 As List(Of TaggedNumber), Width As Double, valueU As Double, valueD As Double, back_numCopies As Integer, Kstart As Point3d, ness As Double)

        ' 获取当前激活的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' 获取当前程序集路径
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' 启动事务处理
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            ' 获取块表和块表记录
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim back_tss1 As Double = depth
            Dim back_tss2 As Double = back_tss
            ' The bottom end's tabs start Kong_BJ from the straight edge, stick out valueD below
            ' In_Startpoint.Y and are copied toward -X every Spacing.
            Dim L_H1_top As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y, 0.0))
            btr.AppendEntity(L_H1_top)
            tr.AddNewlyCreatedDBObject(L_H1_top, True)
            Dim pline_Left_top As New Polyline()
            pline_Left_top.AddVertexAt(0, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y), 0, 0, 0)
            pline_Left_top.AddVertexAt(1, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y - valueD), 0, 0, 0)
            pline_Left_top.AddVertexAt(2, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y - valueD), 0, 0, 0)
            pline_Left_top.AddVertexAt(3, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y), 0, 0, 0)
            btr.AppendEntity(pline_Left_top)
            tr.AddNewlyCreatedDBObject(pline_Left_top, True)
            Dim A_KONG_L_White_top As Double = In_Startpoint.X + Width - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距
            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_Left_top As Polyline = DirectCast(pline_Left_top.Clone(), Polyline)
                copied_pline_Left_top.TransformBy(Matrix3d.Displacement(New Vector3d(i * (-1) * Spacing, 0, 0)))
                btr.AppendEntity(copied_pline_Left_top)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_top, True)
                Dim L_L_H1 As New Line(New Point3d(A_KONG_L_White_top, In_Startpoint.Y, 0.0), New Point3d(A_KONG_L_White_top - Spacing + Kong_width, In_Startpoint.Y, 0.0))
                btr.AppendEntity(L_L_H1)
                tr.AddNewlyCreatedDBObject(L_L_H1, True)
                A_KONG_L_White_top -= Spacing
            Next
            Dim L1_top_value As New Line(New Point3d(A_KONG_L_White_top, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y, 0.0))
            btr.AppendEntity(L1_top_value)
            tr.AddNewlyCreatedDBObject(L1_top_value, True)

            ' The edge at X + Width is one straight line, because this partition's notches are cut
            ' from the opposite edge.
            Dim L_right_side As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y, 0.0), New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_right_side)
            tr.AddNewlyCreatedDBObject(L_right_side, True)

            Dim L_H2_top As New Line(New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0), New Point3d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_H2_top)
            tr.AddNewlyCreatedDBObject(L_H2_top, True)
            Dim pline_Left_lower As New Polyline()
            pline_Left_lower.AddVertexAt(0, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT), 0, 0, 0)
            pline_Left_lower.AddVertexAt(1, New Point2d(In_Startpoint.X + Width - Kong_BJ, In_Startpoint.Y + HIGHT + valueU), 0, 0, 0)
            pline_Left_lower.AddVertexAt(2, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y + HIGHT + valueU), 0, 0, 0)
            pline_Left_lower.AddVertexAt(3, New Point2d(In_Startpoint.X + Width - Kong_BJ - Kong_width, In_Startpoint.Y + HIGHT), 0, 0, 0)
            btr.AppendEntity(pline_Left_lower)
            tr.AddNewlyCreatedDBObject(pline_Left_lower, True)
            Dim A_KONG_L_White_lower As Double = In_Startpoint.X + Width - Kong_BJ - Kong_width ' 从 Kong_BJ + Kong_width 开始计算间距
            For i As Integer = 1 To numCopies - 1 Step 1
                Dim copied_pline_Left_lower As Polyline = DirectCast(pline_Left_lower.Clone(), Polyline)
                copied_pline_Left_lower.TransformBy(Matrix3d.Displacement(New Vector3d(i * (-1) * Spacing, 0, 0)))
                btr.AppendEntity(copied_pline_Left_lower)
                tr.AddNewlyCreatedDBObject(copied_pline_Left_lower, True)
                Dim L_L_H2 As New Line(New Point3d(A_KONG_L_White_lower, In_Startpoint.Y + HIGHT, 0.0), New Point3d(A_KONG_L_White_lower - Spacing + Kong_width, In_Startpoint.Y + HIGHT, 0.0))
                btr.AppendEntity(L_L_H2)
                tr.AddNewlyCreatedDBObject(L_L_H2, True)
                A_KONG_L_White_lower -= Spacing
            Next

            Dim L2_top_value As New Line(New Point3d(A_KONG_L_White_lower, In_Startpoint.Y + HIGHT, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L2_top_value)
            tr.AddNewlyCreatedDBObject(L2_top_value, True)

            ' Entries must be ascending and paired by index. An index whose two entries carry
            ' different labels draws nothing, and Yc stays where it was.
            Dim Yc As Double = In_Startpoint.Y
            For p = 0 To int1.Count - 1 Step 1
                Dim int1_value As TaggedNumber = int1(p)
                Dim int2_value As TaggedNumber = int2(p)
                If (int1_value.Label = "A" And int2_value.Label = "A") Then
                    ' The notch spans int1 - HK to int2 + HK and is cut from the left edge to
                    ' HK_HK past the midline, the opposite side from the notches Open_in_H cuts.
                    Dim L_H1_LEFT_A As New Line(New Point3d(In_Startpoint.X, Yc, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + int1_value.Value - HK, 0.0))
                    btr.AppendEntity(L_H1_LEFT_A)
                    tr.AddNewlyCreatedDBObject(L_H1_LEFT_A, True)
                    Dim L_DUI_t1 As New Line(New Point3d(In_Startpoint.X, In_Startpoint.Y + int1_value.Value - HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 + HK_HK, In_Startpoint.Y + int1_value.Value - HK, 0.0))
                    btr.AppendEntity(L_DUI_t1)
                    tr.AddNewlyCreatedDBObject(L_DUI_t1, True)
                    Dim L_DUI_y2 As New Line(New Point3d(In_Startpoint.X, In_Startpoint.Y + int2_value.Value + HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 + HK_HK, In_Startpoint.Y + int2_value.Value + HK, 0.0))
                    btr.AppendEntity(L_DUI_y2)
                    tr.AddNewlyCreatedDBObject(L_DUI_y2, True)
                    Dim L_DUI_t2 As New Line(New Point3d(In_Startpoint.X + Width / 2 + HK_HK, In_Startpoint.Y + int1_value.Value - HK, 0.0), New Point3d(In_Startpoint.X + Width / 2 + HK_HK, In_Startpoint.Y + int2_value.Value + HK, 0.0))
                    btr.AppendEntity(L_DUI_t2)
                    tr.AddNewlyCreatedDBObject(L_DUI_t2, True)
                    Yc = In_Startpoint.Y + int2_value.Value + HK
                End If

                If (int1_value.Label = "K" And int2_value.Label = "K") Then
                    ' Edge line up to the tab. The tab spans int1 to int2 (Kong_width, with no
                    ' K_K) and sticks out back_tss to the left.
                    Dim L_H1_LEFT_B As New Line(New Point3d(In_Startpoint.X, Yc, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + int1_value.Value, 0.0))
                    btr.AppendEntity(L_H1_LEFT_B)
                    tr.AddNewlyCreatedDBObject(L_H1_LEFT_B, True)

                    Dim back_Kong As New Polyline()
                    back_Kong.AddVertexAt(0, New Point2d(In_Startpoint.X, In_Startpoint.Y + int1_value.Value), 0, 0, 0) 'back_tss
                    back_Kong.AddVertexAt(1, New Point2d(In_Startpoint.X - back_tss, In_Startpoint.Y + int1_value.Value), 0, 0, 0)
                    back_Kong.AddVertexAt(2, New Point2d(In_Startpoint.X - back_tss, In_Startpoint.Y + int2_value.Value), 0, 0, 0)
                    back_Kong.AddVertexAt(3, New Point2d(In_Startpoint.X, In_Startpoint.Y + int2_value.Value), 0, 0, 0)
                    btr.AppendEntity(back_Kong)
                    tr.AddNewlyCreatedDBObject(back_Kong, True)


                    Dim Kstart_Kong As New Polyline()
                    ' BACK_Start + Kstart is the partition's place, with x1 already in Kstart.X.
                    ' int1 + valueD moves up to this tab, since Kstart.Y leaves out y2, and -K_K
                    ' adds clearance. Example: Kstart.Y 0, valueD 18, a tab at 50 and K_K 1 give a
                    ' hole at BACK_Start.Y + 67..87, ness wide.
                    Dim Kstart_dw2 As New Point3d(BACK_Start.X + Kstart.X, BACK_Start.Y + Kstart.Y + int1_value.Value + valueD - K_K, 0.0)

                    Kstart_Kong.AddVertexAt(0, New Point2d(Kstart_dw2.X, Kstart_dw2.Y), 0, 0, 0)
                    Kstart_Kong.AddVertexAt(1, New Point2d(Kstart_dw2.X + ness, Kstart_dw2.Y), 0, 0, 0)
                    Kstart_Kong.AddVertexAt(2, New Point2d(Kstart_dw2.X + ness, Kstart_dw2.Y + Kong_width + K_K * 2), 0, 0, 0)
                    Kstart_Kong.AddVertexAt(3, New Point2d(Kstart_dw2.X, Kstart_dw2.Y + Kong_width + K_K * 2), 0, 0, 0)
                    Kstart_Kong.Closed = True
                    btr.AppendEntity(Kstart_Kong)
                    tr.AddNewlyCreatedDBObject(Kstart_Kong, True)

                    ' Yc moves to the tab's top, with no HK added, because tabs are not widened.
                    Yc = In_Startpoint.Y + int2_value.Value
                End If

            Next
            ' Closes the left edge from the last notch or tab up to the partition's far end.
            Dim L_H1_LEFT_D As New Line(New Point3d(In_Startpoint.X, Yc, 0.0), New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0))
            btr.AppendEntity(L_H1_LEFT_D)
            tr.AddNewlyCreatedDBObject(L_H1_LEFT_D, True)

            ' The same two dimensions as Open_in_H, the length along the left edge and the depth
            ' along the top, but with extension lines reaching 50 beyond the dimension line
            ' instead of 20.
            Dim ac_width_start As Point3d = New Point3d(In_Startpoint.X, In_Startpoint.Y, 0.0)
            Dim ac_width_end As Point3d = New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0)
            Dim ac_width_ot As Point3d = New Point3d(In_Startpoint.X - depth / 2, In_Startpoint.Y + HIGHT / 2, 0.0)
            Dim rotatedDimension4 As New RotatedDimension()
            rotatedDimension4.XLine1Point = ac_width_start
            rotatedDimension4.TextPosition = ac_width_ot
            rotatedDimension4.XLine2Point = ac_width_end
            rotatedDimension4.DimLinePoint = ac_width_ot
            rotatedDimension4.Rotation = Math.PI / 2
            rotatedDimension4.Dimtxt = 30 ' 字高
            rotatedDimension4.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension4.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension4.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension4.Dimexe = 50             '尺寸延伸线以外
            rotatedDimension4.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension4)
            tr.AddNewlyCreatedDBObject(rotatedDimension4, True)

            Dim ac_height_start As New Point3d(In_Startpoint.X, In_Startpoint.Y + HIGHT, 0.0)
            Dim ac_height_end As New Point3d(In_Startpoint.X + Width, In_Startpoint.Y + HIGHT, 0.0)
            Dim ac_height_ot As New Point3d(In_Startpoint.X + Width / 2, In_Startpoint.Y + HIGHT + 100, 0.0)
            Dim rotatedDimension3 As New RotatedDimension()
            rotatedDimension3.XLine1Point = ac_height_start
            rotatedDimension3.TextPosition = ac_height_ot
            rotatedDimension3.XLine2Point = ac_height_end
            rotatedDimension3.DimLinePoint = ac_height_ot
            rotatedDimension3.Dimtxt = 30 ' 字高
            rotatedDimension3.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)        ' 写入标注线颜色
            rotatedDimension3.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)        ' 写入标注文字颜色
            rotatedDimension3.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)      ' 写入尺寸界限颜色
            rotatedDimension3.Dimexe = 50             '尺寸延伸线以外
            rotatedDimension3.Dimexo = 50         '尺寸延伸线起点偏移量
            btr.AppendEntity(rotatedDimension3)
            tr.AddNewlyCreatedDBObject(rotatedDimension3, True)

            tr.Commit()
        End Using
    End Sub
End Class
End Namespace
