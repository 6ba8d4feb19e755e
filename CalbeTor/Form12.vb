' Lets the user pick one of the .HDs files in the "right" folder beside the running assembly and
' copy it over right\Public\right.HDs. Loading builds a scrollable list with one row per file: a
' radio button, an HDControl preview and a delete button. Each radio button's file path is
' recorded in a dictionary. The confirm button reads that dictionary to find the checked file, and
' deleting a file rebuilds the whole list through the same loading routine.
Imports System.IO

Public Class Form12
    ''' <summary>
    ''' Maps each generated radio button to its file's full path; it is cleared and refilled on
    ''' every rebuild, so it holds only the current rows.
    ''' </summary>
    Private radioButtonsAndFiles As New Dictionary(Of RadioButton, String)()
    Public dllDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Dim form As New Form2
        For Each kvp In radioButtonsAndFiles
            If kvp.Key.Checked Then
                Dim sourcePath As String = kvp.Value
                Dim targetDirectory As String = dllDirectory
                ' Only the first checked button is used and the fixed target is overwritten; if
                ' none is checked nothing is copied, but the form still closes.
                Dim targetPath As String = Path.Combine(targetDirectory, "right\Public\right.HDs")
                ' 覆盖文件
                File.Copy(sourcePath, targetPath, True)
                Exit For
            End If
        Next
        Me.Close()
    End Sub
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    Private Sub Form12_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFiles()
        Dim start As New hdstart
        Me.Icon = start.GETicon()
        start.SetSmoothFontForControls(Me)

    End Sub

    Private Sub LoadFiles()
        Dim ListOfButtonText As New List(Of Control)
        ListOfButtonText.Add(HdButton13)
        ListOfButtonText.Add(HdButton14)
        ' Everything except the two buttons is removed and disposed, so a rebuild after a delete
        ' starts from an empty layout.
        For Each ctrl As Control In Me.Controls
            If Not ListOfButtonText.Contains(ctrl) Then
                Me.Controls.Remove(ctrl)
                ctrl.Dispose()
            End If
        Next
        radioButtonsAndFiles.Clear()
        ' Only files directly inside the right folder are listed, so the target file in the Public
        ' subfolder is never offered; a missing folder makes GetFiles throw.
        Dim filesInFolder As String() = Directory.GetFiles(Path.Combine(dllDirectory, "right"), "*.HDs")

        Dim paddingX As Integer = 10
        Dim paddingY As Integer = 10
        Dim controlHeight As Integer = 110
        Dim controlSpacing As Integer = 20

        ' 创建一个子控件，用于添加滚动条
        Dim subContainer As New Panel()
        subContainer.AutoScroll = True
        subContainer.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height)
        subContainer.Location = New Point(0, 0)
        Me.Controls.Add(subContainer)

        Dim labelFont As New Font("黑体", 15, FontStyle.Regular)

        For i As Integer = 0 To filesInFolder.Length - 1
            Dim filePath As String = filesInFolder(i)
            Dim fileName As String = Path.GetFileNameWithoutExtension(filesInFolder(i))
            Dim radioButton As New RadioButton()
            radioButton.Text = fileName
            radioButton.AutoSize = True
            ' Rows are 130 pixels apart (110 height plus 20 spacing), so row 0 starts at y 10, row
            ' 1 at 140 and row 2 at 270.
            radioButton.Location = New Point(paddingX, paddingY + i * (controlHeight + controlSpacing))
            radioButton.Font = labelFont
            subContainer.Controls.Add(radioButton)
            radioButtonsAndFiles.Add(radioButton, filesInFolder(i))

            Dim Hdcontrol As New HDControl(filesInFolder(i))
            Hdcontrol.Size = New Size(200, 100)
            Hdcontrol.Location = New Point(paddingX + 250, paddingY + i * (controlHeight + controlSpacing))
            Hdcontrol.LoadPointsFromFile(filesInFolder(i))
            subContainer.Controls.Add(Hdcontrol)

            Dim deleteButton As New Button()

            deleteButton.Text = "删除"
            ' The Tag carries the path so the one shared click handler knows which file to delete.
            deleteButton.Tag = filePath
            deleteButton.Size = New Size(60, 30)

            ' The preview spans x 260 to 460, so the button sits at x 490, 35 pixels below the
            ' preview's top.
            deleteButton.Location = New Point(Hdcontrol.Right + 30, Hdcontrol.Top + 35)
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click
            subContainer.Controls.Add(deleteButton)

            ' 创建分隔线
            Dim line As New Label()
            line.BorderStyle = BorderStyle.Fixed3D
            line.AutoSize = False
            line.Height = 2
            line.Width = 550
            ' The separator lies 110 pixels below its row's top, for example y 120 for row 0,
            ' inside the 20-pixel gap before the next row.
            line.Location = New Point(paddingX, paddingY + (i + 1) * controlHeight + i * controlSpacing)
            subContainer.Controls.Add(line)

        Next
        ' 计算滚动区域的最小大小
        Dim scrollRegionHeight As Integer = paddingY + filesInFolder.Length * (controlHeight + controlSpacing) + 40
        ' With three files the scroll height is 10 + 3 × 130 + 40 = 440 pixels; the width matches
        ' the panel, so only vertical scrolling is needed.
        subContainer.AutoScrollMinSize = New Size(subContainer.ClientSize.Width, scrollRegionHeight)
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
        Dim button As Button = DirectCast(sender, Button)
        Dim filePath As String = button.Tag.ToString()
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)

        If MessageBox.Show($"是否确定删除截面 '{fileName}'?", "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Try
                File.Delete(filePath)
                ' The rebuild drops the deleted row; if Delete throws, the list stays as it was
                ' and the error message is shown instead.
                LoadFiles()
            Catch ex As Exception
                MessageBox.Show($"删除文件 '{fileName}' 时发生错误：{ex.Message}", "删除失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
