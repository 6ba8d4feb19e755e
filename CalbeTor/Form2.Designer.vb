<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form2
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
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HdButton2 = New CalbeTor.HDButton()
        Me.HdButton1 = New CalbeTor.HDButton()
        Me.HdButton6 = New CalbeTor.HDButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HdButton3 = New CalbeTor.HDButton()
        Me.HdButton4 = New CalbeTor.HDButton()
        Me.HdButton5 = New CalbeTor.HDButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HdButton7 = New CalbeTor.HDButton()
        Me.HdButton8 = New CalbeTor.HDButton()
        Me.HdButton9 = New CalbeTor.HDButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.HdButton10 = New CalbeTor.HDButton()
        Me.HdButton11 = New CalbeTor.HDButton()
        Me.HdButton12 = New CalbeTor.HDButton()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.HdButton15 = New CalbeTor.HDButton()
        Me.HdButton16 = New CalbeTor.HDButton()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.HdButton2)
        Me.GroupBox1.Controls.Add(Me.HdButton1)
        Me.GroupBox1.Controls.Add(Me.HdButton6)
        Me.GroupBox1.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 508)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "外框上"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.Location = New System.Drawing.Point(240, 253)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(56, 16)
        Me.Label17.TabIndex = 63
        Me.Label17.Text = "背面↑"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.Location = New System.Drawing.Point(15, 253)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(56, 16)
        Me.Label18.TabIndex = 62
        Me.Label18.Text = "↑正面"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(93, 465)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(129, 19)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "加深刀未配置"
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(107, 427)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 26)
        Me.TextBox2.TabIndex = 51
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(131, 404)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 20)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "深度"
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
        Me.HdButton2.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton2.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton2.Location = New System.Drawing.Point(185, 344)
        Me.HdButton2.Name = "HdButton2"
        Me.HdButton2.Size = New System.Drawing.Size(120, 42)
        Me.HdButton2.TabIndex = 49
        Me.HdButton2.Text = "保存"
        Me.HdButton2.TextOffsetX = 0
        Me.HdButton2.TextOffsetY = 0
        Me.HdButton2.UseVisualStyleBackColor = False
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
        Me.HdButton1.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton1.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton1.Location = New System.Drawing.Point(6, 344)
        Me.HdButton1.Name = "HdButton1"
        Me.HdButton1.Size = New System.Drawing.Size(120, 42)
        Me.HdButton1.TabIndex = 48
        Me.HdButton1.Text = "加载"
        Me.HdButton1.TextOffsetX = 0
        Me.HdButton1.TextOffsetY = 0
        Me.HdButton1.UseVisualStyleBackColor = False
        '
        'HdButton6
        '
        Me.HdButton6.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton6.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton6.BorderPadding = 3
        Me.HdButton6.BorderSize = 2
        Me.HdButton6.CornerRadius = 20
        Me.HdButton6.FlatAppearance.BorderSize = 0
        Me.HdButton6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton6.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton6.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton6.Location = New System.Drawing.Point(39, 30)
        Me.HdButton6.Name = "HdButton6"
        Me.HdButton6.Size = New System.Drawing.Size(232, 42)
        Me.HdButton6.TabIndex = 47
        Me.HdButton6.Text = "载入截面"
        Me.HdButton6.TextOffsetX = 0
        Me.HdButton6.TextOffsetY = 0
        Me.HdButton6.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(48, 314)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(56, 16)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = "正面→"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(48, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 54
        Me.Label11.Text = "背面→"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.HdButton3)
        Me.GroupBox2.Controls.Add(Me.HdButton4)
        Me.GroupBox2.Controls.Add(Me.HdButton5)
        Me.GroupBox2.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(329, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(311, 508)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "外框下"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.Location = New System.Drawing.Point(243, 253)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 61
        Me.Label14.Text = "背面↑"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(93, 462)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 19)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "加深刀未配置"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.Location = New System.Drawing.Point(18, 253)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 16)
        Me.Label13.TabIndex = 60
        Me.Label13.Text = "↑正面"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(107, 427)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 26)
        Me.TextBox1.TabIndex = 57
        Me.TextBox1.Text = " "
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(131, 404)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 20)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "深度"
        '
        'HdButton3
        '
        Me.HdButton3.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton3.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton3.BorderPadding = 3
        Me.HdButton3.BorderSize = 2
        Me.HdButton3.CornerRadius = 20
        Me.HdButton3.FlatAppearance.BorderSize = 0
        Me.HdButton3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton3.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton3.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton3.Location = New System.Drawing.Point(185, 344)
        Me.HdButton3.Name = "HdButton3"
        Me.HdButton3.Size = New System.Drawing.Size(120, 42)
        Me.HdButton3.TabIndex = 56
        Me.HdButton3.Text = "保存"
        Me.HdButton3.TextOffsetX = 0
        Me.HdButton3.TextOffsetY = 0
        Me.HdButton3.UseVisualStyleBackColor = False
        '
        'HdButton4
        '
        Me.HdButton4.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton4.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton4.BorderPadding = 3
        Me.HdButton4.BorderSize = 2
        Me.HdButton4.CornerRadius = 20
        Me.HdButton4.FlatAppearance.BorderSize = 0
        Me.HdButton4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton4.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton4.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton4.Location = New System.Drawing.Point(6, 344)
        Me.HdButton4.Name = "HdButton4"
        Me.HdButton4.Size = New System.Drawing.Size(120, 42)
        Me.HdButton4.TabIndex = 55
        Me.HdButton4.Text = "加载"
        Me.HdButton4.TextOffsetX = 0
        Me.HdButton4.TextOffsetY = 0
        Me.HdButton4.UseVisualStyleBackColor = False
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
        Me.HdButton5.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton5.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton5.Location = New System.Drawing.Point(39, 30)
        Me.HdButton5.Name = "HdButton5"
        Me.HdButton5.Size = New System.Drawing.Size(232, 42)
        Me.HdButton5.TabIndex = 54
        Me.HdButton5.Text = "载入截面"
        Me.HdButton5.TextOffsetX = 0
        Me.HdButton5.TextOffsetY = 0
        Me.HdButton5.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.TextBox3)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.HdButton7)
        Me.GroupBox3.Controls.Add(Me.HdButton8)
        Me.GroupBox3.Controls.Add(Me.HdButton9)
        Me.GroupBox3.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(646, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(311, 508)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "外框左"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(93, 462)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 19)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "加深刀未配置"
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(109, 427)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 26)
        Me.TextBox3.TabIndex = 57
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(133, 404)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 20)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "深度"
        '
        'HdButton7
        '
        Me.HdButton7.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton7.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton7.BorderPadding = 3
        Me.HdButton7.BorderSize = 2
        Me.HdButton7.CornerRadius = 20
        Me.HdButton7.FlatAppearance.BorderSize = 0
        Me.HdButton7.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton7.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton7.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton7.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton7.Location = New System.Drawing.Point(185, 344)
        Me.HdButton7.Name = "HdButton7"
        Me.HdButton7.Size = New System.Drawing.Size(120, 42)
        Me.HdButton7.TabIndex = 56
        Me.HdButton7.Text = "保存"
        Me.HdButton7.TextOffsetX = 0
        Me.HdButton7.TextOffsetY = 0
        Me.HdButton7.UseVisualStyleBackColor = False
        '
        'HdButton8
        '
        Me.HdButton8.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton8.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton8.BorderPadding = 3
        Me.HdButton8.BorderSize = 2
        Me.HdButton8.CornerRadius = 20
        Me.HdButton8.FlatAppearance.BorderSize = 0
        Me.HdButton8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton8.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton8.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton8.Location = New System.Drawing.Point(6, 344)
        Me.HdButton8.Name = "HdButton8"
        Me.HdButton8.Size = New System.Drawing.Size(120, 42)
        Me.HdButton8.TabIndex = 55
        Me.HdButton8.Text = "加载"
        Me.HdButton8.TextOffsetX = 0
        Me.HdButton8.TextOffsetY = 0
        Me.HdButton8.UseVisualStyleBackColor = False
        '
        'HdButton9
        '
        Me.HdButton9.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton9.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton9.BorderPadding = 3
        Me.HdButton9.BorderSize = 2
        Me.HdButton9.CornerRadius = 20
        Me.HdButton9.FlatAppearance.BorderSize = 0
        Me.HdButton9.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton9.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton9.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton9.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton9.Location = New System.Drawing.Point(39, 30)
        Me.HdButton9.Name = "HdButton9"
        Me.HdButton9.Size = New System.Drawing.Size(232, 42)
        Me.HdButton9.TabIndex = 54
        Me.HdButton9.Text = "载入截面"
        Me.HdButton9.TextOffsetX = 0
        Me.HdButton9.TextOffsetY = 0
        Me.HdButton9.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.TextBox4)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.HdButton10)
        Me.GroupBox4.Controls.Add(Me.HdButton11)
        Me.GroupBox4.Controls.Add(Me.HdButton12)
        Me.GroupBox4.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(963, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(311, 508)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "外框右"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(58, 314)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 16)
        Me.Label15.TabIndex = 61
        Me.Label15.Text = "正面→"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(58, 85)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 16)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "背面→"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(93, 462)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 19)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "加深刀未配置"
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox4.Location = New System.Drawing.Point(107, 427)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 26)
        Me.TextBox4.TabIndex = 57
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(131, 404)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 20)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "深度"
        '
        'HdButton10
        '
        Me.HdButton10.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton10.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton10.BorderPadding = 3
        Me.HdButton10.BorderSize = 2
        Me.HdButton10.CornerRadius = 20
        Me.HdButton10.FlatAppearance.BorderSize = 0
        Me.HdButton10.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton10.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton10.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton10.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton10.Location = New System.Drawing.Point(185, 344)
        Me.HdButton10.Name = "HdButton10"
        Me.HdButton10.Size = New System.Drawing.Size(120, 42)
        Me.HdButton10.TabIndex = 56
        Me.HdButton10.Text = "保存"
        Me.HdButton10.TextOffsetX = 0
        Me.HdButton10.TextOffsetY = 0
        Me.HdButton10.UseVisualStyleBackColor = False
        '
        'HdButton11
        '
        Me.HdButton11.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton11.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton11.BorderPadding = 3
        Me.HdButton11.BorderSize = 2
        Me.HdButton11.CornerRadius = 20
        Me.HdButton11.FlatAppearance.BorderSize = 0
        Me.HdButton11.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton11.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton11.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton11.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton11.Location = New System.Drawing.Point(6, 344)
        Me.HdButton11.Name = "HdButton11"
        Me.HdButton11.Size = New System.Drawing.Size(120, 42)
        Me.HdButton11.TabIndex = 55
        Me.HdButton11.Text = "加载"
        Me.HdButton11.TextOffsetX = 0
        Me.HdButton11.TextOffsetY = 0
        Me.HdButton11.UseVisualStyleBackColor = False
        '
        'HdButton12
        '
        Me.HdButton12.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton12.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton12.BorderPadding = 3
        Me.HdButton12.BorderSize = 2
        Me.HdButton12.CornerRadius = 20
        Me.HdButton12.FlatAppearance.BorderSize = 0
        Me.HdButton12.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton12.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton12.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton12.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton12.Location = New System.Drawing.Point(39, 30)
        Me.HdButton12.Name = "HdButton12"
        Me.HdButton12.Size = New System.Drawing.Size(232, 42)
        Me.HdButton12.TabIndex = 54
        Me.HdButton12.Text = "载入截面"
        Me.HdButton12.TextOffsetX = 0
        Me.HdButton12.TextOffsetY = 0
        Me.HdButton12.UseVisualStyleBackColor = False
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox7.Location = New System.Drawing.Point(15, 55)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(95, 20)
        Me.CheckBox7.TabIndex = 30
        Me.CheckBox7.Text = "左右一体"
        Me.CheckBox7.UseVisualStyleBackColor = True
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
        Me.HdButton13.Location = New System.Drawing.Point(584, 537)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(100, 35)
        Me.HdButton13.TabIndex = 56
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
        Me.HdButton14.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HdButton14.FlatAppearance.BorderSize = 0
        Me.HdButton14.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton14.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton14.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton14.Location = New System.Drawing.Point(715, 537)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(100, 35)
        Me.HdButton14.TabIndex = 57
        Me.HdButton14.Text = "取消"
        Me.HdButton14.TextOffsetX = 0
        Me.HdButton14.TextOffsetY = 0
        Me.HdButton14.UseVisualStyleBackColor = False
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox12.Location = New System.Drawing.Point(1404, 369)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(70, 20)
        Me.CheckBox12.TabIndex = 61
        Me.CheckBox12.Text = "卡扣2"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox11.Location = New System.Drawing.Point(1295, 369)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(70, 20)
        Me.CheckBox11.TabIndex = 60
        Me.CheckBox11.Text = "卡扣1"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox10.Location = New System.Drawing.Point(1295, 343)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(95, 20)
        Me.CheckBox10.TabIndex = 59
        Me.CheckBox10.Text = "使用卡扣"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.AutoSize = True
        Me.GroupBox5.Controls.Add(Me.TextBox7)
        Me.GroupBox5.Controls.Add(Me.CheckBox15)
        Me.GroupBox5.Controls.Add(Me.CheckBox8)
        Me.GroupBox5.Controls.Add(Me.TextBox5)
        Me.GroupBox5.Controls.Add(Me.CheckBox4)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.CheckBox1)
        Me.GroupBox5.Controls.Add(Me.CheckBox2)
        Me.GroupBox5.Controls.Add(Me.CheckBox3)
        Me.GroupBox5.Controls.Add(Me.CheckBox5)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Controls.Add(Me.CheckBox7)
        Me.GroupBox5.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(1280, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(210, 325)
        Me.GroupBox5.TabIndex = 58
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "背板设置"
        '
        'TextBox7
        '
        Me.TextBox7.Font = New System.Drawing.Font("黑体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox7.Location = New System.Drawing.Point(136, 133)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(58, 21)
        Me.TextBox7.TabIndex = 47
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBox15
        '
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox15.Location = New System.Drawing.Point(15, 275)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(61, 20)
        Me.CheckBox15.TabIndex = 46
        Me.CheckBox15.Text = "自动"
        Me.CheckBox15.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox8.Location = New System.Drawing.Point(15, 249)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(112, 20)
        Me.CheckBox8.TabIndex = 45
        Me.CheckBox8.Text = "外尺退一半"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("黑体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox5.Location = New System.Drawing.Point(136, 106)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(58, 21)
        Me.TextBox5.TabIndex = 44
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox4.Location = New System.Drawing.Point(15, 197)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(95, 20)
        Me.CheckBox4.TabIndex = 42
        Me.CheckBox4.Text = "外框内尺"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 169)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(93, 16)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "背板尺寸："
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(15, 29)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(78, 20)
        Me.CheckBox1.TabIndex = 40
        Me.CheckBox1.Text = "无背板"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(15, 107)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(129, 20)
        Me.CheckBox2.TabIndex = 38
        Me.CheckBox2.Text = "四边扣背板："
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(15, 81)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(78, 20)
        Me.CheckBox3.TabIndex = 39
        Me.CheckBox3.Text = "平背板"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox5.Location = New System.Drawing.Point(15, 223)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(95, 20)
        Me.CheckBox5.TabIndex = 43
        Me.CheckBox5.Text = "外框外尺"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.Location = New System.Drawing.Point(46, 138)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(93, 16)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "尺寸补正："
        '
        'HdButton15
        '
        Me.HdButton15.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton15.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton15.BorderPadding = 3
        Me.HdButton15.BorderSize = 2
        Me.HdButton15.CornerRadius = 20
        Me.HdButton15.FlatAppearance.BorderSize = 0
        Me.HdButton15.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton15.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton15.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton15.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton15.Location = New System.Drawing.Point(1338, 405)
        Me.HdButton15.Name = "HdButton15"
        Me.HdButton15.Size = New System.Drawing.Size(120, 42)
        Me.HdButton15.TabIndex = 62
        Me.HdButton15.Text = "一键加载"
        Me.HdButton15.TextOffsetX = 0
        Me.HdButton15.TextOffsetY = 0
        Me.HdButton15.UseVisualStyleBackColor = False
        '
        'HdButton16
        '
        Me.HdButton16.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton16.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton16.BorderPadding = 3
        Me.HdButton16.BorderSize = 2
        Me.HdButton16.CornerRadius = 20
        Me.HdButton16.FlatAppearance.BorderSize = 0
        Me.HdButton16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton16.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton16.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton16.Location = New System.Drawing.Point(1338, 454)
        Me.HdButton16.Name = "HdButton16"
        Me.HdButton16.Size = New System.Drawing.Size(120, 42)
        Me.HdButton16.TabIndex = 63
        Me.HdButton16.Text = "一键保存"
        Me.HdButton16.TextOffsetX = 0
        Me.HdButton16.TextOffsetY = 0
        Me.HdButton16.UseVisualStyleBackColor = False
        '
        'TextBox6
        '
        Me.TextBox6.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox6.Location = New System.Drawing.Point(1349, 535)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(100, 26)
        Me.TextBox6.TabIndex = 64
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Font = New System.Drawing.Font("黑体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox9.Location = New System.Drawing.Point(1210, 537)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(133, 24)
        Me.CheckBox9.TabIndex = 65
        Me.CheckBox9.Text = "统一深度："
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox13
        '
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox13.Location = New System.Drawing.Point(137, 544)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(163, 20)
        Me.CheckBox13.TabIndex = 67
        Me.CheckBox13.Text = "上下直通（直拼）"
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox14.Location = New System.Drawing.Point(12, 544)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(95, 20)
        Me.CheckBox14.TabIndex = 66
        Me.CheckBox14.Text = "角度拼接"
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AcceptButton = Me.HdButton13
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CancelButton = Me.HdButton14
        Me.ClientSize = New System.Drawing.Size(1494, 582)
        Me.Controls.Add(Me.CheckBox13)
        Me.Controls.Add(Me.CheckBox14)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.HdButton16)
        Me.Controls.Add(Me.HdButton15)
        Me.Controls.Add(Me.CheckBox12)
        Me.Controls.Add(Me.CheckBox11)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.HdButton14)
        Me.Controls.Add(Me.HdButton13)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximumSize = New System.Drawing.Size(1510, 621)
        Me.MinimumSize = New System.Drawing.Size(1510, 621)
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "外框参数"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents HdButton2 As HDButton
    Friend WithEvents HdButton1 As HDButton
    Friend WithEvents HdButton6 As HDButton
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents HdButton3 As HDButton
    Friend WithEvents HdButton4 As HDButton
    Friend WithEvents HdButton5 As HDButton
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents HdButton7 As HDButton
    Friend WithEvents HdButton8 As HDButton
    Friend WithEvents HdButton9 As HDButton
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents HdButton10 As HDButton
    Friend WithEvents HdButton11 As HDButton
    Friend WithEvents HdButton12 As HDButton
    Friend WithEvents CheckBox7 As CheckBox
    Friend WithEvents HdButton13 As HDButton
    Friend WithEvents HdButton14 As HDButton
    Friend WithEvents CheckBox12 As CheckBox
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents CheckBox15 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents CheckBox4 As CheckBox
    Friend WithEvents Label9 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents Label10 As Label
    Friend WithEvents HdButton15 As HDButton
    Friend WithEvents HdButton16 As HDButton
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox13 As CheckBox
    Friend WithEvents CheckBox14 As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
End Class
