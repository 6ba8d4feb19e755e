''' <summary>
''' 盒子 (Page19): the tray that HDbox draws.
''' </summary>
Public Class Form19

    Private Sub Form19_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFields(Me)
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        SaveFields(Me)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    Private Sub HdButtonRun_Click(sender As Object, e As EventArgs) Handles HdButtonRun.Click
        ' The run button saves and closes exactly like the save button, and only then sends HDbox,
        ' so the command is issued after the values are stored.
        SaveFields(Me)
        Me.Close()
        SendCommand("HDbox")
    End Sub
End Class
