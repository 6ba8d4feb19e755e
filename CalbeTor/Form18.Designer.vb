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
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.CheckBox23 = New System.Windows.Forms.CheckBox()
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
        Me.Label1.Text = "路径边(1短2长3色线)："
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
        Me.Label2.Text = "色线颜色号："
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
        Me.Label3.Text = "转角(1内侧2外侧)："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(187, 79)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(130, 26)
        Me.TextBox3.Tag = "/Setting/Page18/@Tal"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(12, 112)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Text = "圆弧延伸（直段缩短）"
        Me.CheckBox4.Tag = "/Setting/Page18/@EX"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "延伸长度："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(187, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page18/@EXvalue"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(12, 176)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Text = "生成编号"
        Me.CheckBox6.Tag = "/Setting/Page18/@NUM"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.Text = "编号前缀："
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
        Me.Label8.Text = "编号字高："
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
        Me.Label9.Text = "光顺分段数："
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(187, 271)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(130, 26)
        Me.TextBox9.Tag = "/Setting/Page18/@Smtt"
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(12, 304)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Text = "弧段并入直段"
        Me.CheckBox10.Tag = "/Setting/Page18/@Cnt"
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(12, 336)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Text = "弯边预留"
        Me.CheckBox11.Tag = "/Setting/Page18/@Hbex"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 370)
        Me.Label12.Name = "Label12"
        Me.Label12.AutoSize = True
        Me.Label12.Text = "弯边预留距离："
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(187, 367)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(130, 26)
        Me.TextBox12.Tag = "/Setting/Page18/@HbexValue"
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(12, 400)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Text = "分组"
        Me.CheckBox13.Tag = "/Setting/Page18/@HbG"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(342, 18)
        Me.Label14.Name = "Label14"
        Me.Label14.AutoSize = True
        Me.Label14.Text = "分组数："
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(517, 15)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(130, 26)
        Me.TextBox14.Tag = "/Setting/Page18/@HbGValue"
        '
        'CheckBox15
        '
        Me.CheckBox15.Location = New System.Drawing.Point(342, 48)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Text = "相邻转角连排"
        Me.CheckBox15.Tag = "/Setting/Page18/@CNCN"
        '
        'CheckBox16
        '
        Me.CheckBox16.Location = New System.Drawing.Point(342, 80)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.AutoSize = True
        Me.CheckBox16.Text = "整体拼接"
        Me.CheckBox16.Tag = "/Setting/Page18/@ROJoin"
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(342, 112)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Text = "按设定刨槽余量"
        Me.CheckBox17.Tag = "/Setting/Page18/@ROJoinPC"
        '
        'CheckBox19
        '
        Me.CheckBox19.Location = New System.Drawing.Point(342, 144)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Text = "偏移半板厚"
        Me.CheckBox19.Tag = "/Setting/Page18/@Link"
        '
        'CheckBox20
        '
        Me.CheckBox20.Location = New System.Drawing.Point(342, 176)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Text = "圆弧转折下料"
        Me.CheckBox20.Tag = "/Setting/Page18/@CIRbend"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(342, 210)
        Me.Label21.Name = "Label21"
        Me.Label21.AutoSize = True
        Me.Label21.Text = "转折段数："
        '
        'TextBox21
        '
        Me.TextBox21.Location = New System.Drawing.Point(517, 207)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(130, 26)
        Me.TextBox21.Tag = "/Setting/Page18/@CIRbend_Section"
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(342, 240)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.AutoSize = True
        Me.CheckBox22.Text = "生成扫掠面"
        Me.CheckBox22.Tag = "/Setting/Page18/@Rendering"
        '
        'CheckBox23
        '
        Me.CheckBox23.Location = New System.Drawing.Point(342, 272)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.AutoSize = True
        Me.CheckBox23.Text = "首尾边修正"
        Me.CheckBox23.Tag = "/Setting/Page18/@Start"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(342, 306)
        Me.Label24.Name = "Label24"
        Me.Label24.AutoSize = True
        Me.Label24.Text = "下料(1等分2弧长)："
        '
        'TextBox24
        '
        Me.TextBox24.Location = New System.Drawing.Point(517, 303)
        Me.TextBox24.Name = "TextBox24"
        Me.TextBox24.Size = New System.Drawing.Size(130, 26)
        Me.TextBox24.Tag = "/Setting/Page18/@LenAndSet"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(342, 338)
        Me.Label25.Name = "Label25"
        Me.Label25.AutoSize = True
        Me.Label25.Text = "下料弧长："
        '
        'TextBox25
        '
        Me.TextBox25.Location = New System.Drawing.Point(517, 335)
        Me.TextBox25.Name = "TextBox25"
        Me.TextBox25.Size = New System.Drawing.Size(130, 26)
        Me.TextBox25.Tag = "/Setting/Page18/@ArcLenght"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(342, 370)
        Me.Label26.Name = "Label26"
        Me.Label26.AutoSize = True
        Me.Label26.Text = "等分份数："
        '
        'TextBox26
        '
        Me.TextBox26.Location = New System.Drawing.Point(517, 367)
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
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.CheckBox11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.CheckBox13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox14)
        Me.Controls.Add(Me.CheckBox15)
        Me.Controls.Add(Me.CheckBox16)
        Me.Controls.Add(Me.CheckBox17)
        Me.Controls.Add(Me.CheckBox19)
        Me.Controls.Add(Me.CheckBox20)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.TextBox21)
        Me.Controls.Add(Me.CheckBox22)
        Me.Controls.Add(Me.CheckBox23)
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
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox13 As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox15 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox16 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox19 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox22 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
