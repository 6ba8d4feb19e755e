<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form26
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
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.HdButtonRun = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "切口(0无1方2圆3至板)："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(200, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page26/@Slot"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "切口尺寸："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(200, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page26/@Slotvalue"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(12, 80)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Text = "接缝圆弧"
        Me.CheckBox3.Tag = "/Setting/Page26/@JTSlot"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(12, 112)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Text = "横向折弯线辅助"
        Me.CheckBox4.Tag = "/Setting/Page26/@Aid_H"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(12, 144)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Text = "竖向折弯线辅助"
        Me.CheckBox5.Tag = "/Setting/Page26/@Aid_V"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(12, 176)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Text = "错误提示"
        Me.CheckBox6.Tag = "/Setting/Page26/@ErrMG"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(12, 208)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Text = "刨槽折弯线（不切口）"
        Me.CheckBox7.Tag = "/Setting/Page26/@PCLP"
        '
        'HdButtonRun
        '
        Me.HdButtonRun.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButtonRun.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButtonRun.BorderPadding = 3
        Me.HdButtonRun.BorderSize = 2
        Me.HdButtonRun.CornerRadius = 20
        Me.HdButtonRun.FlatAppearance.BorderSize = 0
        Me.HdButtonRun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButtonRun.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButtonRun.Location = New System.Drawing.Point(20, 249)
        Me.HdButtonRun.Name = "HdButtonRun"
        Me.HdButtonRun.Size = New System.Drawing.Size(150, 35)
        Me.HdButtonRun.Text = "双截面展开"
        Me.HdButtonRun.TextOffsetX = 0
        Me.HdButtonRun.TextOffsetY = 0
        Me.HdButtonRun.UseVisualStyleBackColor = False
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
        Me.HdButton13.Location = New System.Drawing.Point(20, 304)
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
        Me.HdButton14.Location = New System.Drawing.Point(180, 304)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form26
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(342, 359)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.HdButtonRun)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form26"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "双截面展开"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButtonRun As HDButton
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
