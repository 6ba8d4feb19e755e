<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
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
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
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
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.HdButtonB1 = New CalbeTor.HDButton()
        Me.HdButtonP1 = New CalbeTor.HDButton()
        Me.HdButtonB2 = New CalbeTor.HDButton()
        Me.HdButtonP2 = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "卡扣孔宽："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(187, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page4/@Hwidth"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "卡扣1高度："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(187, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page4/Buckle1/@V1"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(12, 80)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Text = "卡扣1按料厚"
        Me.CheckBox3.Tag = "/Setting/Page4/Buckle1/@V1TH"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "卡扣1间距："
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(187, 111)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(130, 26)
        Me.TextBox4.Tag = "/Setting/Page4/Buckle1/@Spacing"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "卡扣1边距："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(187, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page4/Buckle1/@Bspacing"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "卡扣1孔宽加量："
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(187, 175)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(130, 26)
        Me.TextBox6.Tag = "/Setting/Page4/Buckle1/@Width"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.Text = "卡扣1宽度预留："
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(187, 207)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(130, 26)
        Me.TextBox7.Tag = "/Setting/Page4/Buckle1/@Lreserve"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 242)
        Me.Label8.Name = "Label8"
        Me.Label8.AutoSize = True
        Me.Label8.Text = "卡扣1高度预留："
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(187, 239)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(130, 26)
        Me.TextBox8.Tag = "/Setting/Page4/Buckle1/@Vreserve"
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(12, 272)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Text = "卡扣1反向"
        Me.CheckBox9.Tag = "/Setting/Page4/Buckle1/@Direction"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(342, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.AutoSize = True
        Me.Label10.Text = "卡扣2高度："
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(517, 15)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(130, 26)
        Me.TextBox10.Tag = "/Setting/Page4/Buckle2/@V1"
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(342, 48)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Text = "卡扣2按料厚"
        Me.CheckBox11.Tag = "/Setting/Page4/Buckle2/@V1TH"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(342, 82)
        Me.Label12.Name = "Label12"
        Me.Label12.AutoSize = True
        Me.Label12.Text = "卡扣2间距："
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(517, 79)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(130, 26)
        Me.TextBox12.Tag = "/Setting/Page4/Buckle2/@Spacing"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(342, 114)
        Me.Label13.Name = "Label13"
        Me.Label13.AutoSize = True
        Me.Label13.Text = "卡扣2边距："
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(517, 111)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(130, 26)
        Me.TextBox13.Tag = "/Setting/Page4/Buckle2/@Bspacing"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(342, 146)
        Me.Label14.Name = "Label14"
        Me.Label14.AutoSize = True
        Me.Label14.Text = "卡扣2孔宽加量："
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(517, 143)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(130, 26)
        Me.TextBox14.Tag = "/Setting/Page4/Buckle2/@Width"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(342, 178)
        Me.Label15.Name = "Label15"
        Me.Label15.AutoSize = True
        Me.Label15.Text = "卡扣2宽度预留："
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(517, 175)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(130, 26)
        Me.TextBox15.Tag = "/Setting/Page4/Buckle2/@Lreserve"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(342, 210)
        Me.Label16.Name = "Label16"
        Me.Label16.AutoSize = True
        Me.Label16.Text = "卡扣2高度预留："
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(517, 207)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(130, 26)
        Me.TextBox16.Tag = "/Setting/Page4/Buckle2/@Vreserve"
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(342, 240)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Text = "卡扣2反向"
        Me.CheckBox17.Tag = "/Setting/Page4/Buckle2/@Direction"
        '
        'HdButtonB1
        '
        Me.HdButtonB1.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonB1.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonB1.BorderPadding = 3
        Me.HdButtonB1.BorderSize = 2
        Me.HdButtonB1.CornerRadius = 20
        Me.HdButtonB1.FlatAppearance.BorderSize = 0
        Me.HdButtonB1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonB1.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonB1.Location = New System.Drawing.Point(20, 313)
        Me.HdButtonB1.Name = "HdButtonB1"
        Me.HdButtonB1.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonB1.Text = "储存卡扣1"
        Me.HdButtonB1.TextOffsetX = 0
        Me.HdButtonB1.TextOffsetY = 0
        Me.HdButtonB1.UseVisualStyleBackColor = False
        '
        'HdButtonP1
        '
        Me.HdButtonP1.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonP1.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonP1.BorderPadding = 3
        Me.HdButtonP1.BorderSize = 2
        Me.HdButtonP1.CornerRadius = 20
        Me.HdButtonP1.FlatAppearance.BorderSize = 0
        Me.HdButtonP1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonP1.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonP1.Location = New System.Drawing.Point(180, 313)
        Me.HdButtonP1.Name = "HdButtonP1"
        Me.HdButtonP1.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonP1.Text = "预览卡扣1"
        Me.HdButtonP1.TextOffsetX = 0
        Me.HdButtonP1.TextOffsetY = 0
        Me.HdButtonP1.UseVisualStyleBackColor = False
        '
        'HdButtonB2
        '
        Me.HdButtonB2.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonB2.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonB2.BorderPadding = 3
        Me.HdButtonB2.BorderSize = 2
        Me.HdButtonB2.CornerRadius = 20
        Me.HdButtonB2.FlatAppearance.BorderSize = 0
        Me.HdButtonB2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonB2.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonB2.Location = New System.Drawing.Point(20, 358)
        Me.HdButtonB2.Name = "HdButtonB2"
        Me.HdButtonB2.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonB2.Text = "储存卡扣2"
        Me.HdButtonB2.TextOffsetX = 0
        Me.HdButtonB2.TextOffsetY = 0
        Me.HdButtonB2.UseVisualStyleBackColor = False
        '
        'HdButtonP2
        '
        Me.HdButtonP2.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonP2.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonP2.BorderPadding = 3
        Me.HdButtonP2.BorderSize = 2
        Me.HdButtonP2.CornerRadius = 20
        Me.HdButtonP2.FlatAppearance.BorderSize = 0
        Me.HdButtonP2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonP2.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonP2.Location = New System.Drawing.Point(180, 358)
        Me.HdButtonP2.Name = "HdButtonP2"
        Me.HdButtonP2.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonP2.Text = "预览卡扣2"
        Me.HdButtonP2.TextOffsetX = 0
        Me.HdButtonP2.TextOffsetY = 0
        Me.HdButtonP2.UseVisualStyleBackColor = False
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
        Me.HdButton13.Location = New System.Drawing.Point(20, 413)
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
        Me.HdButton14.Location = New System.Drawing.Point(180, 413)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(672, 468)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBox3)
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
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.CheckBox11)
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
        Me.Controls.Add(Me.CheckBox17)
        Me.Controls.Add(Me.HdButtonB1)
        Me.Controls.Add(Me.HdButtonP1)
        Me.Controls.Add(Me.HdButtonB2)
        Me.Controls.Add(Me.HdButtonP2)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form4"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "卡扣设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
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
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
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
    Friend WithEvents CheckBox17 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButtonB1 As HDButton
    Friend WithEvents HdButtonP1 As HDButton
    Friend WithEvents HdButtonB2 As HDButton
    Friend WithEvents HdButtonP2 As HDButton
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
