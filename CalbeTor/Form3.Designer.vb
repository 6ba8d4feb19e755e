<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Me.HdButtonSQT = New CalbeTor.HDButton()
        Me.HdButtonSaveH = New CalbeTor.HDButton()
        Me.HdButtonForm7 = New CalbeTor.HDButton()
        Me.HdButtonSQV = New CalbeTor.HDButton()
        Me.HdButtonSaveZ = New CalbeTor.HDButton()
        Me.HdButtonForm8 = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "离地H："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(187, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page3/@HL"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "离地L："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(187, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page3/@HLO"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Text = "横板对齐："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(187, 79)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(130, 26)
        Me.TextBox3.Tag = "/Setting/Page3/H/@Align"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "横板偏移："
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(187, 111)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(130, 26)
        Me.TextBox4.Tag = "/Setting/Page3/H/@Bias"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "竖板对齐："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(187, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page3/T/@Align"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "竖板偏移："
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(187, 175)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(130, 26)
        Me.TextBox6.Tag = "/Setting/Page3/T/@Bias"
        '
        'HdButtonSQT
        '
        Me.HdButtonSQT.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonSQT.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonSQT.BorderPadding = 3
        Me.HdButtonSQT.BorderSize = 2
        Me.HdButtonSQT.CornerRadius = 20
        Me.HdButtonSQT.FlatAppearance.BorderSize = 0
        Me.HdButtonSQT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonSQT.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonSQT.Location = New System.Drawing.Point(20, 217)
        Me.HdButtonSQT.Name = "HdButtonSQT"
        Me.HdButtonSQT.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonSQT.Text = "横板载入截面"
        Me.HdButtonSQT.TextOffsetX = 0
        Me.HdButtonSQT.TextOffsetY = 0
        Me.HdButtonSQT.UseVisualStyleBackColor = False
        '
        'HdButtonSaveH
        '
        Me.HdButtonSaveH.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonSaveH.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonSaveH.BorderPadding = 3
        Me.HdButtonSaveH.BorderSize = 2
        Me.HdButtonSaveH.CornerRadius = 20
        Me.HdButtonSaveH.FlatAppearance.BorderSize = 0
        Me.HdButtonSaveH.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonSaveH.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonSaveH.Location = New System.Drawing.Point(180, 217)
        Me.HdButtonSaveH.Name = "HdButtonSaveH"
        Me.HdButtonSaveH.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonSaveH.Text = "横板保存截面"
        Me.HdButtonSaveH.TextOffsetX = 0
        Me.HdButtonSaveH.TextOffsetY = 0
        Me.HdButtonSaveH.UseVisualStyleBackColor = False
        '
        'HdButtonForm7
        '
        Me.HdButtonForm7.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonForm7.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonForm7.BorderPadding = 3
        Me.HdButtonForm7.BorderSize = 2
        Me.HdButtonForm7.CornerRadius = 20
        Me.HdButtonForm7.FlatAppearance.BorderSize = 0
        Me.HdButtonForm7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonForm7.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonForm7.Location = New System.Drawing.Point(20, 262)
        Me.HdButtonForm7.Name = "HdButtonForm7"
        Me.HdButtonForm7.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonForm7.Text = "横板截面库"
        Me.HdButtonForm7.TextOffsetX = 0
        Me.HdButtonForm7.TextOffsetY = 0
        Me.HdButtonForm7.UseVisualStyleBackColor = False
        '
        'HdButtonSQV
        '
        Me.HdButtonSQV.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonSQV.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonSQV.BorderPadding = 3
        Me.HdButtonSQV.BorderSize = 2
        Me.HdButtonSQV.CornerRadius = 20
        Me.HdButtonSQV.FlatAppearance.BorderSize = 0
        Me.HdButtonSQV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonSQV.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonSQV.Location = New System.Drawing.Point(180, 262)
        Me.HdButtonSQV.Name = "HdButtonSQV"
        Me.HdButtonSQV.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonSQV.Text = "竖板载入截面"
        Me.HdButtonSQV.TextOffsetX = 0
        Me.HdButtonSQV.TextOffsetY = 0
        Me.HdButtonSQV.UseVisualStyleBackColor = False
        '
        'HdButtonSaveZ
        '
        Me.HdButtonSaveZ.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonSaveZ.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonSaveZ.BorderPadding = 3
        Me.HdButtonSaveZ.BorderSize = 2
        Me.HdButtonSaveZ.CornerRadius = 20
        Me.HdButtonSaveZ.FlatAppearance.BorderSize = 0
        Me.HdButtonSaveZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonSaveZ.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonSaveZ.Location = New System.Drawing.Point(20, 307)
        Me.HdButtonSaveZ.Name = "HdButtonSaveZ"
        Me.HdButtonSaveZ.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonSaveZ.Text = "竖板保存截面"
        Me.HdButtonSaveZ.TextOffsetX = 0
        Me.HdButtonSaveZ.TextOffsetY = 0
        Me.HdButtonSaveZ.UseVisualStyleBackColor = False
        '
        'HdButtonForm8
        '
        Me.HdButtonForm8.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonForm8.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonForm8.BorderPadding = 3
        Me.HdButtonForm8.BorderSize = 2
        Me.HdButtonForm8.CornerRadius = 20
        Me.HdButtonForm8.FlatAppearance.BorderSize = 0
        Me.HdButtonForm8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonForm8.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonForm8.Location = New System.Drawing.Point(180, 307)
        Me.HdButtonForm8.Name = "HdButtonForm8"
        Me.HdButtonForm8.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonForm8.Text = "竖板截面库"
        Me.HdButtonForm8.TextOffsetX = 0
        Me.HdButtonForm8.TextOffsetY = 0
        Me.HdButtonForm8.UseVisualStyleBackColor = False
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
        Me.HdButton13.Location = New System.Drawing.Point(20, 362)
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
        Me.HdButton14.Location = New System.Drawing.Point(180, 362)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(342, 417)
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
        Me.Controls.Add(Me.HdButtonSQT)
        Me.Controls.Add(Me.HdButtonSaveH)
        Me.Controls.Add(Me.HdButtonForm7)
        Me.Controls.Add(Me.HdButtonSQV)
        Me.Controls.Add(Me.HdButtonSaveZ)
        Me.Controls.Add(Me.HdButtonForm8)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "层板参数设置"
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
    Friend WithEvents HdButtonSQT As HDButton
    Friend WithEvents HdButtonSaveH As HDButton
    Friend WithEvents HdButtonForm7 As HDButton
    Friend WithEvents HdButtonSQV As HDButton
    Friend WithEvents HdButtonSaveZ As HDButton
    Friend WithEvents HdButtonForm8 As HDButton
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
