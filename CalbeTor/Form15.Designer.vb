<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form15
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.HdButton5 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        Me.GroupBox1.Controls.Add(Me.CheckBox3)
        Me.GroupBox1.Controls.Add(Me.TextBox10)
        Me.GroupBox1.Controls.Add(Me.TextBox11)
        Me.GroupBox1.Controls.Add(Me.TextBox8)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.CheckBox5)
        Me.GroupBox1.Controls.Add(Me.CheckBox4)
        Me.GroupBox1.Controls.Add(Me.TextBox7)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 434)
        Me.GroupBox1.TabIndex = 70
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "不刨槽标记设置"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox6.Location = New System.Drawing.Point(24, 173)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(139, 20)
        Me.CheckBox6.TabIndex = 80
        Me.CheckBox6.Text = "使用打标线标记"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(24, 33)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(115, 20)
        Me.CheckBox3.TabIndex = 79
        Me.CheckBox3.Text = "使用V槽标记"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'TextBox10
        '
        Me.TextBox10.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox10.Location = New System.Drawing.Point(212, 295)
        Me.TextBox10.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(66, 26)
        Me.TextBox10.TabIndex = 77
        '
        'TextBox11
        '
        Me.TextBox11.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox11.Location = New System.Drawing.Point(212, 337)
        Me.TextBox11.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(66, 26)
        Me.TextBox11.TabIndex = 75
        '
        'TextBox8
        '
        Me.TextBox8.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox8.Location = New System.Drawing.Point(212, 253)
        Me.TextBox8.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(66, 26)
        Me.TextBox8.TabIndex = 73
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(40, 247)
        Me.Label12.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Padding = New System.Windows.Forms.Padding(6)
        Me.Label12.Size = New System.Drawing.Size(181, 32)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "正刀打标线边距："
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox5.Location = New System.Drawing.Point(220, 388)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(78, 20)
        Me.CheckBox5.TabIndex = 72
        Me.CheckBox5.Text = "打双头"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox4.Location = New System.Drawing.Point(24, 388)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(78, 20)
        Me.CheckBox4.TabIndex = 71
        Me.CheckBox4.Text = "打单头"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'TextBox7
        '
        Me.TextBox7.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox7.Location = New System.Drawing.Point(212, 210)
        Me.TextBox7.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(66, 26)
        Me.TextBox7.TabIndex = 69
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(40, 204)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Padding = New System.Windows.Forms.Padding(6)
        Me.Label11.Size = New System.Drawing.Size(181, 32)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "正刀打标线长度："
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(40, 332)
        Me.Label14.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Padding = New System.Windows.Forms.Padding(6)
        Me.Label14.Size = New System.Drawing.Size(181, 32)
        Me.Label14.TabIndex = 78
        Me.Label14.Text = "反刀打标线边距："
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(40, 289)
        Me.Label15.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Padding = New System.Windows.Forms.Padding(6)
        Me.Label15.Size = New System.Drawing.Size(181, 32)
        Me.Label15.TabIndex = 76
        Me.Label15.Text = "反刀打标线长度："
        '
        'HdButton5
        '
        Me.HdButton5.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton5.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton5.BorderPadding = 3
        Me.HdButton5.BorderSize = 2
        Me.HdButton5.CornerRadius = 20
        Me.HdButton5.FlatAppearance.BorderSize = 0
        Me.HdButton5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton5.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton5.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton5.Location = New System.Drawing.Point(449, 98)
        Me.HdButton5.Name = "HdButton5"
        Me.HdButton5.Size = New System.Drawing.Size(232, 42)
        Me.HdButton5.TabIndex = 77
        Me.HdButton5.Text = "图框设置"
        Me.HdButton5.TextOffsetX = 0
        Me.HdButton5.TextOffsetY = 0
        Me.HdButton5.UseVisualStyleBackColor = False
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
        Me.HdButton14.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton14.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton14.Location = New System.Drawing.Point(406, 474)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.TabIndex = 101
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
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
        Me.HdButton13.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton13.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton13.Location = New System.Drawing.Point(275, 474)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(100, 35)
        Me.HdButton13.TabIndex = 100
        Me.HdButton13.Text = "确定"
        Me.HdButton13.TextOffsetX = 0
        Me.HdButton13.TextOffsetY = 0
        Me.HdButton13.UseVisualStyleBackColor = False
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox14.Location = New System.Drawing.Point(591, 176)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox14.TabIndex = 103
        Me.CheckBox14.Text = "使用图框"
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox12.Location = New System.Drawing.Point(380, 176)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(107, 20)
        Me.CheckBox12.TabIndex = 102
        Me.CheckBox12.Text = "折弯示意图"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(629, 43)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(52, 26)
        Me.TextBox2.TabIndex = 105
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(430, 43)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Padding = New System.Windows.Forms.Padding(6)
        Me.Label5.Size = New System.Drawing.Size(201, 32)
        Me.Label5.TabIndex = 104
        Me.Label5.Text = "批量展开每行数量："
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(380, 202)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox1.TabIndex = 108
        Me.CheckBox1.Text = "箭头标注"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(380, 228)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox2.TabIndex = 109
        Me.CheckBox2.Text = "线性标注"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(418, 287)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 8, 3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(6)
        Me.Label1.Size = New System.Drawing.Size(148, 28)
        Me.Label1.TabIndex = 110
        Me.Label1.Text = "展开精确小数点："
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(572, 287)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 24)
        Me.ComboBox1.TabIndex = 113
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox7.Location = New System.Drawing.Point(572, 317)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(139, 20)
        Me.CheckBox7.TabIndex = 114
        Me.CheckBox7.Text = "精确截面图尺寸"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'Form15
        '
        Me.AcceptButton = Me.HdButton13
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CancelButton = Me.HdButton14
        Me.ClientSize = New System.Drawing.Size(765, 521)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CheckBox14)
        Me.Controls.Add(Me.CheckBox12)
        Me.Controls.Add(Me.HdButton14)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.HdButton5)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(781, 400)
        Me.Name = "Form15"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents HdButton5 As HDButton
    Friend WithEvents HdButton14 As HDButton
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents CheckBox14 As CheckBox
    Friend WithEvents CheckBox12 As CheckBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents CheckBox7 As CheckBox
End Class
