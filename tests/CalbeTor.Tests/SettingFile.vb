Imports System.IO

''' <summary>setting.xml beside the DLLs: tests that change it put the shipped file back.</summary>
Public Module SettingFile
    Public ReadOnly Dir As String = Path.GetDirectoryName(GetType(CalbeTor.Setting).Assembly.Location)
    Public ReadOnly File As String = Path.Combine(Dir, "setting.xml")

    Public Sub WithSettingFile(body As Action)
        KeepFile(File, body)
    End Sub

    Public Function Value(xpath As String) As String
        Return New CalbeTor.Setting().GETSETstring(xpath)
    End Function
End Module
