<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoxForm1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BoxForm1))
        Me.TextBoxInput = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New CalbeTor.HDButton()
        Me.ButtonOK = New CalbeTor.HDButton()
        Me.SuspendLayout()
        '
        'TextBoxInput
        '
        Me.TextBoxInput.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBoxInput.Location = New System.Drawing.Point(24, 49)
        Me.TextBoxInput.Name = "TextBoxInput"
        Me.TextBoxInput.Size = New System.Drawing.Size(323, 26)
        Me.TextBoxInput.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "请输入名称："
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.Color.SandyBrown
        Me.ButtonCancel.BorderColor = System.Drawing.Color.Firebrick
        Me.ButtonCancel.BorderPadding = 3
        Me.ButtonCancel.BorderSize = 2
        Me.ButtonCancel.CornerRadius = 20
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.FlatAppearance.BorderSize = 0
        Me.ButtonCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCancel.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonCancel.HoverBackColor = System.Drawing.Color.Salmon
        Me.ButtonCancel.Location = New System.Drawing.Point(201, 100)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 35)
        Me.ButtonCancel.TabIndex = 103
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.TextOffsetX = 0
        Me.ButtonCancel.TextOffsetY = 0
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.Color.SandyBrown
        Me.ButtonOK.BorderColor = System.Drawing.Color.Firebrick
        Me.ButtonOK.BorderPadding = 3
        Me.ButtonOK.BorderSize = 2
        Me.ButtonOK.CornerRadius = 20
        Me.ButtonOK.FlatAppearance.BorderSize = 0
        Me.ButtonOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOK.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonOK.HoverBackColor = System.Drawing.Color.Salmon
        Me.ButtonOK.Location = New System.Drawing.Point(70, 100)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(100, 35)
        Me.ButtonOK.TabIndex = 102
        Me.ButtonOK.Text = "确定"
        Me.ButtonOK.TextOffsetX = 0
        Me.ButtonOK.TextOffsetY = 0
        Me.ButtonOK.UseVisualStyleBackColor = False
        '
        'BoxForm1
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(371, 147)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxInput)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BoxForm1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "名称"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxInput As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As HDButton
    Friend WithEvents ButtonOK As HDButton
End Class
