' Provides a settings form that edits three values kept as attributes under /Setting/Page24 and a
' scrolling panel of attributes read from a template file, with two reader classes behind it. On
' load the form wires click handlers, fills the three text boxes from settings and builds the
' panel; after that, every keystroke writes straight back through Setting. The panel's template is
' chosen by an index read through GETvalue from /Setting/Home/Module4/@ComboBox1. GETvalue reads
' XPath nodes from setting.xml beside the assembly. GETpat reads them from a file produced by
' HDkeyen.HDXL, which it deletes right after loading.
Imports System.IO
Imports System.Reflection
Imports Newtonsoft
Imports Newtonsoft.Json


Public Class Form24
    ''' <summary>
    ''' Walks the control tree depth-first, subscribing Control_MouseClick on each container and
    ''' each child, so a click on any nested control reaches the handler.
    ''' </summary>
    Private Sub AddClickHandler(ByVal parentControl As Control)
        Dim g As Graphics = Me.CreateGraphics()
        Dim scaleX As Single = g.DpiX / 96.0F
        Dim scaleY As Single = g.DpiY / 96.0F
        g.Dispose()

        For Each ctrl As Control In parentControl.Controls
            ' 给父控件添加鼠标单击事件处理程序
            AddHandler parentControl.MouseClick, AddressOf Control_MouseClick

            ' 给子控件添加鼠标单击事件处理程序
            AddHandler ctrl.MouseClick, AddressOf Control_MouseClick

            ' 递归为子容器中的控件添加鼠标单击事件处理程序
            If ctrl.HasChildren Then
                AddClickHandler(ctrl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A click on any wired control takes the form out of always-on-top.
    ''' </summary>
    Private Sub Control_MouseClick(sender As Object, e As MouseEventArgs)
        Me.TopMost = False
    End Sub
    ''' <summary>
    ''' When a loaded value differs from the designer text, setting Text raises that box's
    ''' TextChanged handler, which writes the same value straight back to settings.
    ''' </summary>
    Private Sub Form24_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddClickHandler(Me)
        TextBox1.Text = GETvalue("Path", "")
        TextBox2.Text = GETvalue("Count", "")
        TextBox3.Text = GETvalue("Spacing", "")
        Me.AllowDrop = True
        TextBox1.AllowDrop = True
        UpdateFour()
        Dim H As New hdstart
        H.SetSmoothFontForControls(Me)
        Me.Icon = H.GETicon()
        Me.AutoScaleMode = AutoScaleMode.Dpi

    End Sub
    ''' <summary>
    ''' The template index comes from GETvalue.GETdouble and is converted with CInt. A missing value
    ''' gives 0, so the first entry of GetFile() is used; the index must fall inside that list. Each
    ''' attribute name from GetPatname becomes one label and text box row.
    ''' </summary>
    Private Sub UpdateFour()

        ' Removes rows from any earlier build so a rebuild does not stack duplicates.
        Panel7.Controls.Clear()
        Dim S As New Setting
        Panel7.AutoScroll = True
        Dim G As New GETvalue
        Dim B As Integer = CInt(G.GETdouble("Home", "Module4", "ComboBox1"))
        Dim fileName As String = S.GetFile()(B)
        Dim listpat As List(Of String) = S.GetPatname(fileName)
        Dim point1 As New Point(10, 30)
        Dim listt As New List(Of TextBox)
        For i As Integer = 0 To listpat.Count - 1
            Dim lbl As New Label
            lbl.Text = listpat(i) + ":"
            lbl.Size = New Size(120, 18)
            lbl.Location = point1
            lbl.Font = New Font("黑体", 14.25, FontStyle.Regular, GraphicsUnit.Point)
            Panel7.Controls.Add(lbl)

            Dim tb As New TextBox
            ' The box name is the attribute name; TextBox_Changed builds its XPath from it, so the
            ' two must match.
            tb.Name = listpat(i)
            tb.Text = S.GETpat(fileName, "/Base/Table/@" + listpat(i))
            tb.Size = New Size(120, 15)
            ' Rows step 35 pixels from Y=30 (30, 65, 100…). Each box sits at X=140, 5 pixels above
            ' its label's Y, so it lines up with the 18-pixel-high label.
            tb.Location = New Point(140, point1.Y - 5)
            tb.Font = New Font("黑体", 12, FontStyle.Regular, GraphicsUnit.Point)
            Panel7.Controls.Add(tb)
            ' The handler is attached only after Text is filled, so filling the panel does not
            ' write anything back.
            AddHandler tb.TextChanged, AddressOf TextBox_Changed
            listt.Add(tb)
            point1 = New Point(point1.X, point1.Y + 35)
        Next
        ' Runs after the panel is built. File.Delete does nothing for a missing file, but it
        ' throws if the Buckle\Buckle2 folder itself is missing.
        Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        '删数据
        File.Delete(Path.Combine(currentPath + "\Buckle\Buckle2\HDdata.xml"))
        '删DWG
        File.Delete(Path.Combine(currentPath + "\Buckle\Buckle2\HDdata.dwg"))
    End Sub
    ''' <summary>
    ''' Resolves the template file again on every keystroke with the same index lookup as
    ''' UpdateFour. If that setting changed in the meantime, the write goes to a different file.
    ''' </summary>
    Private Sub TextBox_Changed(sender As Object, e As EventArgs)
        ' 这里可以获取 TextBox 的内容并处理它
        Dim tb As TextBox = CType(sender, TextBox)
        Dim S As New Setting
        Dim G As New GETvalue
        Dim B As Integer = CInt(G.GETdouble("Home", "Module4", "ComboBox1"))
        Dim fileName As String = S.GetFile()(B)
        S.savepat(fileName, "/Base/Table/@" + tb.Name, tb.Text)
    End Sub

    Private Sub HdButton3_Click(sender As Object, e As EventArgs) Handles HdButton3.Click
        Me.Close()
    End Sub
    Private Function GETvalue(name As String, mud As String) As String
        Dim S As New Setting
        Dim S1 As String
        If mud <> "" Then
            S1 = S.GETSETstring("/Setting/Page24/" + mud + "/@" + name)
        ElseIf mud = "" Then
            S1 = S.GETSETstring("/Setting/Page24/@" + name)
        End If
        Return S1
    End Function
    ''' <summary>
    ''' Uses the same path rules as GETvalue, so a value saved here is read back by the matching
    ''' GETvalue call.
    ''' </summary>
    Private Sub save(name As String, mud As String, value As String)
        Dim S As New Setting
        If mud <> "" Then
            S.save("/Setting/Page24/" + mud + "/@" + name, value)
        End If
        If mud = "" Then
            S.save("/Setting/Page24/@" + name, value)
        End If

    End Sub

    ''' <summary>
    ''' Every keystroke saves the whole current text, so no separate save step is needed.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        save("Path", "", TextBox1.Text)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Using dialog As New OpenFileDialog()
            ' 设置筛选器
            dialog.Filter = "Excel 文件 (*.xlsx)|*.xlsx"
            ' 设置筛选器索引
            dialog.FilterIndex = 1
            ' 设置对话框标题
            dialog.Title = "选择 Excel 文件"
            ' 设置是否在关闭对话框之前还原当前目录
            dialog.RestoreDirectory = True
            ' 检查文件是否存在
            dialog.CheckFileExists = True
            dialog.CheckPathExists = True

            ' 显示对话框
            If dialog.ShowDialog() = DialogResult.OK Then
                ' 获取选择的文件名
                Dim selectedFileName As String = dialog.FileName

                ' 验证文件类型
                Dim fileExtension As String = Path.GetExtension(selectedFileName).ToLower()
                ' The extension is lower-cased before comparing, so "Book.XLSX" passes. A name
                ' typed into the dialog with another extension is rejected here.
                If fileExtension = ".xlsx" OrElse fileExtension = ".xls" Then
                    ' 文件类型是xlsx或xls
                    TextBox1.Text = selectedFileName
                Else
                    ' 文件类型不是xlsx或xls，显示错误消息
                    MessageBox.Show("请选择.xlsx格式的文件", "无效文件类型", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End Using
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        save("Count", "", TextBox2.Text)
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        save("Spacing", "", TextBox3.Text)
    End Sub

End Class

''' <summary>
''' Each call reads the template through GETSETstring, which reloads the file, so there is no
''' caching between calls.
''' </summary>
Public Class GETpat
    ''' <summary>
    ''' Only the exact text "1" gives True; any other value, an empty string or Nothing gives False.
    ''' </summary>
    Public Function GETBoolean(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As Boolean
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring(fileName, path1 + "/" + path2 + "/@" + name)
        End If
        If path2 = "" Then
            string1 = GETSETstring(fileName, path1 + "/@" + name)
        End If
        If string1 = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GETstring(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As String
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring(fileName, path1 + "/" + path2 + "/@" + name)
        ElseIf path2 = "" Then
            string1 = GETSETstring(fileName, path1 + "/@" + name)
        End If
        Return string1
    End Function
    ''' <summary>
    ''' Parses with the current culture and returns the number re-formatted as text. For example,
    ''' "12.50" becomes "12.5" where '.' is the decimal separator. Unparsable or missing values give
    ''' "0".
    ''' </summary>
    Public Function GETdouble(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As String
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring(fileName, path1 + "/" + path2 + "/@" + name)
        End If
        If path2 = "" Then
            string1 = GETSETstring(fileName, path1 + "/@" + name)
        End If
        Dim d As Double
        If Double.TryParse(string1, d) Then
            Return CStr(d)
        Else
            Return CStr(0)
        End If
    End Function

    ''' <summary>
    ''' The file path comes from HDkeyen.HDXL, given the template's .HDP file and the Buckle\Buckle2
    ''' folder. The file is loaded and deleted at once, so each call works from a fresh copy.
    ''' </summary>
    Public Function GETSETstring(ByVal fileName As String, name As String) As String
        Try
            ' 获取当前代码所在程序集的路径
            Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim keyen As New HDkeyen
            Dim filePath As String = keyen.HDXL(Path.Combine(currentPath + "\template", fileName + ".HDP"), Path.Combine(currentPath + "\Buckle\Buckle2"))
            ' 文件路径
            ' 检查文件是否存在
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If
            ' 使用 XmlDocument 类加载 XML 文件
            Dim doc As New Xml.XmlDocument
            doc.Load(filePath)
            ' Deletion happens before the lookup; if the load fails, the catch below is reached
            ' and nothing is deleted.
            File.Delete(filePath)
            ' 搜索指定的节点
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)
            ' A missing node gives an empty string. Any exception, including the
            ' FileNotFoundException above, is swallowed, and the function then ends without Return
            ' and yields Nothing.
            If node IsNot Nothing Then
                Return node.Value
            End If
            Return String.Empty
        Catch ex As Exception
            ' 忽略异常
        End Try
    End Function
End Class
''' <summary>
''' A plain data holder; Attributes stays Nothing until a caller assigns a dictionary.
''' </summary>
Public Class XmlElementInfo
    Public Property ElementName As String
    Public Property Attributes As Dictionary(Of String, String)
End Class
''' <summary>
''' Reads from setting.xml next to the assembly; every path is rooted at /Setting, and the file is
''' reloaded on each call.
''' </summary>
Public Class GETvalue
    ''' <summary>
    ''' Only "1" counts as True, so a missing file, missing node or any other text gives False.
    ''' </summary>
    Public Function GETBoolean(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As Boolean
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/" + path2 + "/@" + name)
        End If
        If path2 = "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/@" + name)
        End If
        If string1 = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GETstring(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As String
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/" + path2 + "/@" + name)
        ElseIf path2 = "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/@" + name)
        End If
        Return string1
    End Function
    ''' <summary>
    ''' Missing or unparsable values give 0.0. Parsing uses the invariant culture's decimal
    ''' separator.
    ''' </summary>
    Public Function GETdouble(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As Double
        Dim string1 As String
        If path2 <> "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/" + path2 + "/@" + name)
        End If
        If path2 = "" Then
            string1 = GETSETstring("/Setting/" + path1 + "/@" + name)
        End If
        Dim d As Double
        ' AllowThousands plus Float accepts "1,234.5" as 1234.5 and "1e3" as 1000.
        If Double.TryParse(string1, System.Globalization.NumberStyles.Float Or System.Globalization.NumberStyles.AllowThousands, System.Globalization.CultureInfo.InvariantCulture, d) Then
            Return d
        Else
            Return 0.0 ' 或者其他适当的默认值
        End If
    End Function
    ''' <summary>
    ''' Unlike GETpat, the file is not deleted. A missing node returns an empty string, while any
    ''' exception falls through to the end and yields Nothing.
    ''' </summary>
    Public Function GETSETstring(ByVal name As String) As String
        Try
            ' 获取当前代码所在程序集的路径
            Dim currentPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

            ' 文件路径
            Dim filePath As String = Path.Combine(currentPath, "setting.xml")

            ' 检查文件是否存在
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If
            ' 使用 XmlDocument 类加载 XML 文件
            Dim doc As New Xml.XmlDocument
            doc.Load(filePath)

            ' 搜索指定的节点
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)

            If node IsNot Nothing Then
                Return node.Value
            End If

            Return String.Empty
        Catch ex As Exception
            ' 忽略异常
        End Try
    End Function
End Class
