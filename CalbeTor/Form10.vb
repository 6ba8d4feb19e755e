' Lets the user pick one of the .HDs section files in the "lower" folder next to the running
' assembly and make it the current lower section, or delete files from that folder. LoadFiles
' builds a scrolling panel with one row per file: a radio button, a preview, a delete button and a
' separator line. The radioButtonsAndFiles map ties each radio button to its file path. The
' confirm button reads that map, and each delete rebuilds the whole list.
Imports System.IO

Public Class Form10
    ''' <summary>
    ''' Filled only by LoadFiles, which clears it first, so it holds just the rows currently on
    ''' screen.
    ''' </summary>
    Private radioButtonsAndFiles As New Dictionary(Of RadioButton, String)()
    ' 添加一个全局变量来存储DLL所在的路径
    Public dllDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

    ''' <summary>
    ''' Copies the file behind the checked radio button over lower\Public\lower.HDs, then closes the
    ''' form. All radio buttons sit in one panel, so at most one is checked. With none checked,
    ''' nothing is copied and the form still closes.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        For Each pair As KeyValuePair(Of RadioButton, String) In radioButtonsAndFiles
            If pair.Key.Checked Then
                Dim SelectedFile As String = pair.Value

                ' 复制选中的文件到运行目录的下截面文件
                Dim destinationFilePath As String = System.IO.Path.Combine(dllDirectory, "lower\Public\lower.HDs")
                ' Overwrite is True, so an existing lower.HDs is replaced. The lower\Public folder
                ' must already exist.
                System.IO.File.Copy(SelectedFile, destinationFilePath, True)
                Exit For
            End If
        Next
        Me.Close()
    End Sub
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list is built first, then the form gets its icon and font setup from hdstart.
    ''' </summary>
    Private Sub Form10_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' 加载单选按钮和文件
        LoadFiles()
        Dim starter As New hdstart()
        Me.Icon = starter.GETicon()
        starter.SetSmoothFontForControls(Me)
    End Sub
    ''' <summary>
    ''' Removes every control except the two buttons, including the previous panel on a reload. It
    ''' then clears the map and creates a new panel with one row per file. It runs at load and after
    ''' every successful delete.
    ''' </summary>
    Private Sub LoadFiles()
        Dim Btnall As New List(Of Control) From {
            HdButton13,
            HdButton14
        }
        ' 移除已创建的单选按钮和删除按钮
        For Each ctrl As Control In Me.Controls
            If Not Btnall.Contains(ctrl) Then ' 如果不是确定或取消按钮
                Me.Controls.Remove(ctrl)
                ctrl.Dispose()
            End If
        Next
        radioButtonsAndFiles.Clear()

        ' GetFiles searches only the top folder, so files under lower\Public are not listed.
        Dim fileNames As String() = Directory.GetFiles(Path.Combine(dllDirectory, "lower"), "*.HDs")
        ' 设置布局的起始位置和间距
        Dim startX As Integer = 10
        Dim startY As Integer = 10
        Dim controlHeight As Integer = 110
        Dim spacing As Integer = 20

        ' 创建一个面板以容纳所有控件
        Dim filePanel As New Panel()
        filePanel.AutoScroll = True
        ' The panel is sized to the client area at build time and does not follow later resizing.
        filePanel.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        filePanel.Location = New Point(0, 0)
        Me.Controls.Add(filePanel)

        ' 设置更大的字体
        Dim largeFont As New Font("黑体", 15, FontStyle.Regular)
        For i As Integer = 0 To fileNames.Length - 1
            Dim fileName As String = fileNames(i)
            Dim displayName As String = Path.GetFileNameWithoutExtension(fileNames(i))

            ' 创建单选按钮
            Dim radioBtn As New RadioButton()
            radioBtn.Text = displayName
            radioBtn.AutoSize = True
            ' Each row is 130 pixels tall (110 + 20), so row i starts at y = 10 + i*130. For
            ' example, the third row (i = 2) starts at y = 270.
            radioBtn.Location = New Point(startX, startY + i * (controlHeight + spacing))
            radioBtn.Font = largeFont ' 设置字体
            filePanel.Controls.Add(radioBtn)

            ' 添加到字典 radioButtonsAndFiles
            radioButtonsAndFiles.Add(radioBtn, fileNames(i))

            ' 创建HDControl
            Dim previewControl As New HDControl(fileNames(i))
            previewControl.Size = New Size(200, 100)
            ' The preview starts 250 pixels right of the radio button: x = 260, reaching x = 460
            ' at 200 pixels wide.
            previewControl.Location = New Point(startX + 250, startY + i * (controlHeight + spacing))
            previewControl.LoadPointsFromFile(fileNames(i))
            filePanel.Controls.Add(previewControl)

            ' 创建删除按钮
            Dim deleteButton As New Button()
            deleteButton.Text = "删除"
            ' Every delete button shares one handler, which reads the file path from Tag.
            deleteButton.Tag = fileName ' 将文件路径存储在按钮的Tag属性中
            deleteButton.Size = New Size(60, 30)
            ' Sits at x = 460 + 30 = 490. Its y of top + 35 centres the 30-pixel button on the
            ' 100-pixel preview.
            deleteButton.Location = New Point(previewControl.Right + 30, previewControl.Top + 35)
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click
            filePanel.Controls.Add(deleteButton)

            ' 创建分隔符
            Dim separatorLine As New Label()
            separatorLine.BorderStyle = BorderStyle.Fixed3D
            separatorLine.AutoSize = False
            separatorLine.Height = 2 ' 设置分隔符的高度
            separatorLine.Width = 550
            separatorLine.Location = New Point(startX, startY + (i + 1) * controlHeight + i * spacing)
            filePanel.Controls.Add(separatorLine)
        Next

        ' 更新滚动条范围
        Dim panelHeight As Integer = startY + (fileNames.Length * (controlHeight + spacing)) + 40
        filePanel.AutoScrollMinSize = New Size(filePanel.ClientSize.Width, panelHeight)
    End Sub


    ''' <summary>
    ''' Deletes only after the user answers Yes, then rebuilds the list. If the delete or the
    ''' rebuild throws, the error message is shown and no rebuild follows.
    ''' </summary>
    Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
        ' 获取按钮的Tag属性中存储的文件路径
        Dim filePath As String = CType(CType(sender, Button).Tag, String)

        ' 获取文件名
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)

        ' 弹出消息窗口询问是否确定删除
        Dim result As DialogResult = MessageBox.Show(String.Format("是否确定删除截面 '{0}'?", fileName), "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            Try
                ' 删除文件
                File.Delete(filePath)

                ' 重新加载文件
                LoadFiles()
            Catch ex As Exception
                ' 弹出错误消息窗口
                MessageBox.Show(String.Format("删除文件 '{0}' 时发生错误：{1}", fileName, ex.Message), "删除失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
End Class
