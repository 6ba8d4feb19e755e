' Asks the user for a set of variable names, saves them to an XML template, and then has AutoCAD
' run a drawing command. On load it builds one label and text box row for each unit of the count
' read from the Page21 settings, and keeps the boxes in textBoxList. The button reads them back in
' the same order, writes template\bth.xml beside the assembly and closes the form. It then checks
' FindD8 and, if that passes, focuses the active drawing and queues the Savpt command.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports System.Drawing
Imports System.Data.Common
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class Form23
    Dim KeyPath As String
    Dim mD8 As New SoftKey.D8
    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim value As New GETvalue
        ' The count from GETdouble is stored in an Integer; a count of zero or less creates no
        ' rows and leaves only the button.
        Dim PCount As Integer = value.GETdouble("Page21", "", "Pcount")
        Dim Name As String = value.GETstring("Page21", "", "Name")

        ' 初始化一个列表来保存生成的 TextBox 控件
        textBoxList.Clear()

        ' 设置初始位置
        Dim currentPosition As New Point(10, 30) ' 开始位置

        ' 循环生成 Label 和 TextBox
        For i As Integer = 0 To PCount - 1
            ' 创建 Label
            Dim label As New Label()
            label.Text = "变量" & (i + 1) & "名称:"
            label.Size = New Size(120, 18) ' 设置 Label 宽度
            label.Location = currentPosition ' Label 的当前位置
            label.Font = New Font("黑体", 14.25!, FontStyle.Regular, GraphicsUnit.Point) ' 设置字体
            Me.Controls.Add(label)

            ' 创建 TextBox
            Dim textBox As New TextBox()
            textBox.Size = New Size(120, 15) ' 设置 TextBox 宽度
            textBox.Location = New Point(140, currentPosition.Y - 5) ' TextBox 位置对齐 Label
            textBox.Font = New Font("黑体", 14.25!, FontStyle.Regular, GraphicsUnit.Point) ' 设置字体
            Me.Controls.Add(textBox)

            ' 将生成的 TextBox 添加到列表中
            textBoxList.Add(textBox)

            ' 更新下一个 Label 的位置，向下偏移 40 像素
            currentPosition = New Point(currentPosition.X, currentPosition.Y + 40)
        Next

        ' With 3 rows the label Y positions are 30, 70 and 110, and the loop leaves Y at 150. That
        ' makes the form 250 high and puts the button at Y 160, just below the last row.
        Me.Size = New Size(290, currentPosition.Y + 100)
        HdButton13.Location = New Point(95, currentPosition.Y + 10)
        HdButton13.Size = New Size(100, 30)
        Dim mStart As New hdstart
        mStart.SetSmoothFontForControls(Me) ' 应用平滑字体
        Me.Icon = mStart.GETicon()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    End Sub

    ''' <summary>
    ''' Filled by Form23_Load and read by the button handler. Its order is the row order, which
    ''' fixes the attribute numbering in the XML.
    ''' </summary>
    Public textBoxList As New List(Of TextBox)()
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Dim names As New List(Of String)
        ' 循环遍历 textBoxList 列表中的每个 TextBox 控件
        For Each textBox As TextBox In textBoxList
            ' 获取 TextBox 控件中的值
            Dim value As String = textBox.Text
            ' 处理获取的值，例如将其添加到一个列表或数组中
            names.Add(value)
        Next
        ' The XML is written and the form closed before the FindD8 check, so the file is saved
        ' even when that check fails and the application exits.
        SevaXMLFile(names)
        Me.Close()

        '令牌号,请保持该令牌号唯一
        If mD8.FindD8(0, "DONGLE_TOKEN_PLACEHOLDER", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Return
        End If

        ' 激活 AutoCAD 绘图窗口
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.Window.Focus()
        End If

        ' 确保使用 SendStringToExecute 来发送命令,将界面保存为图片
        Try
            ' The trailing space ends the command string the way Enter would. SendStringToExecute
            ' queues the command to run after this handler returns, and only AutoCAD runtime
            ' exceptions from it are ignored.
            Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("Savpt ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' 忽略发送命令时的异常
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the file each time. With names a and b it writes a single Name element with
    ''' attributes Name1="a" and Name2="b"; an empty text box gives an empty attribute value, and no
    ''' names give an element without attributes.
    ''' </summary>
    Private Sub SevaXMLFile(name As List(Of String))
        '获取当前执行程序集的位置，并返回目标文件的路径
        Dim exePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim directoryPath As String = System.IO.Path.GetDirectoryName(exePath)
        ' 拼接目标文件的路径
        Dim filePath As String = System.IO.Path.Combine(directoryPath, "template\" & "bth.xml")
        ' 检查文件所在的目录是否存在，如果不存在则创建目录
        Dim dir As String = System.IO.Path.GetDirectoryName(filePath)
        If Not System.IO.Directory.Exists(dir) Then
            System.IO.Directory.CreateDirectory(dir)
        End If
        Dim settings As New XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.Encoding = System.Text.Encoding.UTF8
        Using writer As XmlWriter = XmlWriter.Create(filePath, settings)
            ' 写入 XML 头部声明
            writer.WriteStartDocument()

            ' 写入元素 Name，并包含属性 Name1、Name2、Name3 等
            writer.WriteStartElement("Name")
            For i As Integer = 0 To name.Count - 1
                writer.WriteAttributeString("Name" & (i + 1), name(i))
            Next
            writer.WriteEndElement()
            ' 写入 XML 文档结束符
            writer.WriteEndDocument()
        End Using
    End Sub
End Class
