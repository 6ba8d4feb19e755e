''' <summary>
''' Lets the user edit the settings stored under /Setting/Page6: on load it reads each value from
''' Setting through GETvalue and Cor and fills the text boxes, check boxes and color buttons.
''' HdButton13 writes every control back through save, using the same name and section pairs, then
''' closes the form; HdButton14 closes the form without writing anything. Check boxes are stored as
''' "1" or "0", except STEN, which holds "0", "1" or "2" and is driven by two mutually exclusive
''' boxes. Colors are stored as "R,G,B" strings. On any close the form calls hdstart.ShowCustomForm1
''' and clears Form1's form6Instance field.
''' </summary>
Public Class Form6
    ''' <summary>
    ''' Each GETvalue call creates its own Setting and reads one attribute, so the order of these
    ''' reads does not matter. Every name and section pair here must match the pair that
    ''' HdButton13_Click writes, or a saved value will not come back. The same name in two sections
    ''' is two different attributes, for example Value1 under Deepen and Value1 under EXlength.
    ''' </summary>
    Private Sub Form6_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = GETvalue("Layer1", "Layer")
        TextBox2.Text = GETvalue("Layer2", "Layer")
        TextBox5.Text = GETvalue("Layer3", "Layer")
        TextBox3.Text = GETvalue("Layer4", "Layer")
        TextBox29.Text = GETvalue("Deepen1", "Deepen")
        TextBox31.Text = GETvalue("Deepen2", "Deepen")
        TextBox33.Text = GETvalue("Deepen3", "Deepen")
        TextBox28.Text = GETvalue("Value1", "Deepen")
        TextBox30.Text = GETvalue("Value2", "Deepen")
        TextBox32.Text = GETvalue("Value3", "Deepen")
        TextBox25.Text = GETvalue("Value1", "EXlength")
        TextBox26.Text = GETvalue("Value2", "EXlength")
        TextBox4.Text = GETvalue("Value3", "EXlength")
        TextBox24.Text = GETvalue("Texthight", "Label")
        TextBox11.Text = GETvalue("Text1", "Label")
        TextBox12.Text = GETvalue("Text2", "Label")
        TextBox13.Text = GETvalue("Text3", "Label")
        TextBox14.Text = GETvalue("Text4", "Label")
        TextBox15.Text = GETvalue("Text5", "Label")
        ' An empty section reads the attribute directly on the Page6 node, giving the path
        ' "/Setting/Page6/@M304".
        TextBox27.Text = GETvalue("M304", "")
        TextBox7.Text = GETvalue("DIMlaser", "Quote")
        TextBox6.Text = GETvalue("DIMPC", "Quote")
        TextBox8.Text = GETvalue("Cssmt", "")
        TextBox16.Text = GETvalue("Layer1", "Deepen")
        TextBox10.Text = GETvalue("Layer2", "Deepen")
        TextBox9.Text = GETvalue("Layer3", "Deepen")

        '获取图层设置
        If GETvalue("Bylayer1", "Layer") = "1" Then
            ' Only the exact string "1" checks a box; "0", an empty string or any other text
            ' leaves it unchecked. This matches the "1"/"0" values that the save button writes.
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If

        If GETvalue("Bylayer2", "Layer") = "1" Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If

        If GETvalue("Bylayer3", "Layer") = "1" Then
            CheckBox14.Checked = True
        Else
            CheckBox14.Checked = False
        End If

        If GETvalue("Bylayer4", "Layer") = "1" Then
            CheckBox15.Checked = True
        Else
            CheckBox15.Checked = False
        End If
        '获取图层设置

        '获取刨槽压边加长设置
        If GETvalue("Maxw", "EXlength") = "1" Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If

        '加载开启标签设置
        If GETvalue("ON", "Label") = "1" Then
            CheckBox4.Checked = True
        Else
            CheckBox4.Checked = False
        End If

        '生成加工时间
        If GETvalue("Time", "Label") = "1" Then
            CheckBox7.Checked = True
        Else
            CheckBox7.Checked = False
        End If

        '生成面积
        If GETvalue("Area", "Label") = "1" Then
            CheckBox8.Checked = True
        Else
            CheckBox8.Checked = False
        End If

        '生成材料
        If GETvalue("Material", "Label") = "1" Then
            CheckBox9.Checked = True
        Else
            CheckBox9.Checked = False
        End If

        '编号数量
        If GETvalue("Count", "Label") = "1" Then
            CheckBox10.Checked = True
        Else
            CheckBox10.Checked = False
        End If

        '刨槽线虚线

        If GETvalue("Dottedline", "") = "1" Then
            CheckBox3.Checked = True
        Else
            CheckBox3.Checked = False
        End If

        '刨槽标注虚线

        If GETvalue("Dimdottedline", "") = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        '剪断线
        If GETvalue("Cut", "EXlength") = "1" Then
            CheckBox13.Checked = True
        Else
            CheckBox13.Checked = False
        End If
        '刨槽标注递增
        If GETvalue("lineDZ", "") = "1" Then
            CheckBox16.Checked = True
        Else
            CheckBox16.Checked = False
        End If

        '加单头
        Select Case GETvalue("STEN", "EXlength")
            ' STEN has three states. With "1" or "2" one box is checked, and its CheckedChanged
            ' handler unchecks the other even during load. With "0" or any other value, neither
            ' box is touched and both keep their designer state.
            Case "1"
                CheckBox11.Checked = True
            Case "2"
                CheckBox12.Checked = True
        End Select

        ' Colors are loaded last. Cor throws if a stored color is missing a component or holds
        ' non-numeric text, so the icon and font steps below would not run in that case.
        Colorbt() '加载颜色


        Dim hdbith = New hdstart
        Me.Icon = hdbith.GETicon()
        hdbith.SetSmoothFontForControls(Me)
    End Sub

    ''' <summary>
    ''' Each button is set with three Cor calls, and each call re-reads and re-splits the same
    ''' stored string. For example, "255,128,0" yields R=255, G=128 and B=0, and FromArgb gives an
    ''' opaque orange. A component outside 0 to 255 makes FromArgb throw.
    ''' </summary>
    Private Sub Colorbt()
        Me.ColorBT1.BackColor = System.Drawing.Color.FromArgb(Cor("Color1", 0), Cor("Color1", 1), Cor("Color1", 2))
        Me.ColorBT2.BackColor = System.Drawing.Color.FromArgb(Cor("Color2", 0), Cor("Color2", 1), Cor("Color2", 2))
        Me.ColorBT3.BackColor = System.Drawing.Color.FromArgb(Cor("Color3", 0), Cor("Color3", 1), Cor("Color3", 2))
        Me.ColorBT4.BackColor = System.Drawing.Color.FromArgb(Cor("Color4", 0), Cor("Color4", 1), Cor("Color4", 2))
        Me.ColorBT5.BackColor = System.Drawing.Color.FromArgb(Cor("Color5", 0), Cor("Color5", 1), Cor("Color5", 2))
        Me.ColorBT6.BackColor = System.Drawing.Color.FromArgb(Cor("Color6", 0), Cor("Color6", 1), Cor("Color6", 2))
        Me.ColorBT7.BackColor = System.Drawing.Color.FromArgb(Cor("Color7", 0), Cor("Color7", 1), Cor("Color7", 2))
        Me.ColorBT8.BackColor = System.Drawing.Color.FromArgb(Cor("Color8", 0), Cor("Color8", 1), Cor("Color8", 2))
        Me.ColorBT9.BackColor = System.Drawing.Color.FromArgb(Cor("Color9", 0), Cor("Color9", 1), Cor("Color9", 2))
        Me.ColorBT10.BackColor = System.Drawing.Color.FromArgb(Cor("Color10", 0), Cor("Color10", 1), Cor("Color10", 2))
        Me.ColorBT11.BackColor = System.Drawing.Color.FromArgb(Cor("Color11", 0), Cor("Color11", 1), Cor("Color11", 2))

        Me.DPColor1.BackColor = System.Drawing.Color.FromArgb(Cor("DPColor1", 0), Cor("DPColor1", 1), Cor("DPColor1", 2))
        Me.DPColor2.BackColor = System.Drawing.Color.FromArgb(Cor("DPColor2", 0), Cor("DPColor2", 1), Cor("DPColor2", 2))
        Me.DPColor3.BackColor = System.Drawing.Color.FromArgb(Cor("DPColor3", 0), Cor("DPColor3", 1), Cor("DPColor3", 2))
    End Sub

    Private Function Cor(ByVal Name As String, ByVal p As Integer) As Integer
        Dim Setting As New Setting
        Return Integer.Parse(Setting.GETSETstring("/Setting/Page6/Color/@" + Name).Split(","c)(p))
    End Function

    ''' <summary>
    ''' Runs after both the save button and the cancel button, because both end with Me.Close. The
    ''' Try swallows any exception from ShowCustomForm1, so the Form1 reference is still cleared.
    ''' </summary>
    Private Sub Form6_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim form_Initial = New CalbeTor.hdstart
            form_Initial.ShowCustomForm1()

        Catch ex As Exception

        End Try
        ' Requires a form named "Form1" to be open. Setting its form6Instance field to Nothing
        ' drops the reference that Form1 holds to this form after it has closed.
        Dim YOUfrom As Form1 = CType(System.Windows.Forms.Application.OpenForms.Item("Form1"), Form1)     '获取窗口实例，可以是别的窗口，但是"Form1"改成从别的窗口传入该窗口的值
        YOUfrom.form6Instance = Nothing
    End Sub


    Private Function GETvalue(name As String, mud As String) As String
        Dim setting As New Setting()
        If mud <> "" Then
            GETvalue = setting.GETSETstring("/Setting/Page6/" + mud + "/@" + name)
        ElseIf mud = "" Then
            GETvalue = setting.GETSETstring("/Setting/Page6" + "/@" + name)
        End If

    End Function

    ''' <summary>
    ''' Mirrors GETvalue's path rules, so that a value written here is read back by GETvalue with
    ''' the same name and section. The two Ifs are exclusive, so exactly one write happens per call.
    ''' </summary>
    Private Sub save(ByVal name As String, ByVal mud As String, ByVal value As String)
        Dim setting As New Setting()
        If mud <> "" Then
            setting.save("/Setting/Page6/" + mud + "/" + "@" + name, value)
        End If
        If mud = "" Then
            setting.save("/Setting/Page6/" + "@" + name, value)
        End If


    End Sub


    ''' <summary>
    ''' Writes every control's current state, then closes the form. Text is stored exactly as typed,
    ''' with no number check, so a non-numeric entry is saved as is. Each key is written once,
    ''' except STEN, which is handled below.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        save("M304", "", TextBox27.Text)
        save("Text5", "Label", TextBox15.Text)
        save("Text4", "Label", TextBox14.Text)
        save("Text3", "Label", TextBox13.Text)
        save("Text2", "Label", TextBox12.Text)
        save("Text1", "Label", TextBox11.Text)
        save("Texthight", "Label", TextBox24.Text)
        save("Value3", "EXlength", TextBox4.Text)
        save("Value2", "EXlength", TextBox26.Text)
        save("Value1", "EXlength", TextBox25.Text)
        save("Value3", "Deepen", TextBox32.Text)
        save("Value2", "Deepen", TextBox30.Text)
        save("Value1", "Deepen", TextBox28.Text)
        save("Deepen3", "Deepen", TextBox33.Text)
        save("Deepen2", "Deepen", TextBox31.Text)
        save("Deepen1", "Deepen", TextBox29.Text)
        save("Layer4", "Layer", TextBox3.Text)
        save("Layer3", "Layer", TextBox5.Text)
        save("Layer2", "Layer", TextBox2.Text)
        save("Layer1", "Layer", TextBox1.Text)
        save("DIMlaser", "Quote", TextBox7.Text)
        save("DIMPC", "Quote", TextBox6.Text)
        save("Cssmt", "", TextBox8.Text)
        save("Layer1", "Deepen", TextBox16.Text)
        save("Layer2", "Deepen", TextBox10.Text)
        save("Layer3", "Deepen", TextBox9.Text)


        '刨槽虚线
        If CheckBox1.Checked = True Then
            save("Dimdottedline", "", "1")
        Else
            save("Dimdottedline", "", "0")
        End If

        '刨槽线虚线

        If CheckBox3.Checked = True Then
            save("Dottedline", "", "1")
        Else
            save("Dottedline", "", "0")
        End If

        '标签
        If CheckBox10.Checked = True Then
            save("Count", "Label", "1")
        Else
            save("Count", "Label", "0")
        End If
        '标签
        If CheckBox9.Checked = True Then
            save("Material", "Label", "1")
        Else
            save("Material", "Label", "0")
        End If
        '标签
        If CheckBox8.Checked = True Then
            save("Area", "Label", "1")
        Else
            save("Area", "Label", "0")
        End If
        '标签
        If CheckBox7.Checked = True Then
            save("Time", "Label", "1")
        Else
            save("Time", "Label", "0")
        End If
        '标签
        If CheckBox4.Checked = True Then
            save("ON", "Label", "1")
        Else
            save("ON", "Label", "0")
        End If
        '剪断线
        If CheckBox13.Checked = True Then
            save("Cut", "EXlength", "1")
        Else
            save("Cut", "EXlength", "0")
        End If

        If CheckBox2.Checked = True Then
            save("Maxw", "EXlength", "1")
        Else
            save("Maxw", "EXlength", "0")
        End If

        '加单头
        If CheckBox12.Checked = True Then
            save("STEN", "EXlength", "2")
        End If

        ' Checked after CheckBox12, so this write would overwrite "2" if both boxes were checked.
        ' The CheckedChanged handlers keep at most one of them checked.
        If CheckBox11.Checked = True Then
            save("STEN", "EXlength", "1")
        End If

        ' Neither box checked is stored as "0", which the load code treats as leaving both boxes
        ' unchecked.
        If CheckBox11.Checked = False And CheckBox12.Checked = False Then
            save("STEN", "EXlength", "0")
        End If

        '步骤1
        If CheckBox15.Checked = True Then
            save("Bylayer4", "Layer", "1")
        Else
            save("Bylayer4", "Layer", "0")
        End If
        '步骤2
        If CheckBox14.Checked = True Then
            save("Bylayer3", "Layer", "1")
        Else
            save("Bylayer3", "Layer", "0")
        End If
        '步骤3
        If CheckBox6.Checked = True Then
            save("Bylayer2", "Layer", "1")
        Else
            save("Bylayer2", "Layer", "0")
        End If
        '步骤4
        If CheckBox5.Checked = True Then
            save("Bylayer1", "Layer", "1")
        Else
            save("Bylayer1", "Layer", "0")
        End If
        '刨槽标注递增
        If CheckBox16.Checked = True Then
            save("lineDZ", "", "1")
        Else
            save("lineDZ", "", "0")
        End If

        '保存颜色
        save("Color11", "Color", ColorBT11.BackColor.R & "," & ColorBT11.BackColor.G & "," & ColorBT11.BackColor.B)
        ' Each color is saved as its decimal R, G and B joined by commas, for example "255,128,0".
        ' Alpha is not stored, so every color loads back fully opaque through FromArgb.
        save("Color10", "Color", ColorBT10.BackColor.R & "," & ColorBT10.BackColor.G & "," & ColorBT10.BackColor.B)
        save("Color9", "Color", ColorBT9.BackColor.R & "," & ColorBT9.BackColor.G & "," & ColorBT9.BackColor.B)
        save("Color8", "Color", ColorBT8.BackColor.R & "," & ColorBT8.BackColor.G & "," & ColorBT8.BackColor.B)
        save("Color7", "Color", ColorBT7.BackColor.R & "," & ColorBT7.BackColor.G & "," & ColorBT7.BackColor.B)
        save("Color6", "Color", ColorBT6.BackColor.R & "," & ColorBT6.BackColor.G & "," & ColorBT6.BackColor.B)
        save("Color5", "Color", ColorBT5.BackColor.R & "," & ColorBT5.BackColor.G & "," & ColorBT5.BackColor.B)
        save("Color4", "Color", ColorBT4.BackColor.R & "," & ColorBT4.BackColor.G & "," & ColorBT4.BackColor.B)
        save("Color3", "Color", ColorBT3.BackColor.R & "," & ColorBT3.BackColor.G & "," & ColorBT3.BackColor.B)
        save("Color2", "Color", ColorBT2.BackColor.R & "," & ColorBT2.BackColor.G & "," & ColorBT2.BackColor.B)
        save("Color1", "Color", ColorBT1.BackColor.R & "," & ColorBT1.BackColor.G & "," & ColorBT1.BackColor.B)
        save("DPColor1", "Color", DPColor1.BackColor.R & "," & DPColor1.BackColor.G & "," & DPColor1.BackColor.B)
        save("DPColor2", "Color", DPColor2.BackColor.R & "," & DPColor2.BackColor.G & "," & DPColor2.BackColor.B)
        save("DPColor3", "Color", DPColor3.BackColor.R & "," & DPColor3.BackColor.G & "," & DPColor3.BackColor.B)

        ' Closing raises FormClosed, which reopens through hdstart and clears Form1's reference to
        ' this form.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without saving, so edits to text, check boxes and colors since load are discarded.
    ''' FormClosed still runs.
    ''' </summary>
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The dialog opens on the button's current color. Only OK replaces it, and Cancel keeps the
    ''' old color. The new color exists only as the button's BackColor until the save button writes
    ''' it.
    ''' </summary>
    Private Sub ColorBT1_Click(sender As Object, e As EventArgs) Handles ColorBT1.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT1.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT1.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT2_Click(sender As Object, e As EventArgs) Handles ColorBT2.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT2.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT2.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT3_Click(sender As Object, e As EventArgs) Handles ColorBT3.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT3.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT3.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT4_Click(sender As Object, e As EventArgs) Handles ColorBT4.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT4.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT4.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT5_Click(sender As Object, e As EventArgs) Handles ColorBT5.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT5.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT5.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT6_Click(sender As Object, e As EventArgs) Handles ColorBT6.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT6.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT6.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT7_Click(sender As Object, e As EventArgs) Handles ColorBT7.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT7.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT7.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT8_Click(sender As Object, e As EventArgs) Handles ColorBT8.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT8.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT8.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT9_Click(sender As Object, e As EventArgs) Handles ColorBT9.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT9.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT9.BackColor = cd.Color
        End If
    End Sub

    Private Sub ColorBT10_Click(sender As Object, e As EventArgs) Handles ColorBT10.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT10.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT10.BackColor = cd.Color
        End If
    End Sub

    ''' <summary>
    ''' Keeps the two STEN boxes exclusive. Setting CheckBox12 to False raises its own handler,
    ''' which does nothing for an unchecked box, so the handlers do not loop. Unchecking one box
    ''' never checks the other, so both can be off, which saves as "0".
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked Then
            CheckBox12.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of CheckBox11_CheckedChanged. Checking this box clears CheckBox11, so at most one
    ''' STEN value reaches the save button.
    ''' </summary>
    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged
        If CheckBox12.Checked Then
            CheckBox11.Checked = False
        End If
    End Sub

    Private Sub CheckBox13_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox13.CheckedChanged

    End Sub

    Private Sub CheckBox16_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox16.CheckedChanged

    End Sub

    ''' <summary>
    ''' Same pattern as ColorBT1_Click. The value is saved as Color11 in the Color section.
    ''' </summary>
    Private Sub ColorBT11_Click(sender As Object, e As EventArgs) Handles ColorBT11.Click
        Dim cd As New ColorDialog()
        cd.Color = ColorBT11.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ColorBT11.BackColor = cd.Color
        End If
    End Sub

    ''' <summary>
    ''' The DPColor buttons use the same dialog pattern. They are stored in the same Color section
    ''' as the ColorBT buttons, under the keys DPColor1 to DPColor3.
    ''' </summary>
    Private Sub DPColor1_Click(sender As Object, e As EventArgs) Handles DPColor1.Click
        Dim cd As New ColorDialog()
        cd.Color = DPColor1.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DPColor1.BackColor = cd.Color
        End If
    End Sub

    Private Sub DPColor2_Click(sender As Object, e As EventArgs) Handles DPColor2.Click
        Dim cd As New ColorDialog()
        cd.Color = DPColor2.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DPColor2.BackColor = cd.Color
        End If
    End Sub

    Private Sub DPColor3_Click(sender As Object, e As EventArgs) Handles DPColor3.Click
        Dim cd As New ColorDialog()
        cd.Color = DPColor3.BackColor
        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DPColor3.BackColor = cd.Color
        End If
    End Sub
End Class
