<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form17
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
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.HdButton2 = New CalbeTor.HDButton()
        Me.ColorBT1 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.HdButton1 = New CalbeTor.HDButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.GroupBox2.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.HdButton2)
        Me.GroupBox2.Controls.Add(Me.ColorBT1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Font = New System.Drawing.Font("黑体", 15!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(453, 339)
        Me.GroupBox2.TabIndex = 76
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "图框一"
        '
        'HdButton2
        '
        Me.HdButton2.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton2.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton2.BorderPadding = 3
        Me.HdButton2.BorderSize = 2
        Me.HdButton2.CornerRadius = 20
        Me.HdButton2.FlatAppearance.BorderSize = 0
        Me.HdButton2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton2.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.HdButton2.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton2.Location = New System.Drawing.Point(153, 39)
        Me.HdButton2.Name = "HdButton2"
        Me.HdButton2.Size = New System.Drawing.Size(150, 35)
        Me.HdButton2.TabIndex = 78
        Me.HdButton2.Text = "载入图框"
        Me.HdButton2.TextOffsetX = 0
        Me.HdButton2.TextOffsetY = 0
        Me.HdButton2.UseVisualStyleBackColor = false
        '
        'ColorBT1
        '
        Me.ColorBT1.BackColor = System.Drawing.Color.Red
        Me.ColorBT1.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.ColorBT1.Location = New System.Drawing.Point(354, 295)
        Me.ColorBT1.Margin = New System.Windows.Forms.Padding(8)
        Me.ColorBT1.Name = "ColorBT1"
        Me.ColorBT1.Size = New System.Drawing.Size(25, 25)
        Me.ColorBT1.TabIndex = 59
        Me.ColorBT1.UseVisualStyleBackColor = false
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label5.Location = New System.Drawing.Point(263, 299)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "文字颜色:"
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.TextBox3.Location = New System.Drawing.Point(100, 296)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(69, 26)
        Me.TextBox3.TabIndex = 57
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.HdButton1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 103)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(436, 163)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "图框策略"
        '
        'HdButton1
        '
        Me.HdButton1.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton1.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton1.BorderPadding = 3
        Me.HdButton1.BorderSize = 2
        Me.HdButton1.CornerRadius = 20
        Me.HdButton1.FlatAppearance.BorderSize = 0
        Me.HdButton1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton1.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.HdButton1.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton1.Location = New System.Drawing.Point(161, 106)
        Me.HdButton1.Name = "HdButton1"
        Me.HdButton1.Size = New System.Drawing.Size(110, 35)
        Me.HdButton1.TabIndex = 78
        Me.HdButton1.Text = "放置策略"
        Me.HdButton1.TextOffsetX = 0
        Me.HdButton1.TextOffsetY = 0
        Me.HdButton1.UseVisualStyleBackColor = false
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(61, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "前缀"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(11, 63)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(144, 26)
        Me.TextBox2.TabIndex = 54
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(277, 63)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(144, 26)
        Me.TextBox1.TabIndex = 51
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(323, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "后缀"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(195, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "参数"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = true
        Me.ComboBox1.Location = New System.Drawing.Point(161, 63)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(110, 24)
        Me.ComboBox1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Font = New System.Drawing.Font("黑体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label4.Location = New System.Drawing.Point(14, 299)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "文字高度:"
        '
        'HdButton14
        '
        Me.HdButton14.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton14.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton14.BorderPadding = 3
        Me.HdButton14.BorderSize = 2
        Me.HdButton14.CornerRadius = 20
        Me.HdButton14.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HdButton14.FlatAppearance.BorderSize = 0
        Me.HdButton14.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton14.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.HdButton14.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton14.Location = New System.Drawing.Point(270, 379)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.TabIndex = 78
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = false
        '
        'HdButton13
        '
        Me.HdButton13.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton13.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton13.BorderPadding = 3
        Me.HdButton13.BorderSize = 2
        Me.HdButton13.CornerRadius = 20
        Me.HdButton13.FlatAppearance.BorderSize = 0
        Me.HdButton13.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton13.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton13.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.HdButton13.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton13.Location = New System.Drawing.Point(139, 379)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(100, 35)
        Me.HdButton13.TabIndex = 77
        Me.HdButton13.Text = "确定"
        Me.HdButton13.TextOffsetX = 0
        Me.HdButton13.TextOffsetY = 0
        Me.HdButton13.UseVisualStyleBackColor = false
        '
        'Form17
        '
        Me.AcceptButton = Me.HdButton13
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CancelButton = Me.HdButton14
        Me.ClientSize = New System.Drawing.Size(496, 421)
        Me.Controls.Add(Me.HdButton14)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "Form17"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "图框设置"
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ColorBT1 As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents HdButton14 As HDButton
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton2 As HDButton
    Friend WithEvents HdButton1 As HDButton
End Class
