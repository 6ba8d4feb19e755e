Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Drawing.Text
Imports System.IO
Imports System.Reflection
Public Class Form1

    Private Sub CustomRoundedButton1_Click(sender As Object, e As EventArgs) Handles CustomRoundedButton1.Click
        ' 关闭窗体
        Me.Close()
        ' 获取当前 DLL 文件所在的路径
        Dim dllPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        ' HD.exe is looked up beside the loaded DLL, not in the working directory; if starting it
        ' throws, the form is already closed and Quit is never reached.
        System.Diagnostics.Process.Start(System.IO.Path.Combine(dllPath, "HD.exe"))
        Application.Quit()
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click

    End Sub

    Private Sub CustomRoundedButton2_Click(sender As Object, e As EventArgs) Handles CustomRoundedButton2.Click
        Me.Close()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Mono measures a label of spaces as empty: keep the width of the designer text for the Paint handlers.
        Label1.MinimumSize = Label1.Size
        Label2.MinimumSize = Label2.Size

    End Sub

    Private Sub Label1_Paint(sender As Object, e As PaintEventArgs) Handles Label1.Paint
        ' Blank text stops the label drawing its own glyphs beneath the custom string.
        Label1.Text = "                                                                          "
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias

        ' Drawing at x = -5 starts the text five pixels left of the label edge, partly hiding the
        ' message's leading space.
        Dim newX As Integer = -5
        Dim newY As Integer = 0
        Using textBrush As New SolidBrush(Label1.ForeColor)
            e.Graphics.DrawString(" 红豆速拆已完成重要更新，带来了多项优化和新功能，以提升您的使用体验", Label1.Font, textBrush, newX, newY)
        End Using
    End Sub

    Private Sub Label2_Paint(sender As Object, e As PaintEventArgs) Handles Label2.Paint
        Label2.Text = "                                           "
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias

        Dim newX As Integer = -5
        Dim newY As Integer = 0
        Using textBrush As New SolidBrush(Label2.ForeColor)
            e.Graphics.DrawString("是否立即关闭CAD进行安装", Label2.Font, textBrush, newX, newY)
        End Using
    End Sub

End Class
