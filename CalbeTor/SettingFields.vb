''' <summary>
''' The plain setting dialogs (Form3, 4, 5, 13, 16, 18, 19, 26): each text box carries its
''' setting.xml path in Tag; the dialog shows the stored values and OK saves them with Setting.save.
''' A check box stands for a setting its readers take as on only when it is "1": it shows "1" as
''' checked and saves "1" or "0".
''' </summary>
Public Module SettingFields
    Public Sub LoadFields(f As Form)
        Dim s As New Setting
        For Each c As Control In f.Controls
            If TypeOf c Is TextBox AndAlso c.Tag IsNot Nothing Then c.Text = s.GETSETstring(CStr(c.Tag))
            If TypeOf c Is CheckBox AndAlso c.Tag IsNot Nothing Then CType(c, CheckBox).Checked = s.GETSETstring(CStr(c.Tag)) = "1"
        Next
        Dim st As New hdstart
        st.SetSmoothFontForControls(f)
        f.Icon = st.GETicon()
    End Sub

    Public Sub SaveFields(f As Form)
        Dim s As New Setting
        For Each c As Control In f.Controls
            If TypeOf c Is TextBox AndAlso c.Tag IsNot Nothing Then s.save(CStr(c.Tag), c.Text)
            If TypeOf c Is CheckBox AndAlso c.Tag IsNot Nothing Then s.save(CStr(c.Tag), If(CType(c, CheckBox).Checked, "1", "0"))
        Next
    End Sub

    ''' <summary>Sends a command to the drawing, as the main window's buttons do.</summary>
    Public Sub SendCommand(cmd As String)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.Window.Focus()
        doc.SendStringToExecute(cmd & " ", True, False, False)
    End Sub
End Module
