''' <summary>The shipped setting.xml beside the DLLs: tests that change it put it back.</summary>
Public Module ShippedSetting
    Public Sub WithSettingFile(body As Action)
        KeepFile(SettingFile, body)
    End Sub

    Public Function Value(xpath As String) As String
        Return New CalbeTor.Setting().GETSETstring(xpath)
    End Function
End Module
