<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form21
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
        ListBox1 = New ListBox()
        Label2 = New Label()
        Label3 = New Label()
        TextBox1 = New TextBox()
        TextBox2 = New TextBox()
        Label4 = New Label()
        GroupBox1 = New GroupBox()
        HdButton13 = New HDButton()
        GroupBox2 = New GroupBox()
        HdButton10 = New HDButton()
        HdButton9 = New HDButton()
        HdButton6 = New HDButton()
        HdButton8 = New HDButton()
        HdButton5 = New HDButton()
        Panel7 = New Panel()
        HdButton7 = New HDButton()
        HdButton4 = New HDButton()
        Label6 = New Label()
        HdButton2 = New HDButton()
        Label5 = New Label()
        TextBox3 = New TextBox()
        ComboBox2 = New ComboBox()
        Label1 = New Label()
        ComboBox1 = New ComboBox()
        HdButton1 = New HDButton()
        Label19 = New Label()
        HdButton3 = New HDButton()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' ListBox1
        ' 
        ListBox1.BackColor = SystemColors.Info
        ListBox1.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        ListBox1.FormattingEnabled = True
        ListBox1.ItemHeight = 16
        ListBox1.Location = New Point(344, 49)
        ListBox1.Name = "ListBox1"
        ListBox1.Size = New Size(374, 228)
        ListBox1.TabIndex = 63
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label2.Location = New Point(495, 25)
        Label2.Name = "Label2"
        Label2.Size = New Size(72, 16)
        Label2.TabIndex = 62
        Label2.Text = "策略列表"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        Label3.Location = New Point(36, 81)
        Label3.Name = "Label3"
        Label3.Size = New Size(120, 16)
        Label3.TabIndex = 63
        Label3.Text = "定义变量数量："
        ' 
        ' TextBox1
        ' 
        TextBox1.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        TextBox1.Location = New Point(163, 75)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(61, 26)
        TextBox1.TabIndex = 64
        ' 
        ' TextBox2
        ' 
        TextBox2.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        TextBox2.Location = New Point(98, 36)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(126, 26)
        TextBox2.TabIndex = 66
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        Label4.Location = New Point(36, 39)
        Label4.Name = "Label4"
        Label4.Size = New Size(56, 16)
        Label4.TabIndex = 67
        Label4.Text = "名称："
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(Label4)
        GroupBox1.Controls.Add(TextBox1)
        GroupBox1.Controls.Add(TextBox2)
        GroupBox1.Controls.Add(Label3)
        GroupBox1.Controls.Add(HdButton13)
        GroupBox1.Font = New Font("黑体", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        GroupBox1.Location = New Point(12, 12)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(275, 352)
        GroupBox1.TabIndex = 68
        GroupBox1.TabStop = False
        GroupBox1.Text = "新建模版"
        ' 
        ' HdButton13
        ' 
        HdButton13.BackColor = Color.SandyBrown
        HdButton13.BorderColor = Color.Firebrick
        HdButton13.BorderPadding = 3
        HdButton13.BorderSize = 2
        HdButton13.CornerRadius = 20
        HdButton13.FlatAppearance.BorderSize = 0
        HdButton13.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton13.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton13.FlatStyle = FlatStyle.Flat
        HdButton13.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton13.HoverBackColor = Color.Salmon
        HdButton13.Location = New Point(26, 120)
        HdButton13.Name = "HdButton13"
        HdButton13.Size = New Size(216, 35)
        HdButton13.TabIndex = 57
        HdButton13.Text = "载入模版图形"
        HdButton13.TextOffsetX = 0
        HdButton13.TextOffsetY = 0
        HdButton13.UseVisualStyleBackColor = False
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(HdButton10)
        GroupBox2.Controls.Add(HdButton9)
        GroupBox2.Controls.Add(HdButton6)
        GroupBox2.Controls.Add(HdButton8)
        GroupBox2.Controls.Add(HdButton5)
        GroupBox2.Controls.Add(Panel7)
        GroupBox2.Controls.Add(HdButton7)
        GroupBox2.Controls.Add(HdButton4)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(HdButton2)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(TextBox3)
        GroupBox2.Controls.Add(ListBox1)
        GroupBox2.Controls.Add(ComboBox2)
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(Label1)
        GroupBox2.Controls.Add(ComboBox1)
        GroupBox2.Controls.Add(HdButton1)
        GroupBox2.Controls.Add(Label19)
        GroupBox2.Font = New Font("黑体", 14.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        GroupBox2.Location = New Point(293, 12)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(928, 352)
        GroupBox2.TabIndex = 69
        GroupBox2.TabStop = False
        GroupBox2.Text = "模版策略参数"
        ' 
        ' HdButton10
        ' 
        HdButton10.BackColor = Color.SandyBrown
        HdButton10.BorderColor = Color.Firebrick
        HdButton10.BorderPadding = 3
        HdButton10.BorderSize = 2
        HdButton10.CornerRadius = 20
        HdButton10.FlatAppearance.BorderSize = 0
        HdButton10.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton10.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton10.FlatStyle = FlatStyle.Flat
        HdButton10.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton10.HoverBackColor = Color.Salmon
        HdButton10.Location = New Point(95, 301)
        HdButton10.Name = "HdButton10"
        HdButton10.Size = New Size(134, 35)
        HdButton10.TabIndex = 91
        HdButton10.Text = "导入模版文件"
        HdButton10.TextOffsetX = 0
        HdButton10.TextOffsetY = 0
        HdButton10.UseVisualStyleBackColor = False
        ' 
        ' HdButton9
        ' 
        HdButton9.BackColor = Color.SandyBrown
        HdButton9.BorderColor = Color.Firebrick
        HdButton9.BorderPadding = 3
        HdButton9.BorderSize = 2
        HdButton9.CornerRadius = 20
        HdButton9.FlatAppearance.BorderSize = 0
        HdButton9.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton9.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton9.FlatStyle = FlatStyle.Flat
        HdButton9.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton9.HoverBackColor = Color.Salmon
        HdButton9.Location = New Point(95, 260)
        HdButton9.Name = "HdButton9"
        HdButton9.Size = New Size(134, 35)
        HdButton9.TabIndex = 90
        HdButton9.Text = "导出模版文件"
        HdButton9.TextOffsetX = 0
        HdButton9.TextOffsetY = 0
        HdButton9.UseVisualStyleBackColor = False
        ' 
        ' HdButton6
        ' 
        HdButton6.BackColor = Color.SandyBrown
        HdButton6.BorderColor = Color.Firebrick
        HdButton6.BorderPadding = 3
        HdButton6.BorderSize = 2
        HdButton6.CornerRadius = 20
        HdButton6.FlatAppearance.BorderSize = 0
        HdButton6.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton6.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton6.FlatStyle = FlatStyle.Flat
        HdButton6.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton6.HoverBackColor = Color.Salmon
        HdButton6.Location = New Point(564, 283)
        HdButton6.Name = "HdButton6"
        HdButton6.Size = New Size(95, 35)
        HdButton6.TabIndex = 89
        HdButton6.Text = "锁定策略"
        HdButton6.TextOffsetX = 0
        HdButton6.TextOffsetY = 0
        HdButton6.UseVisualStyleBackColor = False
        ' 
        ' HdButton8
        ' 
        HdButton8.BackColor = Color.SandyBrown
        HdButton8.BorderColor = Color.Firebrick
        HdButton8.BorderPadding = 3
        HdButton8.BorderSize = 2
        HdButton8.CornerRadius = 20
        HdButton8.FlatAppearance.BorderSize = 0
        HdButton8.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton8.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton8.FlatStyle = FlatStyle.Flat
        HdButton8.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton8.HoverBackColor = Color.Salmon
        HdButton8.Location = New Point(821, 283)
        HdButton8.Name = "HdButton8"
        HdButton8.Size = New Size(95, 35)
        HdButton8.TabIndex = 88
        HdButton8.Text = "删除变量"
        HdButton8.TextOffsetX = 0
        HdButton8.TextOffsetY = 0
        HdButton8.UseVisualStyleBackColor = False
        ' 
        ' HdButton5
        ' 
        HdButton5.BackColor = Color.SandyBrown
        HdButton5.BorderColor = Color.Firebrick
        HdButton5.BorderPadding = 3
        HdButton5.BorderSize = 2
        HdButton5.CornerRadius = 20
        HdButton5.FlatAppearance.BorderSize = 0
        HdButton5.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton5.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton5.FlatStyle = FlatStyle.Flat
        HdButton5.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton5.HoverBackColor = Color.Salmon
        HdButton5.Location = New Point(724, 283)
        HdButton5.Name = "HdButton5"
        HdButton5.Size = New Size(95, 35)
        HdButton5.TabIndex = 87
        HdButton5.Text = "新增变量"
        HdButton5.TextOffsetX = 0
        HdButton5.TextOffsetY = 0
        HdButton5.UseVisualStyleBackColor = False
        ' 
        ' Panel7
        ' 
        Panel7.BackColor = Color.PeachPuff
        Panel7.Location = New Point(724, 49)
        Panel7.Name = "Panel7"
        Panel7.Size = New Size(192, 228)
        Panel7.TabIndex = 86
        ' 
        ' HdButton7
        ' 
        HdButton7.BackColor = Color.SandyBrown
        HdButton7.BorderColor = Color.Firebrick
        HdButton7.BorderPadding = 3
        HdButton7.BorderSize = 2
        HdButton7.CornerRadius = 20
        HdButton7.FlatAppearance.BorderSize = 0
        HdButton7.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton7.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton7.FlatStyle = FlatStyle.Flat
        HdButton7.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton7.HoverBackColor = Color.Salmon
        HdButton7.Location = New Point(95, 219)
        HdButton7.Name = "HdButton7"
        HdButton7.Size = New Size(134, 35)
        HdButton7.TabIndex = 85
        HdButton7.Text = "删除当前模版"
        HdButton7.TextOffsetX = 0
        HdButton7.TextOffsetY = 0
        HdButton7.UseVisualStyleBackColor = False
        ' 
        ' HdButton4
        ' 
        HdButton4.BackColor = Color.SandyBrown
        HdButton4.BorderColor = Color.Firebrick
        HdButton4.BorderPadding = 3
        HdButton4.BorderSize = 2
        HdButton4.CornerRadius = 20
        HdButton4.FlatAppearance.BorderSize = 0
        HdButton4.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton4.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton4.FlatStyle = FlatStyle.Flat
        HdButton4.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton4.HoverBackColor = Color.Salmon
        HdButton4.Location = New Point(344, 283)
        HdButton4.Name = "HdButton4"
        HdButton4.Size = New Size(140, 35)
        HdButton4.TabIndex = 83
        HdButton4.Text = "删除策略"
        HdButton4.TextOffsetX = 0
        HdButton4.TextOffsetY = 0
        HdButton4.UseVisualStyleBackColor = False
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label6.Location = New Point(752, 25)
        Label6.Name = "Label6"
        Label6.Size = New Size(136, 16)
        Label6.TabIndex = 81
        Label6.Text = "已定义的变量名称"
        ' 
        ' HdButton2
        ' 
        HdButton2.BackColor = Color.SandyBrown
        HdButton2.BorderColor = Color.Firebrick
        HdButton2.BorderPadding = 3
        HdButton2.BorderSize = 2
        HdButton2.CornerRadius = 20
        HdButton2.FlatAppearance.BorderSize = 0
        HdButton2.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton2.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton2.FlatStyle = FlatStyle.Flat
        HdButton2.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton2.HoverBackColor = Color.Salmon
        HdButton2.Location = New Point(24, 164)
        HdButton2.Name = "HdButton2"
        HdButton2.Size = New Size(276, 35)
        HdButton2.TabIndex = 80
        HdButton2.Text = "写入公式"
        HdButton2.TextOffsetX = 0
        HdButton2.TextOffsetY = 0
        HdButton2.UseVisualStyleBackColor = False
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        Label5.ForeColor = SystemColors.ControlText
        Label5.Location = New Point(21, 135)
        Label5.Name = "Label5"
        Label5.Size = New Size(56, 16)
        Label5.TabIndex = 79
        Label5.Text = "公式："
        ' 
        ' TextBox3
        ' 
        TextBox3.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        TextBox3.Location = New Point(83, 132)
        TextBox3.Name = "TextBox3"
        TextBox3.Size = New Size(217, 26)
        TextBox3.TabIndex = 78
        ' 
        ' ComboBox2
        ' 
        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox2.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        ComboBox2.FormattingEnabled = True
        ComboBox2.Location = New Point(83, 87)
        ComboBox2.Name = "ComboBox2"
        ComboBox2.Size = New Size(112, 24)
        ComboBox2.TabIndex = 77
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        Label1.ForeColor = SystemColors.ControlText
        Label1.Location = New Point(21, 90)
        Label1.Name = "Label1"
        Label1.Size = New Size(56, 16)
        Label1.TabIndex = 76
        Label1.Text = "策略："
        ' 
        ' ComboBox1
        ' 
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        ComboBox1.FormattingEnabled = True
        ComboBox1.Location = New Point(115, 38)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(185, 24)
        ComboBox1.TabIndex = 75
        ' 
        ' HdButton1
        ' 
        HdButton1.BackColor = Color.SandyBrown
        HdButton1.BorderColor = Color.Firebrick
        HdButton1.BorderPadding = 3
        HdButton1.BorderSize = 2
        HdButton1.CornerRadius = 20
        HdButton1.FlatAppearance.BorderSize = 0
        HdButton1.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton1.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton1.FlatStyle = FlatStyle.Flat
        HdButton1.Font = New Font("黑体", 12F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton1.HoverBackColor = Color.Salmon
        HdButton1.Location = New Point(199, 81)
        HdButton1.Name = "HdButton1"
        HdButton1.Size = New Size(101, 35)
        HdButton1.TabIndex = 58
        HdButton1.Text = "添加策略"
        HdButton1.TextOffsetX = 0
        HdButton1.TextOffsetY = 0
        HdButton1.UseVisualStyleBackColor = False
        ' 
        ' Label19
        ' 
        Label19.AutoSize = True
        Label19.Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        Label19.ForeColor = SystemColors.ControlText
        Label19.Location = New Point(21, 41)
        Label19.Name = "Label19"
        Label19.Size = New Size(88, 16)
        Label19.TabIndex = 74
        Label19.Text = "当前模版："
        ' 
        ' HdButton3
        ' 
        HdButton3.BackColor = Color.SandyBrown
        HdButton3.BorderColor = Color.Firebrick
        HdButton3.BorderPadding = 3
        HdButton3.BorderSize = 2
        HdButton3.CornerRadius = 20
        HdButton3.DialogResult = DialogResult.Cancel
        HdButton3.FlatAppearance.BorderSize = 0
        HdButton3.FlatAppearance.MouseDownBackColor = Color.Transparent
        HdButton3.FlatAppearance.MouseOverBackColor = Color.Transparent
        HdButton3.FlatStyle = FlatStyle.Flat
        HdButton3.Font = New Font("黑体", 14.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(134))
        HdButton3.HoverBackColor = Color.Salmon
        HdButton3.Location = New Point(570, 370)
        HdButton3.Name = "HdButton3"
        HdButton3.Size = New Size(100, 35)
        HdButton3.TabIndex = 70
        HdButton3.Text = "退出"
        HdButton3.TextOffsetX = 0
        HdButton3.TextOffsetY = 0
        HdButton3.UseVisualStyleBackColor = False
        ' 
        ' Form21
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = SystemColors.Info
        CancelButton = HdButton3
        ClientSize = New Size(1230, 411)
        Controls.Add(HdButton3)
        Controls.Add(GroupBox2)
        Controls.Add(GroupBox1)
        Font = New Font("黑体", 12F, FontStyle.Regular, GraphicsUnit.Point, CByte(134))
        MaximumSize = New Size(1246, 450)
        MinimumSize = New Size(1246, 450)
        Name = "Form21"
        StartPosition = FormStartPosition.CenterScreen
        Text = "模版管理"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton1 As HDButton
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents HdButton2 As HDButton
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents HdButton3 As HDButton
    Friend WithEvents HdButton4 As HDButton
    Friend WithEvents HdButton7 As HDButton
    Friend WithEvents Panel7 As Panel
    Friend WithEvents HdButton8 As HDButton
    Friend WithEvents HdButton5 As HDButton
    Friend WithEvents HdButton6 As HDButton
    Friend WithEvents HdButton10 As HDButton
    Friend WithEvents HdButton9 As HDButton
End Class
