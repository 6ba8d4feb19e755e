<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form18
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBox20 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TextBox24 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TextBox25 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TextBox26 = New System.Windows.Forms.TextBox()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "Along："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(187, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page18/@Along"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "Alcor："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(187, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page18/@Alcor"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Text = "Tal："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(187, 79)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(130, 26)
        Me.TextBox3.Tag = "/Setting/Page18/@Tal"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "EX："
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(187, 111)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(130, 26)
        Me.TextBox4.Tag = "/Setting/Page18/@EX"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "EXvalue："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(187, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page18/@EXvalue"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "NUM："
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(187, 175)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(130, 26)
        Me.TextBox6.Tag = "/Setting/Page18/@NUM"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.Text = "Prefix："
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(187, 207)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(130, 26)
        Me.TextBox7.Tag = "/Setting/Page18/@Prefix"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 242)
        Me.Label8.Name = "Label8"
        Me.Label8.AutoSize = True
        Me.Label8.Text = "Texthight："
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(187, 239)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(130, 26)
        Me.TextBox8.Tag = "/Setting/Page18/@Texthight"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 274)
        Me.Label9.Name = "Label9"
        Me.Label9.AutoSize = True
        Me.Label9.Text = "Smtt："
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(187, 271)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(130, 26)
        Me.TextBox9.Tag = "/Setting/Page18/@Smtt"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 306)
        Me.Label10.Name = "Label10"
        Me.Label10.AutoSize = True
        Me.Label10.Text = "Cnt："
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(187, 303)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(130, 26)
        Me.TextBox10.Tag = "/Setting/Page18/@Cnt"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 338)
        Me.Label11.Name = "Label11"
        Me.Label11.AutoSize = True
        Me.Label11.Text = "Hbex："
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(187, 335)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(130, 26)
        Me.TextBox11.Tag = "/Setting/Page18/@Hbex"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 370)
        Me.Label12.Name = "Label12"
        Me.Label12.AutoSize = True
        Me.Label12.Text = "HbexValue："
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(187, 367)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(130, 26)
        Me.TextBox12.Tag = "/Setting/Page18/@HbexValue"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(12, 402)
        Me.Label13.Name = "Label13"
        Me.Label13.AutoSize = True
        Me.Label13.Text = "HbG："
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(187, 399)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(130, 26)
        Me.TextBox13.Tag = "/Setting/Page18/@HbG"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(342, 18)
        Me.Label14.Name = "Label14"
        Me.Label14.AutoSize = True
        Me.Label14.Text = "HbGValue："
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(517, 15)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(130, 26)
        Me.TextBox14.Tag = "/Setting/Page18/@HbGValue"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(342, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.AutoSize = True
        Me.Label15.Text = "CNCN："
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(517, 47)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(130, 26)
        Me.TextBox15.Tag = "/Setting/Page18/@CNCN"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(342, 82)
        Me.Label16.Name = "Label16"
        Me.Label16.AutoSize = True
        Me.Label16.Text = "ROJoin："
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(517, 79)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(130, 26)
        Me.TextBox16.Tag = "/Setting/Page18/@ROJoin"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(342, 114)
        Me.Label17.Name = "Label17"
        Me.Label17.AutoSize = True
        Me.Label17.Text = "ROJoinPC："
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(517, 111)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(130, 26)
        Me.TextBox17.Tag = "/Setting/Page18/@ROJoinPC"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(342, 146)
        Me.Label18.Name = "Label18"
        Me.Label18.AutoSize = True
        Me.Label18.Text = "CirSn："
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(517, 143)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(130, 26)
        Me.TextBox18.Tag = "/Setting/Page18/@CirSn"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(342, 178)
        Me.Label19.Name = "Label19"
        Me.Label19.AutoSize = True
        Me.Label19.Text = "Link："
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(517, 175)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(130, 26)
        Me.TextBox19.Tag = "/Setting/Page18/@Link"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(342, 210)
        Me.Label20.Name = "Label20"
        Me.Label20.AutoSize = True
        Me.Label20.Text = "CIRbend："
        '
        'TextBox20
        '
        Me.TextBox20.Location = New System.Drawing.Point(517, 207)
        Me.TextBox20.Name = "TextBox20"
        Me.TextBox20.Size = New System.Drawing.Size(130, 26)
        Me.TextBox20.Tag = "/Setting/Page18/@CIRbend"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(342, 242)
        Me.Label21.Name = "Label21"
        Me.Label21.AutoSize = True
        Me.Label21.Text = "CIRbend_Section："
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(517, 239)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(130, 26)
        Me.TextBox21.Tag = "/Setting/Page18/@CIRbend_Section"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(342, 274)
        Me.Label22.Name = "Label22"
        Me.Label22.AutoSize = True
        Me.Label22.Text = "Rendering："
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(517, 271)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(130, 26)
        Me.TextBox22.Tag = "/Setting/Page18/@Rendering"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(342, 306)
        Me.Label23.Name = "Label23"
        Me.Label23.AutoSize = True
        Me.Label23.Text = "Start："
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(517, 303)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(130, 26)
        Me.TextBox23.Tag = "/Setting/Page18/@Start"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(342, 338)
        Me.Label24.Name = "Label24"
        Me.Label24.AutoSize = True
        Me.Label24.Text = "LenAndSet："
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(517, 335)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(130, 26)
        Me.TextBox24.Tag = "/Setting/Page18/@LenAndSet"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(342, 370)
        Me.Label25.Name = "Label25"
        Me.Label25.AutoSize = True
        Me.Label25.Text = "ArcLenght："
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(517, 367)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(130, 26)
        Me.TextBox25.Tag = "/Setting/Page18/@ArcLenght"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(342, 402)
        Me.Label26.Name = "Label26"
        Me.Label26.AutoSize = True
        Me.Label26.Text = "CIRsegmentation："
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(517, 399)
        Me.TextBox26.Name = "TextBox26"
        Me.TextBox26.Size = New System.Drawing.Size(130, 26)
        Me.TextBox26.Tag = "/Setting/Page18/@CIRsegmentation"
        '
        'HdButton13
        '
        Me.HdButton13.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton13.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton13.BorderPadding = 3
        Me.HdButton13.BorderSize = 2
        Me.HdButton13.CornerRadius = 20
        Me.HdButton13.FlatAppearance.BorderSize = 0
        Me.HdButton13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton13.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton13.Location = New System.Drawing.Point(20, 441)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(100, 35)
        Me.HdButton13.Text = "确定"
        Me.HdButton13.TextOffsetX = 0
        Me.HdButton13.TextOffsetY = 0
        Me.HdButton13.UseVisualStyleBackColor = False
        '
        'HdButton14
        '
        Me.HdButton14.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton14.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton14.BorderPadding = 3
        Me.HdButton14.BorderSize = 2
        Me.HdButton14.CornerRadius = 20
        Me.HdButton14.FlatAppearance.BorderSize = 0
        Me.HdButton14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton14.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton14.Location = New System.Drawing.Point(180, 441)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form18
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(672, 496)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox14)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBox15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBox16)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBox17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBox18)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.TextBox19)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.TextBox20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBox21)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBox22)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TextBox23)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.TextBox24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.TextBox25)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.TextBox26)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form18"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "路径扫掠设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
