' A dialog for choosing one of ten field tags, with an optional prefix and suffix, a text height
' and a colour, all stored under /Setting/Page17 through Setting. It then either sends the HDFM
' command to the active drawing or passes the composed tag text and height to frame.fr. The prefix
' and selected index are saved as they change. The colour, height and suffix are saved only when
' HdButton13 is pressed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class Form17
    Private KeyPath As String
    Dim mD8 As New SoftKey.D8
    Private Sub Form17_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Items must be added before the saved index is restored, or setting SelectedIndex would
        ' be out of range.
        getCb(ComboBox1)
        TextBox1.Text = GETvalue("Suffix", "")
        TextBox2.Text = GETvalue("Prefix", "")
        TextBox3.Text = GETvalue("Texthight", "")
        ' The stored string is converted to an integer implicitly. Setting it raises
        ' SelectedIndexChanged, which saves the index again and enables or disables the three text
        ' boxes.
        ComboBox1.SelectedIndex = GETvalue("ComboBox1", "")
        ' Cor reads and splits the stored "R,G,B" string on each call, so "255,0,0" gives red.
        ColorBT1.BackColor = Color.FromArgb(Cor(0), Cor(1), Cor(2))

        Dim start As New hdstart

        start.SetSmoothFontForControls(Me)
        Icon = start.GETicon
    End Sub

    ''' <summary>
    ''' The item order must match the indices 0 to 9 in getCbstring and the index rule in
    ''' ComboBox1_SelectedIndexChanged.
    ''' </summary>
    Sub getCb(CB As ComboBox)
        CB.Items.Add("展开图")
        CB.Items.Add("折弯示意图")
        CB.Items.Add("时间戳")
        CB.Items.Add("材料厚度")
        CB.Items.Add("材质")
        CB.Items.Add("编号")
        CB.Items.Add("展开面积")
        CB.Items.Add("刨槽长度")
        CB.Items.Add("折弯刀数")
        CB.Items.Add("数量")
    End Sub
    Private Function Cor(p As Integer) As Integer
        Dim ff As New Setting
        Return Integer.Parse(ff.GETSETstring("/Setting/Page17/@Color").Split(",")(p))
    End Function
    Private Function GETvalue(name As String, mud As String) As String
        Dim ff As New Setting
        If mud <> "" Then
            Return ff.GETSETstring("/Setting/Page17/" & mud & "/@" & name)
        ElseIf mud = "" Then
            Return ff.GETSETstring("/Setting/Page17/@" & name)
        End If
    End Function

    Private Sub save(name As String, mud As String, value As String)
        Dim ff As New Setting
        If mud <> "" Then
            ff.save("/Setting/Page17/" & mud & "/@" & name, value)
        End If
        If mud = "" Then
            ff.save("/Setting/Page17/@" & name, value)
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        save("Prefix", "", TextBox2.Text)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        save("ComboBox1", "", ComboBox1.SelectedIndex)

        ' Indices 0 and 1 are used as bare tags by getstring, so prefix, suffix and height are not
        ' editable for them.
        If ComboBox1.SelectedIndex <= 1 Then
            TextBox1.Enabled = False
            TextBox2.Enabled = False
            TextBox3.Enabled = False
        Else
            TextBox1.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' The colour is stored as "R,G,B", the format Cor splits on load.
        save("Color", "", ColorBT1.BackColor.R & "," & ColorBT1.BackColor.G & "," & ColorBT1.BackColor.B)
        save("Texthight", "", TextBox3.Text)
        save("Suffix", "", TextBox1.Text)
        save("ComboBox1", "", ComboBox1.SelectedIndex)

        Me.Close()

    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()

    End Sub

    Private Sub ColorBT1_Click(sender As Object, e As EventArgs) Handles ColorBT1.Click
        Dim ff As New ColorDialog
        ff.Color = ColorBT1.BackColor
        If ff.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColorBT1.BackColor = ff.Color
        End If
    End Sub

    Private Sub HdButton2_Click(sender As Object, e As EventArgs) Handles HdButton2.Click
        ' If FindD8 returns anything but zero, an error is shown and Application.Exit is called
        ' before any command is sent.
        If mD8.FindD8(0, "YOUR_DONGLE_KEY", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        ' The drawing window is focused first so the queued command runs in that document.
        Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
        If doc1 IsNot Nothing Then
            doc1.Window.Focus()
        End If

        Try
            ' The trailing space acts as Enter to run HDFM. Any exception, such as having no
            ' active document, is swallowed.
            Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDFM ", True, False, False)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub HdButton1_Click(sender As Object, e As EventArgs) Handles HdButton1.Click
        Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
        If doc1 IsNot Nothing Then
            doc1.Window.Focus()
        End If
        Dim ff As New frame
        ff.fr(getstring, TextBox3.Text)
    End Sub

    Private Function getstring() As String
        If ComboBox1.SelectedIndex > 1 Then
            ' For example, prefix "A", index 5 and suffix "B" give "A#编号#B".
            Return TextBox2.Text & getCbstring(ComboBox1.SelectedIndex) & TextBox1.Text
        Else
            Return getCbstring(ComboBox1.SelectedIndex)
        End If

    End Function

    ''' <summary>
    ''' An index outside 0 to 9, such as -1 when nothing is selected, returns Nothing.
    ''' </summary>
    Private Function getCbstring(K As Integer) As String
        If K = 0 Then Return "#展开图#"
        If K = 1 Then Return "#折弯示意图#"
        If K = 2 Then Return "#XX年XX月XX日#"
        If K = 3 Then Return "#材料厚度#"
        If K = 4 Then Return "#材质#"
        If K = 5 Then Return "#编号#"
        If K = 6 Then Return "#展开面积#"
        If K = 7 Then Return "#刨槽长度#"
        If K = 8 Then Return "#折弯刀数#"
        If K = 9 Then Return "#数量#"


    End Function


End Class
