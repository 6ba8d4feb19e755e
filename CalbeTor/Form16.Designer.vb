<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form16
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
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.AutoSize = True
        Me.Label1.Text = "槽口宽："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(187, 15)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(130, 26)
        Me.TextBox1.Tag = "/Setting/Page16/@Value1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.AutoSize = True
        Me.Label2.Text = "槽口边距："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(187, 47)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(130, 26)
        Me.TextBox2.Tag = "/Setting/Page16/@Value2"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.AutoSize = True
        Me.Label3.Text = "槽口数："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(187, 79)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(130, 26)
        Me.TextBox3.Tag = "/Setting/Page16/@Value3"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.AutoSize = True
        Me.Label4.Text = "背板槽口间距："
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(187, 111)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(130, 26)
        Me.TextBox4.Tag = "/Setting/Page16/@Value4"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.AutoSize = True
        Me.Label5.Text = "槽口加宽："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(187, 143)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(130, 26)
        Me.TextBox5.Tag = "/Setting/Page16/@Value5"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.AutoSize = True
        Me.Label6.Text = "交叉槽加宽："
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(187, 175)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(130, 26)
        Me.TextBox6.Tag = "/Setting/Page16/@Value6"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.AutoSize = True
        Me.Label7.Text = "交叉槽加长："
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(187, 207)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(130, 26)
        Me.TextBox7.Tag = "/Setting/Page16/@Value7"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 242)
        Me.Label8.Name = "Label8"
        Me.Label8.AutoSize = True
        Me.Label8.Text = "槽口加长："
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(187, 239)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(130, 26)
        Me.TextBox8.Tag = "/Setting/Page16/@Value8"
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
        Me.HdButton13.Location = New System.Drawing.Point(20, 281)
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
        Me.HdButton14.Location = New System.Drawing.Point(180, 281)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'Form16
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AcceptButton = Me.HdButton13
        Me.CancelButton = Me.HdButton14
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(342, 336)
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
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton14)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form16"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置"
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
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
End Class
