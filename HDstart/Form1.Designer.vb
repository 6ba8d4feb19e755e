<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CustomRoundedButton1 = New HDstart.CustomRoundedButton()
        Me.CustomRoundedButton2 = New HDstart.CustomRoundedButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(26, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(536, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "红豆速拆已完成重要更新，带来了多项优化和新功能，以提升您的使用体验"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(213, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "是否立即关闭CAD进行安装"
        '
        'CustomRoundedButton1
        '
        Me.CustomRoundedButton1.BackColor = System.Drawing.Color.Bisque
        Me.CustomRoundedButton1.BorderColor = System.Drawing.Color.Firebrick
        Me.CustomRoundedButton1.BorderPadding = 3
        Me.CustomRoundedButton1.BorderSize = 2
        Me.CustomRoundedButton1.CornerRadius = 20
        Me.CustomRoundedButton1.FlatAppearance.BorderSize = 0
        Me.CustomRoundedButton1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CustomRoundedButton1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CustomRoundedButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CustomRoundedButton1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CustomRoundedButton1.HoverBackColor = System.Drawing.Color.Salmon
        Me.CustomRoundedButton1.Location = New System.Drawing.Point(170, 106)
        Me.CustomRoundedButton1.Name = "CustomRoundedButton1"
        Me.CustomRoundedButton1.Size = New System.Drawing.Size(85, 33)
        Me.CustomRoundedButton1.TabIndex = 0
        Me.CustomRoundedButton1.Text = "是"
        Me.CustomRoundedButton1.TextOffsetX = 0
        Me.CustomRoundedButton1.TextOffsetY = 0
        Me.CustomRoundedButton1.UseVisualStyleBackColor = False
        '
        'CustomRoundedButton2
        '
        Me.CustomRoundedButton2.BackColor = System.Drawing.Color.Bisque
        Me.CustomRoundedButton2.BorderColor = System.Drawing.Color.Firebrick
        Me.CustomRoundedButton2.BorderPadding = 3
        Me.CustomRoundedButton2.BorderSize = 2
        Me.CustomRoundedButton2.CornerRadius = 20
        Me.CustomRoundedButton2.FlatAppearance.BorderSize = 0
        Me.CustomRoundedButton2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.CustomRoundedButton2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.CustomRoundedButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CustomRoundedButton2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CustomRoundedButton2.HoverBackColor = System.Drawing.Color.Salmon
        Me.CustomRoundedButton2.Location = New System.Drawing.Point(353, 106)
        Me.CustomRoundedButton2.Name = "CustomRoundedButton2"
        Me.CustomRoundedButton2.Size = New System.Drawing.Size(85, 33)
        Me.CustomRoundedButton2.TabIndex = 3
        Me.CustomRoundedButton2.Text = "否"
        Me.CustomRoundedButton2.TextOffsetX = 0
        Me.CustomRoundedButton2.TextOffsetY = 0
        Me.CustomRoundedButton2.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.ClientSize = New System.Drawing.Size(603, 151)
        Me.Controls.Add(Me.CustomRoundedButton2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CustomRoundedButton1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "红豆速拆更新提示"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CustomRoundedButton1 As CustomRoundedButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CustomRoundedButton2 As CustomRoundedButton
End Class
