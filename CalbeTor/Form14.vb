' Lets the user pick a section name that exists in all four side folders (upper, lower, left,
' right) next to the executable, then either activate it or delete it. On load, GETFile computes
' the names shared by the folders into GETF, and LoadFiles rebuilds a scrolling list with one
' radio button and one delete button per name. The OK button copies the chosen name's .HDs file
' from each folder over that folder's Public\<folder>.HDs. A delete removes the name from every
' folder and then reruns LoadFiles, so the list and radioButtonsAndFiles always come from the same
' GETF.
Imports System.IO
Imports System.Reflection

Public Class Form14
    ''' <summary>
    ''' Base names (no extension) found in every folder; GETFile replaces it with a new list, and it
    ''' is not reset between rebuilds.
    ''' </summary>
    Public GETF As New List(Of String)
    ''' <summary>
    ''' Maps each radio button to its base name. It is cleared on every rebuild so that entries for
    ''' disposed buttons do not linger.
    ''' </summary>
    Dim radioButtonsAndFiles As New Dictionary(Of RadioButton, String)()
    ''' <summary>
    ''' Holds the font shared by all radio buttons so the previous one can be disposed on the next
    ''' rebuild.
    ''' </summary>
    Private listFont As Font
    Public dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' 获取用户选择的文件路径
        For Each entry In radioButtonsAndFiles
            ' Only the first checked button is acted on. If none is checked, nothing is copied and
            ' the form still closes.
            If entry.Key.Checked Then
                Dim selectedFile As String = entry.Value

                ' 设置search_directories
                Dim searchdirs = New Dictionary(Of String, String)() From {
                    {Path.Combine(dllDirectory, "upper"), Path.Combine(dllDirectory, "upper\Public\upper.HDs")},
                    {Path.Combine(dllDirectory, "lower"), Path.Combine(dllDirectory, "lower\Public\lower.HDs")},
                    {Path.Combine(dllDirectory, "left"), Path.Combine(dllDirectory, "left\Public\left.HDs")},
                    {Path.Combine(dllDirectory, "right"), Path.Combine(dllDirectory, "right\Public\right.HDs")}
                }

                For Each entry2 In searchdirs
                    Dim selectedFilePath As String = Path.Combine(entry2.Key, selectedFile & ".HDs")
                    If File.Exists(selectedFilePath) Then
                        File.Copy(selectedFilePath, entry2.Value, True)
                    End If
                Next

                Exit For
            End If
        Next
        Me.Close()
    End Sub
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' LoadFiles must run before the font helper so that the generated controls exist when it
        ' runs.
        LoadFiles()
        Dim hdstart As New hdstart()
        hdstart.SetSmoothFontForControls(Me)
        Me.Icon = hdstart.GETicon()
    End Sub

    Private Sub LoadFiles()
        GETFile()
        ' Everything except the two fixed buttons is removed and disposed, including the previous
        ' panel and its rows.
        radioButtonsAndFiles.Clear()

        ' 定义保留按钮的集合
        Dim buttonsToKeep As New List(Of Control)() From {
                HdButton13, HdButton14
        }

        ' 删除不在集合中的按钮
        For Each button As Control In Controls
            If Not buttonsToKeep.Contains(button) Then
                Controls.Remove(button)
                button.Dispose()
            End If
        Next

        ' 设定参数
        Dim startY As Integer = 10
        Dim leftmargin As Integer = 30
        Dim spacing As Integer = 50 ' 行距
        Dim marginleft As Integer
        marginleft = 10

        ' 创建一个 Panel
        Dim panel As New Panel()
        panel.AutoScroll = True
        ' The panel fills the client area; scrolling comes from AutoScrollMinSize, which is set
        ' after the rows are added.
        panel.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height)
        panel.Location = New System.Drawing.Point(0, 0)
        Me.Controls.Add(panel)

        ' The old font is disposed only after the controls that used it have been removed.
        If listFont IsNot Nothing Then listFont.Dispose()
        Dim font15 As New Font("黑体", 15, FontStyle.Regular)
        listFont = font15

        ' 循环创建单选框、删除按钮和分隔线
        For i As Integer = 0 To GETF.Count - 1
            Dim fileName = GETF(i)
            Dim displayName = Path.GetFileNameWithoutExtension(GETF(i))

            ' 创建单选框
            Dim radioButton As New RadioButton()
            radioButton.Text = displayName
            radioButton.AutoSize = True
            ' startY (10) is used as the x coordinate. Rows are 60 pixels apart, so row i=2 sits
            ' at y = 30 + 2*60 = 150.
            radioButton.Location = New System.Drawing.Point(startY, leftmargin + i * (spacing + marginleft))
            radioButton.Font = font15
            panel.Controls.Add(radioButton)

            ' 存储 RadioButton 控件和文件路径的对应关系
            radioButtonsAndFiles.Add(radioButton, GETF(i))

            ' 创建删除按钮
            Dim deleteButton As New Button()
            deleteButton.Text = "删除"
            ' The Tag carries the base name to DeleteButton_Click.
            deleteButton.Tag = GETF(i)
            deleteButton.Size = New System.Drawing.Size(60, 30)
            deleteButton.Location = New System.Drawing.Point(startY + 170, leftmargin + i * (spacing + marginleft))
            AddHandler deleteButton.Click, AddressOf DeleteButton_Click
            panel.Controls.Add(deleteButton)

            ' 创建分隔线
            Dim separator As New Label()
            separator.BorderStyle = BorderStyle.Fixed3D
            separator.AutoSize = False
            separator.Height = 2
            separator.Width = 230
            ' The line sits 5 pixels above the next row's slot. For i=2: 30 + 3*50 + 2*10 - 5 =
            ' 195, just above row 3 at 210.
            separator.Location = New System.Drawing.Point(startY, leftmargin + (i + 1) * spacing + i * marginleft - 5)  ' 调整分隔线的位置
            panel.Controls.Add(separator)
        Next

        ' 根据单选框数量设置 panel 的滚动条属性
        Dim panelHeight As Integer = leftmargin + GETF.Count * spacing + GETF.Count * marginleft + 30
        ' With 3 names the height is 30 + 150 + 30 + 30 = 240, leaving 30 pixels below the last
        ' row.
        panel.AutoScrollMinSize = New System.Drawing.Size(0, panelHeight)
    End Sub


    Public Sub GETFile()
        ' Create a list of directories to search
        Dim searchDirs As String() = {
            Path.Combine(dllDirectory, "upper"),
            Path.Combine(dllDirectory, "lower"),
            Path.Combine(dllDirectory, "left"),
            Path.Combine(dllDirectory, "right")
            }

        ' Create a list to store the sets of base file names for each directory
        Dim fileSets As New List(Of HashSet(Of String))

        ' Gather the sets of base file names for each directory
        For Each dir As String In searchDirs
            ' Only files directly in the folder are listed, so Public\*.HDs is not counted. A
            ' missing folder makes GetFiles throw.
            Dim files As String() = Directory.GetFiles(dir)
            Dim fileSet As New HashSet(Of String)(files.Select(Function(f) Path.GetFileNameWithoutExtension(f)))
            fileSets.Add(fileSet)
        Next

        ' For each pair of sets, keep only the intersection
        Dim intersectionSet As HashSet(Of String) = fileSets(0)
        ' fileSets(0) is intersected in place. Example: {A,B} ∩ {A,B} ∩ {A} ∩ {A} gives {A}, and
        ' names are compared case-sensitively.
        For i As Integer = 1 To fileSets.Count - 1
            intersectionSet.IntersectWith(fileSets(i))
        Next

        ' Convert the HashSet to a List
        Dim intersectionList As List(Of String) = New List(Of String)(intersectionSet)
        GETF = intersectionList
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs)
        Dim deleteButton As Button = DirectCast(sender, Button)
        Dim fileName As String = CStr(deleteButton.Tag)
        ' Create a list of directories to delete files from
        Dim searchDirs As String() = {
        Path.Combine(dllDirectory, "upper"),
        Path.Combine(dllDirectory, "lower"),
        Path.Combine(dllDirectory, "left"),
        Path.Combine(dllDirectory, "right")
    }

        ' 弹出消息框询问用户是否真的要删除文件
        If MessageBox.Show($"是否确定删除所有名为 '{fileName}' 的外框截面吗?",
               "确认删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Try
                ' 删除所有搜索目录下所有名为fileName加上任意扩展名的文件
                For Each dir As String In searchDirs
                    ' The wildcard can match longer names such as "A.b.HDs", so the filter keeps
                    ' only files whose base name equals fileName, ignoring case.
                    Dim files As String() = Directory.GetFiles(dir, fileName & ".*").Where(Function(f) String.Equals(Path.GetFileNameWithoutExtension(f), fileName, StringComparison.OrdinalIgnoreCase)).ToArray()
                    For Each filePath As String In files
                        File.Delete(filePath)
                    Next
                Next
                ' The list is rebuilt only if every deletion succeeded. If a deletion fails, files
                ' already removed stay removed and the old list remains on screen.
                LoadFiles()
            Catch ex As Exception
                MessageBox.Show($"删除文件时发生错误：{ex.Message}",
                        "删除失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub


End Class
