' Lets the user delete variables from a template. On load, it reads the saved ComboBox1 index,
' takes that entry from Setting.GetFile as the template name, and shows one checkbox and label for
' each name from GetPatname. When the delete button is pressed and the user confirms, DeleteValue
' runs once for each checked name. Loading the form also removes HDdata.xml and HDdata.dwg from
' the Buckle2 folder.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml

Public Class Form25
    ''' <summary>
    ''' Kept parallel to patnameLabels: the checkbox at index i selects the name at index i. Both
    ''' lists are filled only in UpdateFour.
    ''' </summary>
    Private checkBoxList As New List(Of CheckBox)
    Private patnameLabels As New List(Of String)

    ''' <summary>
    ''' Template name chosen in UpdateFour; the delete button passes it to DeleteValue.
    ''' </summary>
    Dim Pname As String
    Private Sub Form25_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call UpdateFour()
        Dim hdst As New hdstart
        hdst.SetSmoothFontForControls(Me)
        Me.Icon = hdst.GETicon()
        Me.AutoScaleMode = AutoScaleMode.Dpi
    End Sub


    Private Sub UpdateFour()

        Panel7.Controls.Clear()


        Dim S As New Setting()

        Panel7.AutoScroll = True

        '选择过滤器

        Dim Pnamevalue As Integer = CInt(GETvalue("ComboBox1", ""))


        Dim pnames As List(Of String) = S.GetFile()

        ' The saved ComboBox1 value is an index into pnames and must be in range, or the indexer
        ' throws.
        Pname = pnames(Pnamevalue)


        Dim Patnames As List(Of String) = S.GetPatname(Pname)

        Dim currentPosition As New Point(10, 30)

        '定义一个新的列表来存储文本控件
        Dim textBoxList As New List(Of TextBox)()
        Dim labelTextList As New List(Of String)
        ' Rows are 40 px apart, each with a label 20 px right of its checkbox. The first checkbox
        ' is at (10,30) with its label at (30,30); the second checkbox is at (10,70).
        For i As Integer = 0 To Patnames.Count - 1

            Dim textBox As New CheckBox()
            textBox.Name = "checkBox_" & i
            textBox.Text = ""

            textBox.Size = New System.Drawing.Size(20, 20)
            textBox.Location = currentPosition
            textBox.Checked = False
            Panel7.Controls.Add(textBox)


            ' 创建并显示Label
            Dim label As New Label()
            label.Text = "变量" & i + 1 & ":" & Patnames(i)
            label.Size = New Size(160, 25)
            label.Location = New Point(currentPosition.X + 20, currentPosition.Y)
            label.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)

            Panel7.Controls.Add(label)


            checkBoxList.Add(textBox)
            patnameLabels.Add(Patnames(i))

            currentPosition = New Point(currentPosition.X, currentPosition.Y + 40)

        Next

        '删除过程文件
        Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)


        Dim filename1 As String = System.IO.Path.Combine(path & "\Buckle\Buckle2\HDdata.xml")

        ' File.Delete raises no error when the file is absent, as long as its folder exists.
        System.IO.File.Delete(filename1)

        Dim filename2 As String = System.IO.Path.Combine(path & "\Buckle\Buckle2\HDdata.dwg")

        System.IO.File.Delete(filename2)

    End Sub

    Private Function GETvalue(name As String, mud As String) As String
        Dim S As New Setting()
        Dim value As String = Nothing
        If mud <> "" Then
            value = S.GETSETstring("/Setting/Page21/" & mud & "/@" & name)
        ElseIf mud = "" Then
            value = S.GETSETstring("/Setting/Page21/@" & name)
        End If
        Return value
    End Function

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Dim selectedPatnames As New List(Of String)()

        For i As Integer = 0 To checkBoxList.Count - 1
            If checkBoxList(i).Checked Then
                selectedPatnames.Add(patnameLabels(i))
            End If
        Next

        ' Deletion happens only on OK, but the form closes either way.
        If MessageBox.Show("确定要删除已选择的变量吗？", "确认删除", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
            For Each Patname As String In selectedPatnames
                DeleteValue(Pname, Patname)
            Next

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' 删除HDP文件中的内容
    ''' </summary>
    Public Sub DeleteValue(Pname As String, Dname As String)
        ' The template is edited through a working copy. HDK.HDXL gets the template path and the
        ' Buckle2 folder, and the path it returns is edited as XML. That path goes back to
        ' HDK.UpdateHDP with the template path and is then deleted.
        Dim xmlDoc As New XmlDocument()

        ' 读取HDP文件内容
        Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Dim HDK As New HDkeyen

        Dim HDP As String = HDK.HDXL(System.IO.Path.Combine(path & "\template", Pname & ".HDP"), System.IO.Path.Combine(path & "\Buckle\Buckle2"))


        ' 加载XML文档
        xmlDoc.Load(HDP)


        ' 获取所有子节点
        Dim nodeList As XmlNodeList = xmlDoc.SelectNodes("//Patname | //Basis | //Table")

        ' With no matching element, it returns before saving or calling UpdateHDP.
        If nodeList.Count = 0 Then
            MessageBox.Show("未找到需要处理的节点")
            Return
        End If

        ' 遍历节点列表
        For Each node As XmlNode In nodeList
            ' 检查节点是否有属性
            If node.Attributes IsNot Nothing Then
                ' 获取节点的属性
                Dim attr As XmlAttribute = node.Attributes(Dname)

                ' 删除属性
                If attr IsNot Nothing Then
                    ' This removes the attribute named Dname from every Patname, Basis or Table
                    ' element at any depth.
                    node.Attributes.Remove(attr)
                End If
            End If
        Next

        ' 保存修改后的XML文档
        xmlDoc.Save(HDP)

        HDK.UpdateHDP(System.IO.Path.Combine(path & "\template", Pname & ".HDP"), HDP)

        File.Delete(HDP)

    End Sub

    Private Sub HdButton1_Click(sender As Object, e As EventArgs) Handles HdButton1.Click
        Me.Close()
    End Sub
End Class
