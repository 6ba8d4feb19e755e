<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form13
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
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "料长(1输入2选直线)："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(200, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page13/@Ldmc"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "切角1："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(200, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page13/@angle1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Text = "切角2："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(200, 79)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(130, 26)
        Me.TextBox3.Tag = "/Setting/Page13/@angle2"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "料长："
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(200, 111)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(130, 26)
        Me.TextBox4.Tag = "/Setting/Page13/@Length"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "切边(1上2下3左4右)："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(200, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page13/@Chamfer"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(12, 176)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Text = "插入角度（单独解析）"
        Me.CheckBox6.Tag = "/Setting/Page13/@Haha"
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
        Me.HdButton13.Location = New System.Drawing.Point(20, 217)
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
        Me.HdButton14.Location = New System.Drawing.Point(180, 217)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form13
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(342, 272)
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
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form13"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "双截面设置"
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
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
