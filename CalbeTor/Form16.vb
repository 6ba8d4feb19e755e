''' <summary>
''' 模块三 设置 (Page16), read by SDC.
''' </summary>
Public Class Form16
    Private Sub Form16_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFields(Me)
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' SaveFields runs before Close, and both paths still pass through the FormClosed handler
        ' below; HdButton14 skips the save.
        SaveFields(Me)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Every close, whether by save, cancel or the window's own close box, creates a new
        ' hdstart and calls ShowCustomForm1 on it.
        Dim st As New hdstart
        st.ShowCustomForm1()
    End Sub
End Class
