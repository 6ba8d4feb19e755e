<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox21 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.HdButton19 = New CalbeTor.HDButton()
        Me.HdButton16 = New CalbeTor.HDButton()
        Me.HdButton26 = New CalbeTor.HDButton()
        Me.HdButton25 = New CalbeTor.HDButton()
        Me.HdButton22 = New CalbeTor.HDButton()
        Me.HdButton21 = New CalbeTor.HDButton()
        Me.HdButton20 = New CalbeTor.HDButton()
        Me.HdButton10 = New CalbeTor.HDButton()
        Me.HdButton23 = New CalbeTor.HDButton()
        Me.HdButton24 = New CalbeTor.HDButton()
        Me.HdButton18 = New CalbeTor.HDButton()
        Me.HdButton17 = New CalbeTor.HDButton()
        Me.HdButton12 = New CalbeTor.HDButton()
        Me.HdButton11 = New CalbeTor.HDButton()
        Me.HdButton15 = New CalbeTor.HDButton()
        Me.HdButton14 = New CalbeTor.HDButton()
        Me.HdButton13 = New CalbeTor.HDButton()
        Me.HdButton9 = New CalbeTor.HDButton()
        Me.HdButton8 = New CalbeTor.HDButton()
        Me.HdButton7 = New CalbeTor.HDButton()
        Me.HdButton6 = New CalbeTor.HDButton()
        Me.HdButton5 = New CalbeTor.HDButton()
        Me.HdButton4 = New CalbeTor.HDButton()
        Me.HdButton1 = New CalbeTor.HDButton()
        Me.HdButton3 = New CalbeTor.HDButton()
        Me.HdButton2 = New CalbeTor.HDButton()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(171, 326)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 26)
        Me.TextBox3.TabIndex = 27
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(67, 329)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "材料实厚："
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.MediumTurquoise
        Me.Label12.Location = New System.Drawing.Point(92, 87)
        Me.Label12.MaximumSize = New System.Drawing.Size(250, 16)
        Me.Label12.MinimumSize = New System.Drawing.Size(88, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 16)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "304材质刨槽全刨背面"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.MediumTurquoise
        Me.Label5.Location = New System.Drawing.Point(68, 54)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3)
        Me.Label5.MaximumSize = New System.Drawing.Size(250, 16)
        Me.Label5.MinimumSize = New System.Drawing.Size(88, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(224, 16)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "201材质正反刀位置刨槽正反刨"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Font = New System.Drawing.Font("楷体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox3.Location = New System.Drawing.Point(12, 12)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(68, 24)
        Me.CheckBox3.TabIndex = 40
        Me.CheckBox3.Text = "201#"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Font = New System.Drawing.Font("楷体", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox4.Location = New System.Drawing.Point(292, 12)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(68, 24)
        Me.CheckBox4.TabIndex = 39
        Me.CheckBox4.Text = "304#"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.HdButton5)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.HdButton4)
        Me.Panel1.Controls.Add(Me.HdButton1)
        Me.Panel1.Controls.Add(Me.HdButton3)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.HdButton2)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Location = New System.Drawing.Point(12, 118)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(337, 529)
        Me.Panel1.TabIndex = 45
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(129, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 21)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "模块一"
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(171, 377)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 26)
        Me.TextBox1.TabIndex = 46
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(67, 380)
        Me.Label1.MaximumSize = New System.Drawing.Size(120, 16)
        Me.Label1.MinimumSize = New System.Drawing.Size(120, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "刨槽余量："
        '
        'Button1
        '
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Location = New System.Drawing.Point(12, 667)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(78, 27)
        Me.Button1.TabIndex = 46
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Location = New System.Drawing.Point(271, 667)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(78, 27)
        Me.Button2.TabIndex = 47
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CheckBox8)
        Me.Panel2.Controls.Add(Me.CheckBox1)
        Me.Panel2.Controls.Add(Me.HdButton15)
        Me.Panel2.Controls.Add(Me.CheckBox7)
        Me.Panel2.Controls.Add(Me.TextBox6)
        Me.Panel2.Controls.Add(Me.HdButton14)
        Me.Panel2.Controls.Add(Me.CheckBox2)
        Me.Panel2.Controls.Add(Me.HdButton13)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.HdButton9)
        Me.Panel2.Controls.Add(Me.HdButton8)
        Me.Panel2.Controls.Add(Me.HdButton7)
        Me.Panel2.Controls.Add(Me.HdButton6)
        Me.Panel2.Controls.Add(Me.CheckBox6)
        Me.Panel2.Controls.Add(Me.TextBox5)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.TextBox4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Location = New System.Drawing.Point(369, 118)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(337, 529)
        Me.Panel2.TabIndex = 48
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox8.Location = New System.Drawing.Point(39, 244)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(187, 20)
        Me.CheckBox8.TabIndex = 84
        Me.CheckBox8.Text = "按材料厚度倍数变化："
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("黑体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(128, 114)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(96, 18)
        Me.CheckBox1.TabIndex = 57
        Me.CheckBox1.Text = "始终刨一半"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox7.Location = New System.Drawing.Point(39, 218)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox7.TabIndex = 83
        Me.CheckBox7.Text = "按中性层"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'TextBox6
        '
        Me.TextBox6.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox6.Location = New System.Drawing.Point(234, 238)
        Me.TextBox6.Margin = New System.Windows.Forms.Padding(5)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(66, 26)
        Me.TextBox6.TabIndex = 81
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(39, 192)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(187, 20)
        Me.CheckBox2.TabIndex = 38
        Me.CheckBox2.Text = "不刨槽----计算方法↓"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(129, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 21)
        Me.Label8.TabIndex = 52
        Me.Label8.Text = "模块二"
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Font = New System.Drawing.Font("黑体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox6.Location = New System.Drawing.Point(239, 48)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(54, 18)
        Me.CheckBox6.TabIndex = 39
        Me.CheckBox6.Text = "动态"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox5.Location = New System.Drawing.Point(124, 76)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(100, 26)
        Me.TextBox5.TabIndex = 34
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(52, 79)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "中性层："
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox4.Location = New System.Drawing.Point(124, 44)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 26)
        Me.TextBox4.TabIndex = 32
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(36, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "刨槽余量："
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.CheckBox5)
        Me.Panel3.Controls.Add(Me.HdButton12)
        Me.Panel3.Controls.Add(Me.TextBox11)
        Me.Panel3.Controls.Add(Me.Label13)
        Me.Panel3.Controls.Add(Me.TextBox21)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.TextBox15)
        Me.Panel3.Controls.Add(Me.Label15)
        Me.Panel3.Controls.Add(Me.TextBox14)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.TextBox13)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Controls.Add(Me.TextBox10)
        Me.Panel3.Controls.Add(Me.Label17)
        Me.Panel3.Controls.Add(Me.HdButton11)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Location = New System.Drawing.Point(726, 118)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(337, 529)
        Me.Panel3.TabIndex = 49
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox5.Location = New System.Drawing.Point(144, 315)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(75, 20)
        Me.CheckBox5.TabIndex = 68
        Me.CheckBox5.Text = "无背板"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'TextBox11
        '
        Me.TextBox11.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox11.Location = New System.Drawing.Point(182, 263)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(100, 26)
        Me.TextBox11.TabIndex = 65
        Me.TextBox11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(56, 266)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 21)
        Me.Label13.TabIndex = 66
        Me.Label13.Text = "纵板内退："
        '
        'TextBox21
        '
        Me.TextBox21.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox21.Location = New System.Drawing.Point(182, 231)
        Me.TextBox21.Name = "TextBox21"
        Me.TextBox21.Size = New System.Drawing.Size(100, 26)
        Me.TextBox21.TabIndex = 63
        Me.TextBox21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(56, 234)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(120, 21)
        Me.Label21.TabIndex = 64
        Me.Label21.Text = "纵板深度："
        '
        'TextBox15
        '
        Me.TextBox15.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox15.Location = New System.Drawing.Point(182, 185)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(100, 26)
        Me.TextBox15.TabIndex = 61
        Me.TextBox15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(56, 188)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 21)
        Me.Label15.TabIndex = 62
        Me.Label15.Text = "横板内退："
        '
        'TextBox14
        '
        Me.TextBox14.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox14.Location = New System.Drawing.Point(182, 153)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(100, 26)
        Me.TextBox14.TabIndex = 59
        Me.TextBox14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(56, 156)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 21)
        Me.Label14.TabIndex = 60
        Me.Label14.Text = "横板深度："
        '
        'TextBox13
        '
        Me.TextBox13.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox13.Location = New System.Drawing.Point(182, 99)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(100, 26)
        Me.TextBox13.TabIndex = 57
        Me.TextBox13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(56, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 21)
        Me.Label16.TabIndex = 58
        Me.Label16.Text = "背板厚度："
        '
        'TextBox10
        '
        Me.TextBox10.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox10.Location = New System.Drawing.Point(182, 67)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(100, 26)
        Me.TextBox10.TabIndex = 55
        Me.TextBox10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(56, 68)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 21)
        Me.Label17.TabIndex = 56
        Me.Label17.Text = "外框深度："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(129, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 21)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "模块三"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.HdButton23)
        Me.Panel4.Controls.Add(Me.CheckBox11)
        Me.Panel4.Controls.Add(Me.CheckBox10)
        Me.Panel4.Controls.Add(Me.CheckBox9)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.HdButton24)
        Me.Panel4.Controls.Add(Me.ComboBox1)
        Me.Panel4.Controls.Add(Me.Label19)
        Me.Panel4.Controls.Add(Me.HdButton18)
        Me.Panel4.Controls.Add(Me.HdButton17)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Location = New System.Drawing.Point(1083, 118)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(337, 529)
        Me.Panel4.TabIndex = 50
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox11.Location = New System.Drawing.Point(223, 374)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox11.TabIndex = 78
        Me.CheckBox11.Text = "自填表格"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox10.Location = New System.Drawing.Point(125, 374)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox10.TabIndex = 77
        Me.CheckBox10.Text = "外部表格"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox9.Location = New System.Drawing.Point(24, 374)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(91, 20)
        Me.CheckBox9.TabIndex = 76
        Me.CheckBox9.Text = "接入表格"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.PeachPuff
        Me.Panel7.Location = New System.Drawing.Point(24, 218)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(290, 130)
        Me.Panel7.TabIndex = 75
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(125, 120)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(185, 24)
        Me.ComboBox1.TabIndex = 73
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(31, 123)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(88, 16)
        Me.Label19.TabIndex = 72
        Me.Label19.Text = "当前模版："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(129, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(79, 21)
        Me.Label10.TabIndex = 54
        Me.Label10.Text = "模块四"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.HdButton26)
        Me.Panel5.Controls.Add(Me.HdButton25)
        Me.Panel5.Controls.Add(Me.HdButton22)
        Me.Panel5.Controls.Add(Me.HdButton21)
        Me.Panel5.Controls.Add(Me.HdButton20)
        Me.Panel5.Controls.Add(Me.Label11)
        Me.Panel5.Location = New System.Drawing.Point(1440, 118)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(337, 529)
        Me.Panel5.TabIndex = 55
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(112, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(102, 21)
        Me.Label11.TabIndex = 54
        Me.Label11.Text = "辅助模块"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(87, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 16)
        Me.Label7.TabIndex = 69
        Me.Label7.Text = "当前版本号：0.0.0.0"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Info
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Enabled = False
        Me.TextBox2.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(40, 238)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(262, 267)
        Me.TextBox2.TabIndex = 72
        Me.TextBox2.Text = "非常感谢您选择并使用我们的插件！您的信任与支持是我们前进的最大动力。                                        在您使用插件高效创作的同时，我们想温馨提醒您：请务必在使用后仔细检查最终生成的设计图纸/文件细节。插件虽力求精准，但参数的细微设置差异可能导致生成结果与您的具体预期不完全一致。仔细核对有助于确保成果完美契合您的需求"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.TextBox2)
        Me.Panel6.Controls.Add(Me.Label18)
        Me.Panel6.Controls.Add(Me.HdButton19)
        Me.Panel6.Controls.Add(Me.Label7)
        Me.Panel6.Controls.Add(Me.HdButton16)
        Me.Panel6.Location = New System.Drawing.Point(1797, 118)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(10)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(337, 529)
        Me.Panel6.TabIndex = 56
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("黑体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(112, 10)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(102, 21)
        Me.Label18.TabIndex = 54
        Me.Label18.Text = "红豆速拆"
        '
        'HdButton19
        '
        Me.HdButton19.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton19.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton19.BorderPadding = 3
        Me.HdButton19.BorderSize = 2
        Me.HdButton19.CornerRadius = 20
        Me.HdButton19.FlatAppearance.BorderSize = 0
        Me.HdButton19.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton19.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton19.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton19.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton19.Location = New System.Drawing.Point(27, 154)
        Me.HdButton19.Name = "HdButton19"
        Me.HdButton19.Size = New System.Drawing.Size(290, 42)
        Me.HdButton19.TabIndex = 70
        Me.HdButton19.Text = "查看快捷指令"
        Me.HdButton19.TextOffsetX = 0
        Me.HdButton19.TextOffsetY = 0
        Me.HdButton19.UseVisualStyleBackColor = False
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
        Me.HdButton16.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton16.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton16.Location = New System.Drawing.Point(27, 97)
        Me.HdButton16.Name = "HdButton16"
        Me.HdButton16.Size = New System.Drawing.Size(290, 42)
        Me.HdButton16.TabIndex = 68
        Me.HdButton16.Text = "重置参数设置"
        Me.HdButton16.TextOffsetX = 0
        Me.HdButton16.TextOffsetY = 0
        Me.HdButton16.UseVisualStyleBackColor = False
        '
        'HdButton26
        '
        Me.HdButton26.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton26.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton26.BorderPadding = 3
        Me.HdButton26.BorderSize = 2
        Me.HdButton26.CornerRadius = 20
        Me.HdButton26.FlatAppearance.BorderSize = 0
        Me.HdButton26.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton26.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton26.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton26.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton26.Location = New System.Drawing.Point(186, 99)
        Me.HdButton26.Name = "HdButton26"
        Me.HdButton26.Size = New System.Drawing.Size(130, 37)
        Me.HdButton26.TabIndex = 74
        Me.HdButton26.Text = "微连断线"
        Me.HdButton26.TextOffsetX = 0
        Me.HdButton26.TextOffsetY = 0
        Me.HdButton26.UseVisualStyleBackColor = False
        '
        'HdButton25
        '
        Me.HdButton25.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton25.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton25.BorderPadding = 3
        Me.HdButton25.BorderSize = 2
        Me.HdButton25.CornerRadius = 20
        Me.HdButton25.FlatAppearance.BorderSize = 0
        Me.HdButton25.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton25.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton25.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton25.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton25.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton25.Location = New System.Drawing.Point(186, 56)
        Me.HdButton25.Name = "HdButton25"
        Me.HdButton25.Size = New System.Drawing.Size(130, 37)
        Me.HdButton25.TabIndex = 73
        Me.HdButton25.Text = "均分圆孔"
        Me.HdButton25.TextOffsetX = 0
        Me.HdButton25.TextOffsetY = 0
        Me.HdButton25.UseVisualStyleBackColor = False
        '
        'HdButton22
        '
        Me.HdButton22.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton22.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton22.BorderPadding = 3
        Me.HdButton22.BorderSize = 2
        Me.HdButton22.CornerRadius = 20
        Me.HdButton22.FlatAppearance.BorderSize = 0
        Me.HdButton22.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton22.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton22.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton22.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton22.Location = New System.Drawing.Point(24, 142)
        Me.HdButton22.Name = "HdButton22"
        Me.HdButton22.Size = New System.Drawing.Size(130, 37)
        Me.HdButton22.TabIndex = 72
        Me.HdButton22.Text = "刨槽线标注"
        Me.HdButton22.TextOffsetX = 0
        Me.HdButton22.TextOffsetY = 0
        Me.HdButton22.UseVisualStyleBackColor = False
        '
        'HdButton21
        '
        Me.HdButton21.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton21.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton21.BorderPadding = 3
        Me.HdButton21.BorderSize = 2
        Me.HdButton21.CornerRadius = 20
        Me.HdButton21.FlatAppearance.BorderSize = 0
        Me.HdButton21.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton21.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton21.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton21.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton21.Location = New System.Drawing.Point(24, 99)
        Me.HdButton21.Name = "HdButton21"
        Me.HdButton21.Size = New System.Drawing.Size(130, 37)
        Me.HdButton21.TabIndex = 71
        Me.HdButton21.Text = "批量表格导出"
        Me.HdButton21.TextOffsetX = 0
        Me.HdButton21.TextOffsetY = 0
        Me.HdButton21.UseVisualStyleBackColor = False
        '
        'HdButton20
        '
        Me.HdButton20.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton20.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton20.BorderPadding = 3
        Me.HdButton20.BorderSize = 2
        Me.HdButton20.CornerRadius = 20
        Me.HdButton20.FlatAppearance.BorderSize = 0
        Me.HdButton20.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton20.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton20.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton20.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton20.Location = New System.Drawing.Point(24, 56)
        Me.HdButton20.Name = "HdButton20"
        Me.HdButton20.Size = New System.Drawing.Size(130, 37)
        Me.HdButton20.TabIndex = 70
        Me.HdButton20.Text = "参数文字导出"
        Me.HdButton20.TextOffsetX = 0
        Me.HdButton20.TextOffsetY = 0
        Me.HdButton20.UseVisualStyleBackColor = False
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
        Me.HdButton10.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton10.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton10.Location = New System.Drawing.Point(114, 660)
        Me.HdButton10.Name = "HdButton10"
        Me.HdButton10.Size = New System.Drawing.Size(129, 35)
        Me.HdButton10.TabIndex = 51
        Me.HdButton10.Text = "出图设置"
        Me.HdButton10.TextOffsetX = 0
        Me.HdButton10.TextOffsetY = 0
        Me.HdButton10.UseVisualStyleBackColor = False
        '
        'HdButton23
        '
        Me.HdButton23.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton23.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton23.BorderPadding = 3
        Me.HdButton23.BorderSize = 2
        Me.HdButton23.CornerRadius = 20
        Me.HdButton23.FlatAppearance.BorderSize = 0
        Me.HdButton23.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton23.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton23.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton23.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton23.Location = New System.Drawing.Point(106, 400)
        Me.HdButton23.Name = "HdButton23"
        Me.HdButton23.Size = New System.Drawing.Size(130, 36)
        Me.HdButton23.TabIndex = 79
        Me.HdButton23.Text = "表格设置"
        Me.HdButton23.TextOffsetX = 0
        Me.HdButton23.TextOffsetY = 0
        Me.HdButton23.UseVisualStyleBackColor = False
        '
        'HdButton24
        '
        Me.HdButton24.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton24.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton24.BorderPadding = 3
        Me.HdButton24.BorderSize = 2
        Me.HdButton24.CornerRadius = 20
        Me.HdButton24.FlatAppearance.BorderSize = 0
        Me.HdButton24.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton24.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton24.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton24.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton24.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton24.Location = New System.Drawing.Point(106, 159)
        Me.HdButton24.Name = "HdButton24"
        Me.HdButton24.Size = New System.Drawing.Size(130, 37)
        Me.HdButton24.TabIndex = 74
        Me.HdButton24.Text = "模版预览"
        Me.HdButton24.TextOffsetX = 0
        Me.HdButton24.TextOffsetY = 0
        Me.HdButton24.UseVisualStyleBackColor = False
        '
        'HdButton18
        '
        Me.HdButton18.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton18.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton18.BorderPadding = 3
        Me.HdButton18.BorderSize = 2
        Me.HdButton18.CornerRadius = 20
        Me.HdButton18.FlatAppearance.BorderSize = 0
        Me.HdButton18.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton18.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton18.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton18.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton18.Location = New System.Drawing.Point(24, 454)
        Me.HdButton18.Name = "HdButton18"
        Me.HdButton18.Size = New System.Drawing.Size(290, 42)
        Me.HdButton18.TabIndex = 70
        Me.HdButton18.Text = "出图 "
        Me.HdButton18.TextOffsetX = 0
        Me.HdButton18.TextOffsetY = 0
        Me.HdButton18.UseVisualStyleBackColor = False
        '
        'HdButton17
        '
        Me.HdButton17.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton17.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton17.BorderPadding = 3
        Me.HdButton17.BorderSize = 2
        Me.HdButton17.CornerRadius = 20
        Me.HdButton17.FlatAppearance.BorderSize = 0
        Me.HdButton17.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton17.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton17.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton17.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton17.Location = New System.Drawing.Point(24, 56)
        Me.HdButton17.Name = "HdButton17"
        Me.HdButton17.Size = New System.Drawing.Size(290, 42)
        Me.HdButton17.TabIndex = 69
        Me.HdButton17.Text = "模版管理"
        Me.HdButton17.TextOffsetX = 0
        Me.HdButton17.TextOffsetY = 0
        Me.HdButton17.UseVisualStyleBackColor = False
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
        Me.HdButton12.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton12.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton12.Location = New System.Drawing.Point(26, 454)
        Me.HdButton12.Name = "HdButton12"
        Me.HdButton12.Size = New System.Drawing.Size(290, 42)
        Me.HdButton12.TabIndex = 67
        Me.HdButton12.Text = "开始拆图"
        Me.HdButton12.TextOffsetX = 0
        Me.HdButton12.TextOffsetY = 0
        Me.HdButton12.UseVisualStyleBackColor = False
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
        Me.HdButton11.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton11.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton11.Location = New System.Drawing.Point(26, 374)
        Me.HdButton11.Name = "HdButton11"
        Me.HdButton11.Size = New System.Drawing.Size(290, 42)
        Me.HdButton11.TabIndex = 54
        Me.HdButton11.Text = "设置"
        Me.HdButton11.TextOffsetX = 0
        Me.HdButton11.TextOffsetY = 0
        Me.HdButton11.UseVisualStyleBackColor = False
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
        Me.HdButton15.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton15.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton15.Location = New System.Drawing.Point(256, 470)
        Me.HdButton15.Name = "HdButton15"
        Me.HdButton15.Size = New System.Drawing.Size(65, 42)
        Me.HdButton15.TabIndex = 55
        Me.HdButton15.Text = "设置"
        Me.HdButton15.TextOffsetX = 0
        Me.HdButton15.TextOffsetY = 0
        Me.HdButton15.UseVisualStyleBackColor = False
        '
        'HdButton14
        '
        Me.HdButton14.BackColor = System.Drawing.Color.SandyBrown
        Me.HdButton14.BorderColor = System.Drawing.Color.Firebrick
        Me.HdButton14.BorderPadding = 3
        Me.HdButton14.BorderSize = 2
        Me.HdButton14.CornerRadius = 20
        Me.HdButton14.FlatAppearance.BorderSize = 0
        Me.HdButton14.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.HdButton14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HdButton14.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton14.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton14.Location = New System.Drawing.Point(256, 422)
        Me.HdButton14.Name = "HdButton14"
        Me.HdButton14.Size = New System.Drawing.Size(65, 42)
        Me.HdButton14.TabIndex = 54
        Me.HdButton14.Text = "盒子"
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
        Me.HdButton13.Location = New System.Drawing.Point(256, 374)
        Me.HdButton13.Name = "HdButton13"
        Me.HdButton13.Size = New System.Drawing.Size(65, 42)
        Me.HdButton13.TabIndex = 53
        Me.HdButton13.Text = "设置"
        Me.HdButton13.TextOffsetX = 0
        Me.HdButton13.TextOffsetY = 0
        Me.HdButton13.UseVisualStyleBackColor = False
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
        Me.HdButton9.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton9.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton9.Location = New System.Drawing.Point(21, 470)
        Me.HdButton9.Name = "HdButton9"
        Me.HdButton9.Size = New System.Drawing.Size(222, 42)
        Me.HdButton9.TabIndex = 51
        Me.HdButton9.Text = "路径扫掠"
        Me.HdButton9.TextOffsetX = 0
        Me.HdButton9.TextOffsetY = 0
        Me.HdButton9.UseVisualStyleBackColor = False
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
        Me.HdButton8.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton8.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton8.Location = New System.Drawing.Point(21, 422)
        Me.HdButton8.Name = "HdButton8"
        Me.HdButton8.Size = New System.Drawing.Size(222, 42)
        Me.HdButton8.TabIndex = 50
        Me.HdButton8.Text = "双截面展开"
        Me.HdButton8.TextOffsetX = 0
        Me.HdButton8.TextOffsetY = 0
        Me.HdButton8.UseVisualStyleBackColor = False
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
        Me.HdButton7.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton7.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton7.Location = New System.Drawing.Point(21, 374)
        Me.HdButton7.Name = "HdButton7"
        Me.HdButton7.Size = New System.Drawing.Size(222, 42)
        Me.HdButton7.TabIndex = 49
        Me.HdButton7.Text = "截面展开"
        Me.HdButton7.TextOffsetX = 0
        Me.HdButton7.TextOffsetY = 0
        Me.HdButton7.UseVisualStyleBackColor = False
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
        Me.HdButton6.Location = New System.Drawing.Point(21, 315)
        Me.HdButton6.Name = "HdButton6"
        Me.HdButton6.Size = New System.Drawing.Size(300, 42)
        Me.HdButton6.TabIndex = 46
        Me.HdButton6.Text = "设置"
        Me.HdButton6.TextOffsetX = 0
        Me.HdButton6.TextOffsetY = 0
        Me.HdButton6.UseVisualStyleBackColor = False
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
        Me.HdButton5.Location = New System.Drawing.Point(92, 454)
        Me.HdButton5.Name = "HdButton5"
        Me.HdButton5.Size = New System.Drawing.Size(162, 42)
        Me.HdButton5.TabIndex = 48
        Me.HdButton5.Text = "开始拆图"
        Me.HdButton5.TextOffsetX = 0
        Me.HdButton5.TextOffsetY = 0
        Me.HdButton5.UseVisualStyleBackColor = False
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
        Me.HdButton4.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton4.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton4.Location = New System.Drawing.Point(33, 238)
        Me.HdButton4.Name = "HdButton4"
        Me.HdButton4.Size = New System.Drawing.Size(265, 42)
        Me.HdButton4.TabIndex = 45
        Me.HdButton4.Text = "层板参数设置"
        Me.HdButton4.TextOffsetX = 0
        Me.HdButton4.TextOffsetY = 0
        Me.HdButton4.UseVisualStyleBackColor = False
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
        Me.HdButton1.Location = New System.Drawing.Point(33, 56)
        Me.HdButton1.Name = "HdButton1"
        Me.HdButton1.Size = New System.Drawing.Size(265, 42)
        Me.HdButton1.TabIndex = 0
        Me.HdButton1.Text = "卡扣设置"
        Me.HdButton1.TextOffsetX = 0
        Me.HdButton1.TextOffsetY = 0
        Me.HdButton1.UseVisualStyleBackColor = False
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
        Me.HdButton3.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton3.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton3.Location = New System.Drawing.Point(33, 179)
        Me.HdButton3.Name = "HdButton3"
        Me.HdButton3.Size = New System.Drawing.Size(265, 42)
        Me.HdButton3.TabIndex = 44
        Me.HdButton3.Text = "外框参数设置"
        Me.HdButton3.TextOffsetX = 0
        Me.HdButton3.TextOffsetY = 0
        Me.HdButton3.UseVisualStyleBackColor = False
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
        Me.HdButton2.Font = New System.Drawing.Font("黑体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.HdButton2.HoverBackColor = System.Drawing.Color.Salmon
        Me.HdButton2.Location = New System.Drawing.Point(33, 121)
        Me.HdButton2.Name = "HdButton2"
        Me.HdButton2.Size = New System.Drawing.Size(265, 42)
        Me.HdButton2.TabIndex = 43
        Me.HdButton2.Text = "设置"
        Me.HdButton2.TextOffsetX = 0
        Me.HdButton2.TextOffsetY = 0
        Me.HdButton2.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(359, 704)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.HdButton10)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox4)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(375, 743)
        Me.MinimumSize = New System.Drawing.Size(375, 743)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "红豆速拆V3.0"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HdButton1 As CalbeTor.HDButton
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButton2 As CalbeTor.HDButton
    Friend WithEvents HdButton3 As CalbeTor.HDButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HdButton5 As CalbeTor.HDButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HdButton4 As CalbeTor.HDButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents HdButton9 As CalbeTor.HDButton
    Friend WithEvents HdButton8 As CalbeTor.HDButton
    Friend WithEvents HdButton7 As CalbeTor.HDButton
    Friend WithEvents HdButton6 As CalbeTor.HDButton
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents HdButton12 As CalbeTor.HDButton
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents HdButton11 As CalbeTor.HDButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents HdButton10 As CalbeTor.HDButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents HdButton15 As CalbeTor.HDButton
    Friend WithEvents HdButton14 As CalbeTor.HDButton
    Friend WithEvents HdButton13 As CalbeTor.HDButton
    Friend WithEvents HdButton16 As CalbeTor.HDButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButton18 As CalbeTor.HDButton
    Friend WithEvents HdButton17 As CalbeTor.HDButton
    Friend WithEvents HdButton19 As CalbeTor.HDButton
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents HdButton22 As CalbeTor.HDButton
    Friend WithEvents HdButton21 As CalbeTor.HDButton
    Friend WithEvents HdButton20 As CalbeTor.HDButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents HdButton24 As CalbeTor.HDButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents HdButton23 As CalbeTor.HDButton
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents HdButton25 As CalbeTor.HDButton
    Friend WithEvents HdButton26 As CalbeTor.HDButton

End Class
