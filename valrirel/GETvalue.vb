' Reads settings stored as attributes in setting.xml next to the executing assembly. GETBoolean,
' GETstring and GETdouble each build an XPath of the form /Setting/path1/path2/@name, dropping the
' path2 step when it is empty, and hand it to GETSETstring. GETSETstring loads the whole file
' again on every call and returns the matched attribute text, or an empty string when nothing
' matches. When the file is missing or reading it throws, the exception is caught and GETSETstring
' falls off its end, returning Nothing; GETBoolean then gives False, GETdouble 0 and GETstring
' Nothing.
Imports System.IO
Imports System.IO.Path
Imports System.Reflection
Imports System.Xml
Imports System.Globalization

Public Class GETvalue
    Public Function GETBoolean(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As Boolean
        Dim result As Boolean
        Dim value As String
        ' Example: ("Dim", "", "Scale") reads /Setting/Dim/@Scale.
        If path2 <> "" Then value = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        If path2 = "" Then value = GETSETstring("/Setting/" & path1 & "/@" & name)
        ' Only the exact text "1" counts as True; "true", "0", empty and Nothing all give False.
        If value = "1" Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function
    Public Function GETstring(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As String
        Dim value As String
        If path2 <> "" Then
            value = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        ElseIf path2 = "" Then
            value = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        Return value
    End Function
    Public Function GETdouble(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As Double
        Dim value As String
        If path2 <> "" Then value = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        If path2 = "" Then value = GETSETstring("/Setting/" & path1 & "/@" & name)
        Dim number As Double
        ' Parses with the invariant culture. Missing or unparseable values give 0.
        If Double.TryParse(value, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, number) Then
            Return number
        Else
            Return 0
        End If
    End Function

    Public Function GETSETstring(ByVal name As String) As String
        Try
            Dim xmlPath As String = Combine(GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "setting.xml")
            If Not File.Exists(xmlPath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(xmlPath)

            Dim node As XmlNode = xmlDoc.SelectSingleNode(name)

            If Not node Is Nothing Then
                Return node.Value
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            ' 处理异常
        End Try
    End Function


End Class
