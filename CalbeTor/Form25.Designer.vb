<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form25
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.HdButton1 = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(73, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "请选择需要删除的变量"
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
        Me.HdButton13.Location = New System.Drawing.Point(47, 341)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(100, 35)
        Me.HdButton13.TabIndex = 58
        Me.HdButton13.Text = "确定"
        Me.HdButton13.TextOffsetX = 0
        Me.HdButton13.TextOffsetY = 0
        Me.HdButton13.UseVisualStyleBackColor = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.PeachPuff
        Me.Panel7.Location = New System.Drawing.Point(12, 53)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(303, 282)
        Me.Panel7.TabIndex = 87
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
        Me.HdButton1.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton1.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton1.Location = New System.Drawing.Point(176, 341)
        Me.HdButton1.Name = "HdButton1"
        Me.HdButton1.Size = New System.Drawing.Size(100, 35)
        Me.HdButton1.TabIndex = 88
        Me.HdButton1.Text = "取消"
        Me.HdButton1.TextOffsetX = 0
        Me.HdButton1.TextOffsetY = 0
        Me.HdButton1.UseVisualStyleBackColor = False
        '
        'Form25
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(327, 388)
        Me.Controls.Add(Me.HdButton1)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("黑体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MaximumSize = New System.Drawing.Size(343, 427)
        Me.MinimumSize = New System.Drawing.Size(343, 427)
        Me.Name = "Form25"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "删除变量"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents Panel7 As Panel
    Friend WithEvents HdButton1 As HDButton
End Class
