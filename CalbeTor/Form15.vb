' Edits the Page15 settings in a dialog. Load reads each stored value through GETvalue and puts it
' into text boxes, checkbox pairs and a precision combo box. HdButton13 writes the controls back
' through save and then closes the form. Closing in any way calls hdstart.ShowCustomForm1 and
' clears Form1's form15Instance reference. Paired checkboxes clear each other in their
' CheckedChanged handlers.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Imports InvApp
Imports Autodesk.AutoCAD.DatabaseServices.Filters

Public Class Form15

    ''' <summary>
    ''' Holds the single Form17 window opened by HdButton5. A disposed instance counts as closed and
    ''' gets replaced.
    ''' </summary>
    Public form17Instance As Form17 = Nothing

    Private Sub Form15_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        CheckBox3.Enabled = False

        TextBox7.Text = GETvalue("Value1", "")
        TextBox8.Text = GETvalue("Value2", "")
        TextBox10.Text = GETvalue("Value3", "")
        TextBox11.Text = GETvalue("Value4", "")

        TextBox2.Text = GETvalue("Pcount", "")
        If GETvalue("PrecisionINL", "") = "1" Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        ' A stored value of "1" or "2" checks one box of the pair. Any other value, including
        ' empty, leaves both boxes unchecked.
        Select Case GETvalue("MarkV", "")
            Case "1"
                CheckBox3.Checked = True
            Case "2"
                CheckBox6.Checked = True
        End Select

        Select Case GETvalue("Odd-even", "")
            Case "1"
                CheckBox4.Checked = True
            Case "2"
                CheckBox5.Checked = True
        End Select

        Select Case GETvalue("Dim", "")
            Case "1"
                CheckBox1.Checked = True
            Case "2"
                CheckBox2.Checked = True
        End Select

        If GETvalue("UseST", "") = "1" Then
            CheckBox12.Checked = True
        Else
            CheckBox12.Checked = False
        End If

        If GETvalue("Useframe", "") = "1" Then
            CheckBox14.Checked = True
        Else
            CheckBox14.Checked = False
        End If

        ' This matches the rule in CheckBox12_CheckedChanged. The next line then disables
        ' CheckBox2 regardless, so CheckBox2 starts disabled until CheckBox12 is toggled.
        If CheckBox12.Checked = True Then
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
        Else
            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
        End If

        CheckBox2.Enabled = False

        ComboBox1.Items.Add("0.1")
        ComboBox1.Items.Add("0.01")
        ComboBox1.Items.Add("0.001")
        ComboBox1.Items.Add("0.0001")
        ' The stored value is the list index, not the text: "2" selects "0.001".
        ComboBox1.SelectedIndex = CInt(GETvalue("Precision", ""))

        Dim ST As New hdstart
        ST.SetSmoothFontForControls(Me)
        Me.Icon = ST.GETicon()
    End Sub

    Private Sub Form15_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try

            Dim sld As New hdstart
            sld.ShowCustomForm1()
        Catch ex As System.Exception
        End Try
        ' This runs after the Try block, so Form1's reference is cleared even when ShowCustomForm1
        ' throws.
        DirectCast(System.Windows.Forms.Application.OpenForms("Form1"), Form1).form15Instance = Nothing
    End Sub


    Private Function GETvalue(name As String, mud As String) As String
        Dim ST As New Setting
        If mud <> "" Then
            GETvalue = ST.GETSETstring("/Setting/Page15/" & mud & "/@" & name)
        ElseIf mud = "" Then
            GETvalue = ST.GETSETstring("/Setting/Page15/@" & name)
        End If
    End Function

    ''' <summary>
    ''' Builds the same paths as GETvalue, so a value saved here is read back by the matching
    ''' GETvalue call.
    ''' </summary>
    Private Sub save(name As String, mud As String, value As String)
        Dim ST As New Setting
        If mud <> "" Then
            ST.save("/Setting/Page15/" & mud & "/@" & name, value)
        End If
        If mud = "" Then
            ST.save("/Setting/Page15/@" & name, value)
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Checking one box clears its partner. Unchecking does not check the other, so both can end up
    ''' unchecked.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then CheckBox5.Checked = False
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = True Then CheckBox4.Checked = False
    End Sub

    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' A pair is written only when one of its boxes is checked, so clearing both keeps the
        ' previously stored value. The single checkboxes always write "1" or "0".
        If CheckBox1.Checked = True Then save("Dim", "", "1")
        If CheckBox2.Checked = True Then save("Dim", "", "2")
        If CheckBox4.Checked = True Then save("Odd-even", "", "1")
        If CheckBox5.Checked = True Then save("Odd-even", "", "2")
        If CheckBox12.Checked = True Then save("UseST", "", "1") Else save("UseST", "", "0")
        If CheckBox14.Checked = True Then save("Useframe", "", "1") Else save("Useframe", "", "0")
        If CheckBox3.Checked = True Then save("MarkV", "", "1")
        If CheckBox6.Checked = True Then save("MarkV", "", "2")
        If CheckBox7.Checked = True Then save("PrecisionINL", "", "1") Else save("PrecisionINL", "", "0")
        save("Value4", "", TextBox11.Text)
        save("Value3", "", TextBox10.Text)
        save("Value2", "", TextBox8.Text)
        save("Value1", "", TextBox7.Text)
        save("Pcount", "", TextBox2.Text)
        ' The integer index is stored as text, which is the form Load expects.
        save("Precision", "", ComboBox1.SelectedIndex)
        Me.Close()
    End Sub

    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps only one Form17 open, bringing the existing one forward instead of creating another.
    ''' </summary>
    Private Sub HdButton5_Click(sender As Object, e As EventArgs) Handles HdButton5.Click
        ' 检查窗口是否已打开
        If form17Instance Is Nothing OrElse form17Instance.IsDisposed Then
            form17Instance = New Form17()
            form17Instance.Show()
        Else
            form17Instance.BringToFront() ' 将窗口置于前台
            form17Instance.Activate() ' 激活窗口
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then CheckBox2.Checked = False
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then CheckBox1.Checked = False
    End Sub

    ''' <summary>
    ''' Only the enabled state follows CheckBox12. Checked values of CheckBox1 and CheckBox2 stay as
    ''' they are and are still saved.
    ''' </summary>
    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged
        If CheckBox12.Checked = True Then
            CheckBox1.Enabled = True
            CheckBox2.Enabled = True
        Else
            CheckBox1.Enabled = False
            CheckBox2.Enabled = False
        End If

    End Sub
End Class
