''' <summary>
''' Modal text-entry dialog. OK copies the text box into InputText and closes with DialogResult.OK.
''' Cancel closes with DialogResult.Cancel and leaves InputText as it was, so callers should check
''' the result before reading it.
''' </summary>
Public Class BoxForm1

    Public Property InputText As String

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' 将 TextBoxInput 的文本赋值给 InputText 属性
        InputText = TextBoxInput.Text

        ' 设置 DialogResult，并关闭窗体
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
