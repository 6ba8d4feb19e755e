<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form24
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.HdButton3 = New CalbeTor.HDButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(41, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "定义变量在表格中对应的名称"
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.PeachPuff
        Me.Panel7.Location = New System.Drawing.Point(10, 149)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(290, 228)
        Me.Panel7.TabIndex = 87
        '
        'HdButton3
        '
        Me.HdButton3.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton3.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton3.BorderPadding = 3
        Me.HdButton3.BorderSize = 2
        Me.HdButton3.CornerRadius = 20
        Me.HdButton3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HdButton3.FlatAppearance.BorderSize = 0
        Me.HdButton3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton3.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton3.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton3.Location = New System.Drawing.Point(103, 491)
        Me.HdButton3.Name = "HdButton3"
        Me.HdButton3.Size = New System.Drawing.Size(100, 35)
        Me.HdButton3.TabIndex = 88
        Me.HdButton3.Text = "确定"
        Me.HdButton3.TextOffsetX = 0
        Me.HdButton3.TextOffsetY = 0
        Me.HdButton3.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(100, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 89
        Me.Label2.Text = "选择文件"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 39)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(245, 26)
        Me.TextBox1.TabIndex = 90
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(264, 39)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(36, 26)
        Me.Button1.TabIndex = 91
        Me.Button1.Text = "|||"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(41, 410)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 92
        Me.Label3.Text = "每行图纸数量："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(175, 407)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(82, 26)
        Me.TextBox2.TabIndex = 93
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(175, 439)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(82, 26)
        Me.TextBox3.TabIndex = 95
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(73, 442)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "图纸间隔："
        '
        'Form24
        '
        Me.AcceptButton = Me.HdButton3
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CancelButton = Me.HdButton3
        Me.ClientSize = New System.Drawing.Size(307, 538)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.HdButton3)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(323, 494)
        Me.Name = "Form24"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "表格设置"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Panel7 As Panel
    Friend WithEvents HdButton3 As HDButton
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label4 As Label
End Class
