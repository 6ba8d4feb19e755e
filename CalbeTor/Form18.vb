''' <summary>
''' 路径扫掠设置 (Page18), read by jmk.
''' </summary>
Public Class Form18

    Private Sub Form18_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFields(Me)
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' SaveFields runs before Close so the entered values are kept; HdButton14 closes without
        ' calling it and discards any edits.
        SaveFields(Me)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub
End Class
