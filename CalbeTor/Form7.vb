' Lets the user choose one of the section files (*.HDs) in the transverse folder beside the
' executable and make it the active one by copying it to a fixed file under transverse\Public.
' LoadFiles builds one scrollable row per file, made of a radio button, a preview control, a
' delete button and a separator. It also records each radio button with its file path in
' radioButtonsAndFiles, and the OK handler reads that dictionary to find the chosen path. A delete
' calls LoadFiles again, which clears the dictionary and rebuilds the rows, so both follow the
' files on disk.
Imports System.IO

Public Class Form7
    ''' <summary>
    ''' Maps each generated radio button to the full path of its file; filled only by LoadFiles.
    ''' </summary>
    Private radioButtonsAndFiles As New Dictionary(Of RadioButton, String)()

    ''' <summary>
    ''' Folder of the running assembly; every folder this form reads or writes is resolved from
    ''' here, not from the current directory.
    ''' </summary>
    Public dllDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click

        '选择截面进行赋值
        For Each kvp As KeyValuePair(Of RadioButton, String) In radioButtonsAndFiles
            Dim radioButton As RadioButton = kvp.Key
            If radioButton.Checked Then
                Dim selectedFile As String = kvp.Value
                Dim destinationPath As String = Path.Combine(dllDirectory, "transverse\Public\transverse.HDs")
                File.Copy(selectedFile, destinationPath, True)
                Exit For
            End If
        Next

        Me.Close()

    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click

        ' Closes without copying, so the active file stays as it was.
        Me.Close()


    End Sub

    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Rows are built before the font call, so the generated controls already exist when it
        ' runs.
        LoadFiles()

        Dim hdst As New hdstart
        Me.Icon = hdst.GETicon()

        '字体清晰
        hdst.SetSmoothFontForControls(Me)

    End Sub

    Private Sub LoadFiles()
        Dim excludedControls As List(Of Control) = New List(Of Control) From {
        Me.HdButton13,
       Me.HdButton14
        }

        ' 清除动态生成的控件
        For Each ctrl As Control In Me.Controls
            If Not excludedControls.Contains(ctrl) Then
                Me.Controls.Remove(ctrl)
                ctrl.Dispose()
            End If
        Next
        ' Emptied so radio buttons from the previous build are not left as keys.
        radioButtonsAndFiles.Clear()

        ' Only the top level of transverse is searched, so the active copy under transverse\Public
        ' is not listed.
        Dim files() As String = Directory.GetFiles(Path.Combine(dllDirectory, "transverse"), "*.HDs")

        ' Each row takes offsetY + spacingBetweenElements = 130 pixels, so row i starts at y = 10
        ' + 130 × i; for i = 2 that is 270.
        Dim startX As Integer = 10
        Dim startY As Integer = 10
        Dim offsetY As Integer = 110

        Dim spacingBetweenElements As Integer = 20

        'Panel
        ' 创建 Panel 控件
        Dim panel As New Panel()
        panel.AutoScroll = True

        panel.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        panel.Location = New Point(0, 0)
        Me.Controls.Add(panel)

        ' 创建控件
        Dim font As New Font("黑体", 15, FontStyle.Regular)
        For i As Integer = 0 To files.Length - 1
            Dim cPath As String = files(i)
            Dim fileName As String = Path.GetFileNameWithoutExtension(files(i))
            Dim radioButton As New RadioButton()
            radioButton.Text = fileName
            radioButton.AutoSize = True
            radioButton.Location = New Point(startX, startY + i * (offsetY + spacingBetweenElements))
            radioButton.Font = font
            panel.Controls.Add(radioButton)

            ' 将RadioButton和文件路径加入字典
            radioButtonsAndFiles.Add(radioButton, files(i))

            Dim HDC As New HDControl(files(i))
            HDC.Size = New Size(200, 100)
            ' The preview sits 250 pixels right of the radio button, and its 100-pixel height fits
            ' inside offsetY.
            HDC.Location = New Point(startX + 250, startY + i * (offsetY + spacingBetweenElements))
            HDC.LoadPointsFromFile(files(i))
            panel.Controls.Add(HDC)

            ' 创建Button
            Dim deleteButton As New Button()
            deleteButton.Text = "删除"
            deleteButton.Tag = cPath ' 将文件路径作为按钮的Tag属性，用于引用到具体的文件
            deleteButton.Size = New Size(60, 30)
            ' With the preview at x = 260 and width 200, the button lands at x = 490; Top + 35
            ' centres the 30-pixel button in the 100-pixel preview.
            deleteButton.Location = New Point(HDC.Right + 30, HDC.Top + 35)
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click
            panel.Controls.Add(deleteButton)

            ' 创建Label
            Dim label As New Label()
            label.BorderStyle = BorderStyle.Fixed3D
            label.AutoSize = False
            label.Height = 2
            label.Width = 550 ' 横穿页面的宽度
            ' For row 0 this gives y = 120, putting the separator in the 20-pixel gap between the
            ' preview ending at 110 and the next row at 140.
            label.Location = New Point(startX, startY + (i + 1) * offsetY + i * spacingBetweenElements)
            panel.Controls.Add(label)
        Next

        ' 设置Panel的AutoScrollMinSize属性为所有控件的总高度
        Dim totalHeight As Integer = startY + files.Length * (offsetY + spacingBetweenElements) + 40
        panel.AutoScrollMinSize = New Size(panel.ClientSize.Width, totalHeight)
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
        Dim button As Button = DirectCast(sender, Button)
        ' Tag carries the path stored when the row was built.
        Dim filePath As String = DirectCast(button.Tag, String)
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)

        ' 弹出确认对话框
        Dim result As DialogResult = MessageBox.Show(String.Format("是否确定删除截面 '{0}'?", fileName), "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            ' 用户点击了确定，删除文件
            Try
                File.Delete(filePath)
                LoadFiles() ' 重新加载文件并更新控件
            Catch ex As Exception
                MessageBox.Show(String.Format("删除文件 '{0}' 时发生错误：{1}", fileName, ex.Message), "删除失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
