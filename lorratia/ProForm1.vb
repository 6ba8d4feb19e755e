''' <summary>
''' On load, sets the form and Cir1 to black, makes black the transparency key so those areas show
''' through, then sets Cir1's centre text and colour.
''' </summary>
Public Class ProForm1
    Private Sub ProForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.BackColor = Color.Black ' 设置窗体背景颜色
        Cir1.BackColor = Color.Black

        Cir1.BackgroundColor = Color.Black
        Me.TransparencyKey = Color.Black ' 设置透明键
        Cir1.CenterText = "运算中.."
        Cir1.TextColor = Color.LightGoldenrodYellow
    End Sub
End Class
