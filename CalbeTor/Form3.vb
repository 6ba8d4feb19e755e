''' <summary>
''' 层板参数设置 (Page3): the horizontal (SQT) and vertical (SQV) board profiles, their named saves and libraries.
''' </summary>
Public Class Form3
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFields(Me)
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        SaveFields(Me)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every close, whether by save, cancel or the window's close box, creates a new hdstart and
    ''' calls ShowCustomForm1 on it.
    ''' </summary>
    Private Sub Form_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim st As New hdstart
        st.ShowCustomForm1()
    End Sub

    Private Sub HdButtonSQT_Click(sender As Object, e As EventArgs) Handles HdButtonSQT.Click
        ' The form stays hidden for the whole HGetPolylinePoints call and reappears only when it
        ' returns; if the call throws, Show is never reached and the form stays hidden.
        Me.Hide()
        Dim sv As New Save
        sv.HGetPolylinePoints()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Only this button writes the horizontal points through SaveHPointsToFile; picking them with
    ''' HdButtonSQT does not save them by itself.
    ''' </summary>
    Private Sub HdButtonSaveH_Click(sender As Object, e As EventArgs) Handles HdButtonSaveH.Click
        Dim sv As New Save
        sv.SaveHPointsToFile()
    End Sub

    Private Sub HdButtonForm7_Click(sender As Object, e As EventArgs) Handles HdButtonForm7.Click
        ' Form7 is shown modally, so this form waits until it is closed.
        Dim f As New Form7
        f.ShowDialog()
    End Sub

    Private Sub HdButtonSQV_Click(sender As Object, e As EventArgs) Handles HdButtonSQV.Click
        ' Same hide-call-show sequence as the horizontal pick, but for the vertical profile
        ' through ZGetPolylinePoints; an exception here also leaves the form hidden.
        Me.Hide()
        Dim sv As New Save
        sv.ZGetPolylinePoints()
        Me.Show()
    End Sub

    Private Sub HdButtonSaveZ_Click(sender As Object, e As EventArgs) Handles HdButtonSaveZ.Click
        Dim sv As New Save
        sv.SaveZPointsToFile()
    End Sub

    Private Sub HdButtonForm8_Click(sender As Object, e As EventArgs) Handles HdButtonForm8.Click
        ' Form8 is shown modally, so this form waits until it is closed.
        Dim f As New Form8
        f.ShowDialog()
    End Sub
End Class
