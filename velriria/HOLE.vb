' Reads settings from a setting.xml file beside the running assembly, and defines a small holder
' pairing an AutoCAD point with a double. Each GETvalue reader builds an XPath of the form
' /Setting/path1/path2/@name, or /Setting/path1/@name when path2 is empty, and passes it to
' GETSETstring. GETSETstring reloads the file on every call and returns the text of the matching
' node. The readers then interpret that text as a flag, a raw string or a number.
Imports Autodesk.AutoCAD.Geometry
Imports System.Xml
Imports System.Globalization
Public Class HOLE
    Public Property loc As Point3d
    Public Property houdu As Double
    Public Sub New(loc As Point3d, houdu As Double)
        Me.loc = loc
        Me.houdu = houdu
    End Sub
End Class

Public Class GETvalue
    ''' <summary>
    ''' Only the exact text "1" gives True, so "true", a missing attribute or an unreadable file all
    ''' give False.
    ''' </summary>
    Public Function GETBoolean(path1 As String, path2 As String, name As String) As Boolean

        Dim s As String
        If path2 <> "" Then
            s = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            s = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        If s = "1" Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function GETstring(path1 As String, path2 As String, name As String) As String

        Dim s As String
        ' In VB a path2 of Nothing compares equal to "", so it also builds the shorter path.
        If path2 <> "" Then
            s = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        ElseIf path2 = "" Then
            s = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        Return s

    End Function
    Public Function GETdouble(path1 As String, path2 As String, name As String) As String

        Dim s As String
        If path2 <> "" Then
            s = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            s = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        Dim a As Double
        ' TryParse uses the invariant culture and fails on Nothing or empty text, so these read as
        ' 0.
        If Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, a) Then
            Return a
        Else
            Return 0
        End If

    End Function
    Public Function GETSETstring(name As String) As String
        ' Any exception, such as the FileNotFoundException thrown here or malformed XML, is
        ' swallowed and the caller gets Nothing, while a missing node gives an empty string
        ' instead.
        Try
            ' 获取 setting.xml 文件路径
            Dim settingFilePath As String = System.IO.Path.Combine(
            System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location),
            "setting.xml")

            ' 检查文件是否存在
            If Not System.IO.File.Exists(settingFilePath) Then
                Throw New System.IO.FileNotFoundException("设置文件未找到")
            End If

            ' 创建 XmlDocument 并加载 setting.xml
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(settingFilePath)

            ' 使用 XPath 表达式选择节点
            Dim node As XmlNode = xmlDoc.SelectSingleNode(name)

            ' 如果节点存在，则返回节点值，否则返回空字符串
            If node IsNot Nothing Then
                ' For the /@name paths built above, the node is an attribute, so Value is its
                ' text.
                Return node.Value
            End If
            Return String.Empty
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

End Class
