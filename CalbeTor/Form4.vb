''' <summary>
''' 卡扣设置 (Page4): stores the two buckle styles (Buckle1/Buckle2.Buckle) and previews them (HDFZC1/HDFZC2, which show a new Form4).
''' </summary>
Public Class Form4
    ''' <summary>
    ''' Stays True through save, cancel and the close box, so FormClosed reopens the start form;
    ''' only the two preview buttons clear it.
    ''' </summary>
    Private reopen As Boolean = True
    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFields(Me)
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        SaveFields(Me)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If reopen Then
            Dim st As New hdstart
            st.ShowCustomForm1()
        End If
    End Sub

    Private Sub HdButtonB1_Click(sender As Object, e As EventArgs) Handles HdButtonB1.Click
        ' Hidden during Buckle and shown again afterwards; unlike the preview buttons, this path
        ' leaves reopen untouched and does not close the form.
        Me.Hide()
        Dim b As New Buckle1
        b.Buckle()
        Me.Show()
    End Sub

    Private Sub HdButtonB2_Click(sender As Object, e As EventArgs) Handles HdButtonB2.Click
        Me.Hide()
        Dim b As New Buckle2
        b.Buckle()
        Me.Show()
    End Sub

    Private Sub HdButtonP1_Click(sender As Object, e As EventArgs) Handles HdButtonP1.Click
        ' Cleared before Close so that the FormClosed handler, which checks it, does not reopen
        ' the start form on this path.
        reopen = False
        Me.Close()
        ' No SaveFields call comes before this command, so edits made on the form are not saved on
        ' this path.
        SendCommand("HDFZC1")
    End Sub

    Private Sub HdButtonP2_Click(sender As Object, e As EventArgs) Handles HdButtonP2.Click
        reopen = False
        Me.Close()
        SendCommand("HDFZC2")
    End Sub
End Class
