Imports Autodesk.AutoCAD.StandIn

Public Class PromptTests
    <Fact>
    Public Sub NoClosesThePromptAndLeavesTheHostRunning()
        Dim f As New HDstart.Form1()
        f.Show()
        ' Clicking CustomRoundedButton2 must dispose the prompt while leaving the host with no
        ' quit request.
        CType(f.Controls("CustomRoundedButton2"), Button).PerformClick()
        Assert.True(f.IsDisposed)
        Assert.False(Host.QuitRequested)
    End Sub
End Class
