''' <summary>
''' 双截面展开 (Page26): the settings JMN reads.
''' </summary>
Public Class Form26

    Private Sub Form26_Load(sender As Object, e As EventArgs) Handles MyBase.Load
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
        ' The run button saves and closes exactly like the save button, and only then sends JMN,
        ' so the command is issued after the values are stored.
        SaveFields(Me)
        Me.Close()
        SendCommand("JMN")
    End Sub
End Class
