Imports System.IO
Imports System.Reflection

Public Class Form9
    ''' <summary>
    ''' Maps each generated radio button to the full path of its file; LoadFiles clears and refills
    ''' it, and the confirm handler reads it to find the chosen file.
    ''' </summary>
    Private radioButtonsAndFiles As New Dictionary(Of RadioButton, String)
    ''' <summary>
    ''' Font shared by all radio buttons of the current list, kept so the previous one can be
    ''' disposed when the list is rebuilt.
    ''' </summary>
    Private listFont As Font
    ''' <summary>
    ''' Folder of the running assembly; both the scanned upper folder and the copy target are
    ''' resolved from it.
    ''' </summary>
    Public dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
    ''' <summary>
    ''' The first checked radio button wins and the loop stops, so at most one file is copied,
    ''' overwriting the target; with nothing checked the form closes without writing.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        For Each pair In radioButtonsAndFiles
            If pair.Key.Checked Then
                Dim sourcePath As String = pair.Value
                Dim destinationPath As String = Path.Combine(dllDirectory, "upper\Public\upper.HDs")
                File.Copy(sourcePath, destinationPath, True)
                Exit For
            End If
        Next
        Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Close()
    End Sub

    Private Sub Form9_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Rows are built before SetSmoothFontForControls is called with the form, so the generated
        ' controls are already on it at that point.
        LoadFiles()
        Dim hds As New hdstart
        Me.Icon = hds.GETicon
        hds.SetSmoothFontForControls(Me)
    End Sub

    Private Sub LoadFiles()
        ' 清空 Form 上的控件
        Dim controlsToKeep As New List(Of Control)()
        ' 保留所有的按钮控件
        controlsToKeep.Add(Me.HdButton13)
        controlsToKeep.Add(Me.HdButton14)
        ' Everything except the two fixed buttons is removed and disposed, dropping the previous
        ' panel and all rows it held before a new one is built.
        For Each ctrl As Control In Me.Controls
            If Not controlsToKeep.Contains(ctrl) Then
                Me.Controls.Remove(ctrl)
                ctrl.Dispose()
            End If
        Next
        If listFont IsNot Nothing Then listFont.Dispose()
        ' 清空旧的单选按钮与文件的对应关系
        radioButtonsAndFiles.Clear()

        ' 获取符合条件的文件列表
        Dim files As String() = Directory.GetFiles(Path.Combine(dllDirectory, "upper"), "*.HDs")

        ' 配置参数
        Dim startX As Integer = 10
        Dim startY As Integer = 10
        ' Each row takes controlHeight plus controlMargin = 130 pixels, so row i starts at y = 10
        ' + 130·i; row 2 starts at 270.
        Dim controlHeight As Integer = 110
        Dim controlMargin As Integer = 20

        ' 创建一个 Panel 控件用于放置 RadioButton 和 HDControl
        Dim panel As New Panel()
        panel.AutoScroll = True
        panel.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        panel.Location = New Point(0, 0)
        Me.Controls.Add(panel)

        Dim font As New Font("黑体", 15, FontStyle.Regular)
        listFont = font
        ' 遍历文件列表，创建 RadioButton 和 HDControl 控件，并设置它们的位置和属性
        For i As Integer = 0 To files.Length - 1
            Dim Path = files(i).ToString
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(files(i))
            ' 创建 RadioButton 控件
            Dim radioButton As New RadioButton()
            radioButton.Text = fileName
            radioButton.AutoSize = True
            radioButton.Location = New Point(startX, startY + i * (controlHeight + controlMargin))
            radioButton.Font = font
            panel.Controls.Add(radioButton)
            radioButtonsAndFiles.Add(radioButton, files(i))

            ' 创建 HDControl 控件
            Dim hdControl As New HDControl(files(i))
            hdControl.Size = New Size(200, 100) ' 设置 HDControl 的尺寸
            ' The preview sits 250 pixels right of the radio button on the same row.
            hdControl.Location = New Point(startX + 250, startY + i * (controlHeight + controlMargin))
            hdControl.LoadPointsFromFile(files(i))
            panel.Controls.Add(hdControl)

            ' 创建删除按钮
            Dim deleteButton As New Button()
            deleteButton.Text = "删除"
            deleteButton.Tag = Path ' 使用 Tag 属性存储文件路径
            deleteButton.Size = New Size(60, 30) ' 设置删除按钮的大小
            ' Placed from the preview's final bounds, so it must follow the preview's size and
            ' location; for row 0 that gives x = 260 + 200 + 30 = 490 and y = 10 + 35 = 45.
            deleteButton.Location = New Point(hdControl.Right + 30, hdControl.Top + 35) ' 设置删除按钮的位置
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click ' 绑定删除按钮的点击事件
            panel.Controls.Add(deleteButton)

            Dim label As New Label()
            label.BorderStyle = BorderStyle.Fixed3D ' 设置分割线的样式
            label.AutoSize = False
            label.Height = 2 ' 设置分割线的高度
            label.Width = 550 ' 设置分割线的宽度
            ' The divider falls between rows at y = 10 + (i+1)·110 + i·20, e.g. 120 under row 0
            ' and 250 under row 1, inside the margin before the next rows at 140 and 270.
            label.Location = New Point(startX, startY + (i + 1) * controlHeight + i * controlMargin)
            panel.Controls.Add(label)
        Next

        ' 设置滚动条范围
        Dim totalHeight As Integer = startY + files.Length * (controlHeight + controlMargin) + 40
        panel.AutoScrollMinSize = New Size(panel.ClientSize.Width, totalHeight)
    End Sub

    ''' <summary>
    ''' The path comes from the clicked button's Tag, so each delete button acts on its own row; the
    ''' list is rebuilt only after a confirmed, successful delete, while a failure just reports the
    ''' exception message.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
        Dim button As Button = DirectCast(sender, Button)
        Dim filePath As String = DirectCast(button.Tag, String) ' 获取绑定在按钮上的文件路径

        ' 获取文件名（不包含扩展名）
        Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(filePath)

        ' 显示确认对话框
        Dim result As DialogResult = MessageBox.Show($"是否确定删除截面 '{fileName}'?", "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Try
                File.Delete(filePath)
                ' 删除文件成功
                ' 刷新界面
                LoadFiles()
            Catch ex As Exception
                ' 删除文件失败
                MessageBox.Show($"删除文件 '{fileName}' 时发生错误：{ex.Message}", "删除失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


End Class
