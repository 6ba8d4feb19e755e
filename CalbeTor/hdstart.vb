Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' The start of the main window and the look every dialog shares: the icon, the arrow images
''' (Resources\, shipped in the DLL) and the font rendering. HD opens the main window; the dialogs
''' call ShowCustomForm1 when they close.
''' </summary>
Public Class hdstart
    <CommandMethod("HD")>
    Public Sub HD()
        ShowCustomForm1()
    End Sub

    ''' <summary>Shows the open main window, or a new one, before it returns.</summary>
    Public Sub ShowCustomForm1()
        Dim f = TryCast(Application.OpenForms("Form1"), Form1)
        If f Is Nothing OrElse f.IsDisposed Then f = New Form1()
        f.Show()
        f.BringToFront()
    End Sub

    Public Sub SetSmoothFontForControls(parent As Control)
        For Each c As Control In parent.Controls
            If TypeOf c Is Label Then CType(c, Label).UseCompatibleTextRendering = True
            ' A label shorter than its font's line draws no text at all under Mono; it grows to the line.
            ' Its size limits go: a MaximumSize would hold it, and with limits Mono wraps an AutoSize label
            ' at its MinimumSize width (page 1's 刨槽余量 and the two material notes above the pages).
            If TypeOf c Is Label AndAlso c.Height < CType(c, Label).PreferredHeight Then
                c.MinimumSize = Size.Empty
                c.MaximumSize = Size.Empty
                c.Height = CType(c, Label).PreferredHeight
            End If
            If TypeOf c Is ButtonBase Then CType(c, ButtonBase).UseCompatibleTextRendering = True
            ' Mono draws a combo item only if its font's whole line fits the item, and the Chinese glyphs' fallback
            ' line is taller than the stand-in for 黑体: the combo draws its items itself, at the measured line.
            If TypeOf c Is ComboBox Then
                CType(c, ComboBox).DrawMode = DrawMode.OwnerDrawFixed
                CType(c, ComboBox).ItemHeight = TextRenderer.MeasureText("门", c.Font).Height
                AddHandler CType(c, ComboBox).DrawItem, AddressOf DrawComboItem
            End If
            SetSmoothFontForControls(c)
        Next
    End Sub

    Private Sub DrawComboItem(sender As Object, e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then TextRenderer.DrawText(e.Graphics, sender.GetItemText(sender.Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.VerticalCenter)
        e.DrawFocusRectangle()
    End Sub

    Public Function GETicon() As Icon
        Using s = GetType(hdstart).Assembly.GetManifestResourceStream("HD.ico")
            Return New Icon(s)
        End Using
    End Function

    Public Function GETBitmap(name As String) As Image
        Using s = GetType(hdstart).Assembly.GetManifestResourceStream(name)
            Return New Bitmap(Image.FromStream(s))
        End Using
    End Function
End Class
