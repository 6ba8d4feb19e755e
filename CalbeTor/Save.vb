' Reads profile geometry from the active AutoCAD drawing, stores it as hex-encoded encrypted text,
' and then files copies of those results under names the user types. Each SQ command's method
' prompts for a selection and reads it in one transaction. It keeps the first open polyline apart
' from later ones, orders the two vertex lists, pairs connecting lines with vertex indexes to look
' up depth values by color, and overwrites a fixed working file in a Public folder beside the
' assembly. SQT, SQV and SQW first require FindD8 to return 0. The Save methods copy such a
' working file to <name>.HDs in the parent folder, so they need the matching profile command to
' have written that file first.
Imports System
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Windows.Forms
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' 多段线多点获取
''' </summary>
Public Class Save
    ''' <summary>
    ''' Shared by every FindD8 call in the class. Each call passes 0, the same fixed string and
    ''' KeyPath, and any nonzero return stops the method before it reads the drawing or copies a
    ''' file.
    ''' </summary>
    Private mD8 As New SoftKey.D8
    Private KeyPath As String
    ''' <summary>
    ''' Root for every data path: the Public subfolders hold the working files that the commands
    ''' rewrite, and their parent folders hold the named copies. It is the folder of the loaded
    ''' assembly file, so the data sits with the installed plugin, not with the drawing or the
    ''' current directory.
    ''' </summary>
    Public dllDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    ''' <summary>
    ''' 读取XML
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Private Function GETvalue(name As String) As String
        ' Builds the XPath as /Setting/Page6/Deepen/@ plus the name, so "Deepen2" reads the
        ' Deepen2 attribute of that node. A new Setting is created on each call, and each of the
        ' six SQ commands makes six lookups per run.
        Dim zn As New Setting
        Return zn.GETSETstring("/Setting/Page6/Deepen/@" + name)
    End Function

    ''' <summary>
    ''' Saves one name across four views at once. For upper, lower, left and right in turn, it
    ''' copies that side's Public working file to &lt;name&gt;.HDs in the side's own folder. The
    ''' dialog is shown once and the same name is reused for all four folders.
    ''' </summary>
    Public Sub SaveALL()
        ' Taken before the Try so that the Catch can still print to the command line when the
        ' dialog or a copy fails.
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                ' InputText is used as typed and only the extension is appended, so typing
                ' plate.HDs yields plate.HDs.HDs.
                Dim fileName As String = inputForm.InputText
                ' Null and empty both count as cancel; a name made only of spaces passes this test
                ' and goes on to the copies.
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"

                ' i picks the side: 0 upper, 1 lower, 2 left, 3 right. The target folder and the
                ' source working file are both chosen from the same i, so each side copies only
                ' its own working file.
                For i As Integer = 0 To 3
                    Dim Directory As String
                    If i = 0 Then
                        Directory = Path.Combine(dllDirectory, "upper")
                    End If
                    If i = 1 Then
                        Directory = Path.Combine(dllDirectory, "lower")
                    End If
                    If i = 2 Then
                        Directory = Path.Combine(dllDirectory, "left")
                    End If
                    If i = 3 Then
                        Directory = Path.Combine(dllDirectory, "right")
                    End If
                    ' 如果文件已存在，提示是否覆盖
                    If File.Exists(Path.Combine(Directory, fileName)) Then
                        ' Asked separately for each side whose folder already holds the name, so
                        ' up to four prompts can appear. No returns at once, and sides copied in
                        ' earlier passes keep their new copy. Example: upper has no plate.HDs but
                        ' lower has one; upper is copied, the user answers No for lower, and
                        ' lower, left and right stay as they were.
                        Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If result = DialogResult.No Then
                            ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                            Return
                        End If
                    End If

                    ' 写入文件
                    Dim filePath As String
                    If i = 0 Then
                        filePath = Path.Combine(dllDirectory, "upper\Public\upper.HDs")
                    End If
                    If i = 1 Then
                        filePath = Path.Combine(dllDirectory, "lower\Public\lower.HDs")
                    End If
                    If i = 2 Then
                        filePath = Path.Combine(dllDirectory, "left\Public\left.HDs")
                    End If
                    If i = 3 Then
                        filePath = Path.Combine(dllDirectory, "right\Public\right.HDs")
                    End If
                    Dim to_file As String = Path.Combine(Directory, fileName)
                    ' Overwrite is passed as True because the prompt above has already asked. If a
                    ' side's working file is missing, File.Copy throws, the Catch prints the
                    ' message, and the sides copied before it stay copied.
                    File.Copy(filePath, to_file, True)
                Next

                ' Printed only after all four copies have finished without an exception.
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ' Any exception from the dialog, the existence checks or the copies ends here with its
            ' message. No retry is made and the method simply returns.
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try

    End Sub


    <CommandMethod("SQT")>
    Public Sub HGetPolylinePoints()
        ' A nonzero FindD8 result shows the lock-not-found box, calls Exit on the Windows Forms
        ' application and returns. transverseProfile runs only when FindD8 returns 0.
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        transverseProfile()
    End Sub

    ''' <summary>SQT after the key check: reads the selection and writes transverse\Public\transverse.HDs.</summary>
    Public Sub transverseProfile()
        ' The three DEEP settings map a color index (position) to a depth (value); further down,
        ' each connecting line's ColorIndex is compared with these positions. They are built from
        ' the settings on every run, so an edited setting applies on the next command.
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' The first open polyline met in selection order fills polylinePoints1, and every later
        ' open polyline is appended to polylinePoints2. With three open polylines, the second and
        ' third therefore share one list. Which list counts as which is decided after the loop,
        ' from the smallest X.
        Dim polylinePoints1 As New List(Of Point3d)() 'y更小
        Dim polylinePoints2 As New List(Of Point3d)() 'y更大
        Dim Lin As New List(Of Line)()
        ' Closed polylines and circles gathered here become the hole entries. Their extents are
        ' read later, while the transaction that opened them is still active.
        Dim otherEntity As New List(Of Entity)() '存储其他实体
        Dim WireHoles As New List(Of WireHole) '存储线孔
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            ' Any entity type may be picked; only Polyline, Circle and Line are used below, and
            ' everything else is passed over. If the prompt is cancelled, Status is not OK and the
            ' method ends without touching the working file or printing anything.
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                ' All four minimums start at Double.MaxValue, so the first vertex seen always
                ' replaces them. A list that gets no vertices keeps MaxValue: with one open
                ' polyline, X2 and y2 stay at MaxValue, and the minimums below fall to X1 and y1.
                Dim X1 As Double = Double.MaxValue
                Dim X2 As Double = Double.MaxValue
                Dim y1 As Double = Double.MaxValue
                Dim y2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    ' Selection order decides which open polyline is read first and so lands in
                    ' polylinePoints1.
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            ' Polyline is the lightweight polyline class; Polyline2d and
                            ' Polyline3d entities fail this test and are skipped.
                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        ' count is the number of open polylines already read, so 0
                                        ' means the current one is the first. It rises once per
                                        ' open polyline, after all of that polyline's vertices are
                                        ' stored.
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            If point.X < X1 Then
                                                X1 = point.X
                                            End If
                                            If point.Y < y1 Then
                                                y1 = point.Y
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.X < X2 Then
                                                X2 = point.X
                                            End If
                                            If point.Y < y2 Then
                                                y2 = point.Y
                                            End If
                                        End If

                                    Next i
                                    count = count + 1
                                Else
                                    ' A closed polyline is never treated as a profile edge; its
                                    ' bounding box becomes a hole with shape 1.
                                    otherEntity.Add(poly)
                                End If

                            End If


                            If TypeOf ent Is Circle Then
                                otherEntity.Add(ent)
                            End If
                            ' Lines are kept without any position test here. Whether a line links
                            ' two paired vertices is checked only after both lists are ordered.
                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next
                    ' Ymin and Xmin are the smallest Y and X over both open polylines and serve as
                    ' the origin for hole offsets. Example: lowest Ys of 10 and 4 give Ymin 4.
                    ' When y1 equals y2, neither If fires and Ymin keeps y1, which is the same
                    ' number.
                    Dim Ymin As Double = y1
                    Dim Xmin As Double = X1
                    If y1 > y2 Then
                        Ymin = y2
                    End If
                    If y1 < y2 Then
                        Ymin = y1
                    End If
                    If X1 > X2 Then
                        Xmin = X2
                    End If
                    If X1 < X2 Then
                        Xmin = X1
                    End If
                    ' Each hole is stored as its extents box relative to (Xmin, Ymin): shape 1 for
                    ' a closed polyline, 0 for a circle, then left offset, bottom offset, width
                    ' and height. Example: a circle of radius 5 centred at (20, 30), with Xmin 0
                    ' and Ymin 10, has extents (15, 25)-(25, 35) and becomes shape 0, x 15, y 15,
                    ' w 10, h 10.
                    For Each ent In otherEntity
                        If TypeOf ent Is Polyline Then
                            WireHoles.Add(New WireHole(1, ent.GeometricExtents.MinPoint.X - Xmin, ent.GeometricExtents.MinPoint.Y - Ymin, ent.GeometricExtents.MaxPoint.X - ent.GeometricExtents.MinPoint.X, ent.GeometricExtents.MaxPoint.Y - ent.GeometricExtents.MinPoint.Y))
                        End If
                        If TypeOf ent Is Circle Then
                            WireHoles.Add(New WireHole(0, ent.GeometricExtents.MinPoint.X - Xmin, ent.GeometricExtents.MinPoint.Y - Ymin, ent.GeometricExtents.MaxPoint.X - ent.GeometricExtents.MinPoint.X, ent.GeometricExtents.MaxPoint.Y - ent.GeometricExtents.MinPoint.Y))
                        End If
                    Next


                    ' Commit comes after the extents are read because the entities were obtained
                    ' through tr. Nothing was opened for write, so the drawing itself is not
                    ' changed.
                    tr.Commit()
                End Using
                Dim pointsYmin As List(Of Point3d)
                Dim pointsYmax As List(Of Point3d)
                ' The list whose lowest X is smaller becomes pointsYmin. Example: X1 = 0 and X2 =
                ' 50 picks the first polyline. On a tie, the Else branch picks the second. With
                ' one open polyline, X2 is MaxValue, so the first is chosen and pointsYmax is the
                ' empty list.
                If X1 < X2 Then
                    pointsYmin = polylinePoints1
                    pointsYmax = polylinePoints2
                Else
                    pointsYmin = polylinePoints2
                    pointsYmax = polylinePoints1
                End If
                ' pointsYmin needs at least two vertices and pointsYmax at least one. When only
                ' one open polyline is selected, pointsYmax is empty: this line throws and the
                ' Catch below reports it.
                Dim origin As Point3d = pointsYmin(0)
                Dim point1 As Point3d = pointsYmin(1)
                Dim point0 As Point3d = pointsYmax(0)
                Dim deepList As New List(Of DEEP)()
                ' v1 runs along pointsYmin from its first to its second vertex, and v2 runs from
                ' that first vertex to pointsYmax's first vertex. The determinant is the Z part of
                ' their cross product, so its sign tells on which side of v1 the other polyline
                ' starts. Example: origin (0,0), second vertex (10,0) and other start (0,5) give
                ' 10*5 - 0*0 = 50, which is positive, so both lists are reversed.
                Dim v1 As Vector3d = point1 - origin
                Dim v2 As Vector3d = point0 - origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = v1.X * v2.Y - v1.Y * v2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant > 0 Then
                    ' Both lists are reversed in place, and because pointsYmin and pointsYmax
                    ' refer to polylinePoints1 and polylinePoints2, those lists change too. When
                    ' both have the same vertex count, index i still pairs the same two vertices
                    ' after the flip. Only the written order and the stored positions change.
                    pointsYmin.Reverse()
                    pointsYmax.Reverse()
                End If
                ' Every line is tested against every index. And binds tighter than Or, so a line
                ' matches when its start is on pointsYmin(i) and its end on pointsYmax(i), or the
                ' other way round. VB's And and Or evaluate both sides, so pointsYmax.Item(i) is
                ' read for each i. Whenever any line is selected, pointsYmax needs at least as
                ' many vertices as pointsYmin, or Item throws and the Catch reports it.
                For Each ll In Lin
                    For i As Integer = 0 To pointsYmin.Count - 1 'i依次从0开始
                        ' Points are compared with Point3d's = operator, so a line must end on the
                        ' stored vertices of one pair. A line from vertex 2 of one list to vertex
                        ' 3 of the other never matches.
                        If ll.StartPoint = pointsYmin.Item(i) And ll.EndPoint = pointsYmax.Item(i) Or ll.EndPoint = pointsYmin.Item(i) And ll.StartPoint = pointsYmax.Item(i) Then '如果线段为i与i
                            ' If two settings share a color, the later check wins.
                            Dim dp As Double = 0
                            ' dp stays 0 when the line's ColorIndex equals none of the three
                            ' positions, so a line of any other color still adds an entry, with
                            ' value 0.
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            ' position is the index after any reversal, so it refers to the vertex
                            ' order written below. Entries follow the order of Lin rather than of
                            ' i, and two identical lines on one pair add two entries.
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next

                ' The working file is rewritten on each successful run. StreamWriter does not
                ' create folders, so transverse\Public must already exist beside the assembly;
                ' otherwise DirectoryNotFoundException reaches the Catch.
                Dim filePath As String = Path.Combine(dllDirectory, "transverse\Public")
                Dim filename As String = "transverse.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                ' Plain text before encryption: one X/Y/Z line per vertex of pointsYmin, then one
                ' position/value line per depth, then one line per hole. Only pointsYmin's
                ' vertices are written. Numbers are formatted with the invariant culture, so the
                ' decimal separator is always '.', as the readers' patterns take it.
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsYmin
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next
                ' One text line per hole, in the order the holes were selected. shape and the four
                ' sizes use default invariant number formatting, so 15 prints as 15 and 0.1 as
                ' 0.1.
                For Each hole In WireHoles
                    M1.AppendLine(FormattableString.Invariant($"shape: {hole.shape}, x: {hole.X}, y: {hole.Y}, w: {hole.W}, h: {hole.H}"))
                Next

                ' HDkey.EncryptString receives the whole text at once. Its string result is turned
                ' into bytes with UTF-8 before hex encoding.
                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                ' Each byte becomes two uppercase hex digits with a leading zero, so bytes 0x0A
                ' and 0xF3 give "0AF3". The buffer is sized to exactly twice the byte count, which
                ' is also the file's final length in characters.
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    ' Write, not WriteLine, so the file is one unbroken run of hex digits with no
                    ' line ending. Opening the writer truncates the previous working file.
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ' If anything throws before the writer opens, the previous working file is left as it
            ' was. The message goes to the command line only.
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Files the SQT result under a user-chosen name: transverse\Public\transverse.HDs is copied to
    ''' transverse\&lt;name&gt;.HDs, behind the same FindD8 check as the command.
    ''' </summary>
    Public Sub SaveHPointsToFile()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "transverse")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "transverse\Public\transverse.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                ' The copy overwrites once the prompt has been passed. If SQT has not produced the
                ' working file, File.Copy throws and the error line is printed instead of the
                ' success message.
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    <CommandMethod("SQV")>
    Public Sub ZGetPolylinePoints()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        ' VerticalProfile runs only when FindD8 has returned 0, as with SQT.
        VerticalProfile()
    End Sub

    ''' <summary>SQV after the key check: reads the selection and writes Vertical\Public\Vertical.HDs.</summary>
    Public Sub VerticalProfile()
        ' Same settings lookup as SQT: each position is a color index compared with connecting
        ' lines, and each value is the depth written for a match.
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim polylinePoints1 As New List(Of Point3d)()
        Dim polylinePoints2 As New List(Of Point3d)()
        Dim Lin As New List(Of Line)()
        Dim otherEntity As New List(Of Entity)() '存储其他实体
        Dim WireHoles As New List(Of WireHole) '存储线孔
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim X1 As Double = Double.MaxValue
                Dim X2 As Double = Double.MaxValue
                Dim y1 As Double = Double.MaxValue
                Dim y2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            ' The axes are traded in this pass: X1 and X2 collect
                                            ' the lowest Y of each list, and y1 and y2 collect the
                                            ' lowest X. The names are kept as they stand, and
                                            ' every later use follows this swap.
                                            If point.Y < X1 Then
                                                X1 = point.Y
                                            End If
                                            If point.X < y1 Then
                                                y1 = point.X
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.Y < X2 Then
                                                X2 = point.Y
                                            End If
                                            If point.X < y2 Then
                                                y2 = point.X
                                            End If

                                        End If

                                    Next i
                                    count = count + 1
                                Else
                                    otherEntity.Add(poly)
                                End If

                            End If


                            If TypeOf ent Is Circle Then
                                otherEntity.Add(ent)
                            End If
                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next
                    ' Ymin is the lower of X1 and X2, which is the smallest Y, and Xmin is the
                    ' lower of y1 and y2, the smallest X. Example: lowest Ys of 12 and 7 and
                    ' lowest Xs of 3 and 9 give Ymin 7 and Xmin 3.
                    Dim Ymin As Double = X1
                    Dim Xmin As Double = y1
                    If X1 > X2 Then
                        Ymin = X2
                    End If
                    If X1 < X2 Then
                        Ymin = X1
                    End If
                    If y1 > y2 Then
                        Xmin = y2
                    End If
                    If y1 < y2 Then
                        Xmin = y1
                    End If

                    ' Holes are written with axes traded: x is the offset along Y from Ymin, y is
                    ' the offset along X from Xmin, w is the Y size and h is the X size. Example:
                    ' a closed rectangle from (15, 25) to (25, 45), with Xmin 0 and Ymin 10,
                    ' becomes shape 1, x 15, y 15, w 20, h 10.
                    For Each ent In otherEntity
                        If TypeOf ent Is Polyline Then
                            WireHoles.Add(New WireHole(1, ent.GeometricExtents.MinPoint.Y - Ymin, ent.GeometricExtents.MinPoint.X - Xmin, ent.GeometricExtents.MaxPoint.Y - ent.GeometricExtents.MinPoint.Y, ent.GeometricExtents.MaxPoint.X - ent.GeometricExtents.MinPoint.X))
                        End If
                        If TypeOf ent Is Circle Then
                            WireHoles.Add(New WireHole(0, ent.GeometricExtents.MinPoint.Y - Ymin, ent.GeometricExtents.MinPoint.X - Xmin, ent.GeometricExtents.MaxPoint.Y - ent.GeometricExtents.MinPoint.Y, ent.GeometricExtents.MaxPoint.X - ent.GeometricExtents.MinPoint.X))
                        End If
                    Next

                    tr.Commit()
                End Using
                Dim pointsYmin As List(Of Point3d)
                Dim pointsYmax As List(Of Point3d)
                ' Since X1 and X2 hold lowest Ys here, pointsYmin is the list that reaches lower
                ' in Y. A tie again goes to the second list.
                If X1 < X2 Then
                    pointsYmin = polylinePoints1
                    pointsYmax = polylinePoints2
                Else
                    pointsYmin = polylinePoints2
                    pointsYmax = polylinePoints1
                End If
                Dim origin As Point3d = pointsYmin(0)
                Dim point1 As Point3d = pointsYmin(1)
                Dim point0 As Point3d = pointsYmax(0)
                Dim deepList As New List(Of DEEP)()
                Dim v1 As Vector3d = point1 - origin
                Dim v2 As Vector3d = point0 - origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = v1.X * v2.Y - v1.Y * v2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant < 0 Then
                    ' The flip condition is the opposite of SQT's: the lists are reversed when the
                    ' determinant is negative. Example: origin (0,0), second vertex (0,10) and
                    ' other start (5,0) give 0*0 - 10*5 = -50, so both lists are reversed.
                    pointsYmin.Reverse()
                    pointsYmax.Reverse()
                End If
                For Each ll In Lin
                    For i As Integer = 0 To pointsYmin.Count - 1 'i依次从0开始
                        If ll.StartPoint = pointsYmin.Item(i) And ll.EndPoint = pointsYmax.Item(i) Or ll.EndPoint = pointsYmin.Item(i) And ll.StartPoint = pointsYmax.Item(i) Then '如果线段为i与i
                            Dim dp As Double = 0
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            ' Same pairing rule as SQT: vertex i of each list in either end order,
                            ' with color choosing the value and 0 when no setting matches.
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next

                ' This is the file that SaveZPointsToFile copies from, so SQV has to run before
                ' that copy can succeed.
                Dim filePath As String = Path.Combine(dllDirectory, "Vertical\Public")
                Dim filename As String = "Vertical.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsYmin
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next
                For Each hole In WireHoles
                    M1.AppendLine(FormattableString.Invariant($"shape: {hole.shape}, x: {hole.X}, y: {hole.Y}, w: {hole.W}, h: {hole.H}"))
                Next

                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the SQV working file to Vertical\&lt;name&gt;.HDs, with the same FindD8 check,
    ''' empty-name cancel, overwrite prompt and error reporting as the SQT copy.
    ''' </summary>
    Public Sub SaveZPointsToFile()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "Vertical")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "Vertical\Public\Vertical.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    <CommandMethod("SQW")>
    Public Sub upperGetPolylinePoints()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        upperProfile()
    End Sub

    ''' <summary>SQW after the key check: reads the selection and writes upper\Public\upper.HDs.</summary>
    Public Sub upperProfile()
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Only X decides the roles here: the list that reaches further left becomes pointsYmin. No
        ' holes are gathered in this command.
        Dim polylinePoints1 As New List(Of Point3d)() 'x更小
        Dim polylinePoints2 As New List(Of Point3d)() 'x更大
        Dim Lin As New List(Of Line)()
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim X1 As Double = Double.MaxValue
                Dim X2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                ' Closed polylines are skipped entirely in SQW, and circles and
                                ' other entity types are ignored, so only open polylines and lines
                                ' contribute.
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            If point.X < X1 Then
                                                X1 = point.X
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.X < X2 Then
                                                X2 = point.X
                                            End If
                                        End If

                                    Next i
                                    count = count + 1
                                End If

                            End If


                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next

                    tr.Commit()
                End Using
                Dim pointsYmin As List(Of Point3d)
                Dim pointsYmax As List(Of Point3d)
                ' Same tie rule as before: equal lowest X goes to the second list. A single open
                ' polyline leaves X2 at MaxValue and pointsYmax empty, and pointsYmax(0) then
                ' throws into the Catch.
                If X1 < X2 Then
                    pointsYmin = polylinePoints1
                    pointsYmax = polylinePoints2
                Else
                    pointsYmin = polylinePoints2
                    pointsYmax = polylinePoints1
                End If
                Dim origin As Point3d = pointsYmin(0)
                Dim point1 As Point3d = pointsYmin(1)
                Dim point0 As Point3d = pointsYmax(0)
                Dim deepList As New List(Of DEEP)()
                Dim v1 As Vector3d = point1 - origin
                Dim v2 As Vector3d = point0 - origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = v1.X * v2.Y - v1.Y * v2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant > 0 Then
                    ' Reversal happens when the determinant is positive, as in SQT, and both lists
                    ' flip together.
                    pointsYmin.Reverse()
                    pointsYmax.Reverse()
                End If
                For Each ll In Lin
                    For i As Integer = 0 To pointsYmin.Count - 1 'i依次从0开始
                        If ll.StartPoint = pointsYmin.Item(i) And ll.EndPoint = pointsYmax.Item(i) Or ll.EndPoint = pointsYmin.Item(i) And ll.StartPoint = pointsYmax.Item(i) Then '如果线段为i与i
                            Dim dp As Double = 0
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next

                Dim filePath As String = Path.Combine(dllDirectory, "upper\Public")
                Dim filename As String = "upper.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsYmin
                    ' Each coordinate keeps up to twelve decimals and drops trailing zeros: 12.5
                    ' prints as 12.5, 3.0 as 3 and 1/3 as 0.333333333333. Invariant formatting
                    ' keeps '.' as the decimal mark whatever the machine's culture.
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next

                ' The encrypted text holds only vertex lines and depth lines; SQW writes no hole
                ' lines.
                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub

    Public Sub SaveupperPointsToFile()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "upper")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "upper\Public\upper.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SQS runs the same steps as SQW directly inside its command method. It writes
    ''' lower\Public\lower.HDs, the file that SavelowerPointsToFile and SaveALL copy.
    ''' </summary>
    <CommandMethod("SQS")>
    Public Sub lowerGetPolylinePoints()
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim polylinePoints1 As New List(Of Point3d)() 'x更小
        Dim polylinePoints2 As New List(Of Point3d)() 'x更大
        Dim Lin As New List(Of Line)()
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim X1 As Double = Double.MaxValue
                Dim X2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            If point.X < X1 Then
                                                X1 = point.X
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.X < X2 Then
                                                X2 = point.X
                                            End If
                                        End If

                                    Next i
                                    count = count + 1
                                End If

                            End If


                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next

                    tr.Commit()
                End Using
                Dim pointsYmin As List(Of Point3d)
                Dim pointsYmax As List(Of Point3d)
                ' As in SQW, the list with the smaller lowest X becomes pointsYmin, and a tie
                ' sends the second list there.
                If X1 < X2 Then
                    pointsYmin = polylinePoints1
                    pointsYmax = polylinePoints2
                Else
                    pointsYmin = polylinePoints2
                    pointsYmax = polylinePoints1
                End If
                Dim origin As Point3d = pointsYmin(0)
                Dim point1 As Point3d = pointsYmin(1)
                Dim point0 As Point3d = pointsYmax(0)
                Dim deepList As New List(Of DEEP)()
                Dim v1 As Vector3d = point1 - origin
                Dim v2 As Vector3d = point0 - origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = v1.X * v2.Y - v1.Y * v2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant > 0 Then
                    pointsYmin.Reverse()
                    pointsYmax.Reverse()
                End If
                For Each ll In Lin
                    For i As Integer = 0 To pointsYmin.Count - 1 'i依次从0开始
                        If ll.StartPoint = pointsYmin.Item(i) And ll.EndPoint = pointsYmax.Item(i) Or ll.EndPoint = pointsYmin.Item(i) And ll.StartPoint = pointsYmax.Item(i) Then '如果线段为i与i
                            Dim dp As Double = 0
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next

                ' Only the working-file target differs from SQW. The folder must exist beforehand,
                ' and the file is replaced on each run.
                Dim filePath As String = Path.Combine(dllDirectory, "lower\Public")
                Dim filename As String = "lower.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsYmin
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next

                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the SQS working file to lower\&lt;name&gt;.HDs. An empty name, a cancelled dialog or
    ''' No at the prompt returns without copying.
    ''' </summary>
    Public Sub SavelowerPointsToFile()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "lower")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "lower\Public\lower.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SQA orders the two open polylines by height instead of by X: y1 and y2 hold each list's
    ''' lowest Y, and the lower list becomes pointsY_1. No holes are gathered.
    ''' </summary>
    <CommandMethod("SQA")>
    Public Sub leftGetPolylinePoints()
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim polylinePoints1 As New List(Of Point3d)() 'y更小
        Dim polylinePoints2 As New List(Of Point3d)() 'y更大
        Dim Lin As New List(Of Line)()
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim y1 As Double = Double.MaxValue
                Dim y2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            If point.Y < y1 Then
                                                y1 = point.Y
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.Y < y2 Then
                                                y2 = point.Y
                                            End If
                                        End If

                                    Next i
                                    count = count + 1
                                End If

                            End If


                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next

                    tr.Commit()
                End Using
                Dim pointsY_1 As List(Of Point3d)
                Dim pointsY_2 As List(Of Point3d)
                ' Equal lowest Y goes to the second list. Example: y1 = 0 and y2 = 40 keep the
                ' first polyline as pointsY_1.
                If y1 < y2 Then
                    pointsY_1 = polylinePoints1
                    pointsY_2 = polylinePoints2
                Else
                    pointsY_1 = polylinePoints2
                    pointsY_2 = polylinePoints1
                End If
                Dim Origin As Point3d = pointsY_1(0)
                Dim Point2 As Point3d = pointsY_1(1)
                Dim Point1 As Point3d = pointsY_2(0)
                Dim deepList As New List(Of DEEP)()
                ' Vector1 follows pointsY_1 from its first to its second vertex, and Vector2
                ' reaches from that first vertex to pointsY_2's first vertex. Example: origin
                ' (0,0), (0,10) and (5,0) give -50, so both lists are reversed below.
                Dim Vector1 As Vector3d = Point2 - Origin
                Dim Vector2 As Vector3d = Point1 - Origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = Vector1.X * Vector2.Y - Vector1.Y * Vector2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant < 0 Then
                    pointsY_1.Reverse()
                    pointsY_2.Reverse()
                End If
                For Each ll In Lin
                    For i As Integer = 0 To pointsY_1.Count - 1 'i依次从0开始
                        If ll.StartPoint = pointsY_1.Item(i) And ll.EndPoint = pointsY_2.Item(i) Or ll.EndPoint = pointsY_1.Item(i) And ll.StartPoint = pointsY_2.Item(i) Then '如果线段为i与i
                            Dim dp As Double = 0
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next

                Dim M As Editor = Application.DocumentManager.MdiActiveDocument.Editor

                Dim filePath As String = Path.Combine(dllDirectory, "left\Public")
                Dim filename As String = "left.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                ' Only pointsY_1's vertices are written, followed by the depth lines. pointsY_2
                ' serves only for orientation and line matching.
                For Each point In pointsY_1
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next

                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies left\Public\left.HDs to left\&lt;name&gt;.HDs, with the same prompt and overwrite
    ''' rules as the other copies.
    ''' </summary>
    Public Sub SaveleftPointsToFile()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "left")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "left\Public\left.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' SQD repeats SQA step for step, including the Y ordering and the negative-determinant flip.
    ''' Only the target, right\Public\right.HDs, differs.
    ''' </summary>
    <CommandMethod("SQD")>
    Public Sub rightGetPolylinePoints()
        Dim z1 As New DEEP(GETvalue("Deepen1"), GETvalue("Value1"))
        Dim z2 As New DEEP(GETvalue("Deepen2"), GETvalue("Value2"))
        Dim z3 As New DEEP(GETvalue("Deepen3"), GETvalue("Value3"))
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim polylinePoints1 As New List(Of Point3d)() 'y更小
        Dim polylinePoints2 As New List(Of Point3d)() 'y更大
        Dim Lin As New List(Of Line)()
        Try
            ' 选择多段线
            Dim options As New PromptSelectionOptions()
            options.MessageForAdding = "请选择图形 "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(options)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim y1 As Double = Double.MaxValue
                Dim y2 As Double = Double.MaxValue
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                If poly.Closed = False Then
                                    For i As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim point As Point3d = poly.GetPoint3dAt(i)
                                        If count = 0 Then
                                            polylinePoints1.Add(point)
                                            If point.Y < y1 Then
                                                y1 = point.Y
                                            End If
                                        Else
                                            polylinePoints2.Add(point)
                                            If point.Y < y2 Then
                                                y2 = point.Y
                                            End If
                                        End If

                                    Next i
                                    count = count + 1
                                End If

                            End If


                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If
                        End If
                    Next

                    tr.Commit()
                End Using
                Dim pointsY_1 As List(Of Point3d)
                Dim pointsY_2 As List(Of Point3d)
                ' The lower list becomes pointsY_1, and a tie sends the second list there.
                If y1 < y2 Then
                    pointsY_1 = polylinePoints1
                    pointsY_2 = polylinePoints2
                Else
                    pointsY_1 = polylinePoints2
                    pointsY_2 = polylinePoints1
                End If
                Dim Origin As Point3d = pointsY_1(0)
                Dim Point2 As Point3d = pointsY_1(1)
                Dim Point1 As Point3d = pointsY_2(0)
                Dim deepList As New List(Of DEEP)()
                Dim Vector1 As Vector3d = Point2 - Origin
                Dim Vector2 As Vector3d = Point1 - Origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = Vector1.X * Vector2.Y - Vector1.Y * Vector2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant < 0 Then
                    pointsY_1.Reverse()
                    pointsY_2.Reverse()
                End If
                For Each ll In Lin
                    For i As Integer = 0 To pointsY_1.Count - 1 'i依次从0开始
                        If ll.StartPoint = pointsY_1.Item(i) And ll.EndPoint = pointsY_2.Item(i) Or ll.EndPoint = pointsY_1.Item(i) And ll.StartPoint = pointsY_2.Item(i) Then '如果线段为i与i
                            Dim dp As Double = 0
                            If ll.ColorIndex = z1.position Then
                                dp = z1.value
                            End If
                            If ll.ColorIndex = z2.position Then
                                dp = z2.value
                            End If
                            If ll.ColorIndex = z3.position Then
                                dp = z3.value
                            End If
                            deepList.Add(New DEEP(i, dp))
                        End If
                    Next
                Next


                Dim filePath As String = Path.Combine(dllDirectory, "right\Public")
                Dim filename As String = "right.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsY_1
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next
                For Each deep1 In deepList
                    M1.AppendLine(FormattableString.Invariant($"position: {deep1.position}, value: {deep1.value}"))
                Next

                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies right\Public\right.HDs to right\&lt;name&gt;.HDs. A missing working file makes
    ''' File.Copy throw, and the error line is printed.
    ''' </summary>
    Public Sub SaverightPointsToFile()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            Dim filePath As String = Path.Combine(dllDirectory, "right")
            ' 创建自定义的 BoxForm1 实例
            Dim inputForm As New BoxForm1()

            ' 显示输入对话框并检查结果
            If inputForm.ShowDialog() = DialogResult.OK Then
                Dim fileName As String = inputForm.InputText
                If String.IsNullOrEmpty(fileName) Then
                    ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                    Return
                End If
                fileName &= ".HDs"
                ' 如果文件已存在，提示是否覆盖
                If File.Exists(Path.Combine(filePath, fileName)) Then
                    Dim result As DialogResult = MessageBox.Show("文档中含有同名文件，是否覆盖", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.No Then
                        ed.WriteMessage(vbLf & "操作已取消." & vbLf)
                        Return
                    End If
                End If

                ' 写入文件
                Dim to_file1 As String = Path.Combine(dllDirectory, "right\Public\right.HDs")
                Dim to_file As String = Path.Combine(filePath, fileName)
                File.Copy(to_file1, to_file, True)
                ed.WriteMessage(vbLf & "文件保存成功." & vbLf)
            Else
                ed.WriteMessage(vbLf & "操作已取消." & vbLf)
            End If

        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "写入文件时出错: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads lightweight polylines and writes only the ordered vertices of the lower one to
    ''' leftandright\Public\leftandright.HDs. No depth or hole lines are produced, and the method
    ''' carries no command attribute.
    ''' </summary>
    Public Sub left_rightGetPolylinePoints()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim polylinePoints1 As New List(Of Point3d)() 'x更小
        Dim polylinePoints2 As New List(Of Point3d)() 'x更大
        Dim Lin As New List(Of Line)()
        Try
            ' 选择多段线
            Dim filter As TypedValue() = New TypedValue(0) {}
            ' The filter admits only entities whose DXF name is LWPOLYLINE, so Lines never reach
            ' the loop and Lin stays empty. Closed polylines are not excluded and count like open
            ' ones.
            filter.SetValue(New TypedValue(DxfCode.Start, "LWPOLYLINE"), 0)
            Dim selectionFilter As SelectionFilter = New SelectionFilter(filter)
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(selectionFilter)

            If selectionResult.Status = PromptStatus.OK Then
                Dim selectionSet As SelectionSet = selectionResult.Value
                Dim polylineIds As New List(Of ObjectId)()
                Dim X1 As Double = Double.MaxValue
                Dim X2 As Double = Double.MaxValue

                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim count As Integer = 0
                    For Each selObj As SelectedObject In selectionSet
                        If IsNothing(selObj) = False Then
                            Dim ent As Entity = tr.GetObject(selObj.ObjectId, OpenMode.ForRead)

                            If TypeOf ent Is Polyline Then
                                polylineIds.Add(selObj.ObjectId)
                                Dim poly As Polyline = ent
                                For i As Integer = 0 To poly.NumberOfVertices - 1
                                    Dim point As Point3d = poly.GetPoint3dAt(i)
                                    If count = 0 Then
                                        polylinePoints1.Add(point)
                                        ' X1 and X2 hold the lowest Y of each list here, so the
                                        ' ordering below is by height.
                                        If point.Y < X1 Then
                                            X1 = point.Y
                                        End If
                                    Else
                                        polylinePoints2.Add(point)
                                        If point.Y < X2 Then
                                            X2 = point.Y
                                        End If
                                    End If

                                Next i
                                count = count + 1
                            End If


                            If TypeOf ent Is Line Then
                                Lin.Add(ent)
                            End If

                        End If

                    Next

                    tr.Commit()
                End Using
                Dim pointsYmin As List(Of Point3d)
                Dim pointsYmax As List(Of Point3d)
                ' The lower list becomes pointsYmin; on equal lowest Y, the second list is chosen.
                If X1 < X2 Then
                    pointsYmin = polylinePoints1
                    pointsYmax = polylinePoints2
                Else
                    pointsYmin = polylinePoints2
                    pointsYmax = polylinePoints1
                End If
                Dim origin As Point3d = pointsYmin(0)
                Dim point1 As Point3d = pointsYmin(1)
                ' At least two polylines must be selected, or the second list is empty, this
                ' line throws and the Catch below reports it.
                Dim point0 As Point3d = pointsYmax(0)
                Dim v1 As Vector3d = point1 - origin
                Dim v2 As Vector3d = point0 - origin

                ' 通过叉乘计算行列式
                Dim determinant As Double = v1.X * v2.Y - v1.Y * v2.X

                ' 判断构成的图形是顺时针（行列式为负）还是逆时针（行列式为正）
                If determinant < 0 Then
                    ' Only pointsYmin is reversed. The other list is used for nothing beyond the
                    ' orientation test.
                    pointsYmin.Reverse()

                End If

                Dim M As Editor = Application.DocumentManager.MdiActiveDocument.Editor

                Dim filePath As String = Path.Combine(dllDirectory, "leftandright\Public")
                Dim filename As String = "leftandright.HDs"
                Dim to_file As String = Path.Combine(filePath, filename)
                Dim M1 As New StringBuilder() 'M1需要加密
                For Each point In pointsYmin
                    M1.AppendLine(FormattableString.Invariant($"X: {point.X:0.############}, Y: {point.Y:0.############}, Z: {point.Z:0.############}"))
                Next

                ' Same encryption and hex encoding as the other commands, applied to vertex lines
                ' only.
                Dim encryptedData As String = HDkey.EncryptString(M1.ToString()) '加密
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(encryptedData) ' 将加密数据转换为字节数组
                Dim hexString As New StringBuilder(byteData.Length * 2)
                For Each b As Byte In byteData
                    hexString.AppendFormat("{0:X2}", b)
                Next
                ' 将十六进制字符串写入文件
                Using writer As New StreamWriter(to_file)
                    writer.Write(hexString.ToString())
                End Using

            End If


        Catch ex As System.Exception
            ed.WriteMessage(vbLf & "Error: " & ex.Message)
        End Try
    End Sub


End Class
