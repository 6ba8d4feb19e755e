' Acts as the home window of an AutoCAD add-in. It loads stored values into its controls, writes
' each edit straight back, moves between six pages with a timer-driven slide, builds a
' per-template parameter page, and opens other forms or queues AutoCAD commands. All stored values
' go through GETvalue and save on the shared sett object, which address /Setting/Home paths. The
' stored "Pal" value (1 to 6) names the current page: leftm and rightm change it before a slide
' starts, and Updatelocation reads it to lay the panels out. Command buttons close this form, call
' mD8.FindD8, focus the active drawing and queue a command string.
Imports System.IO
Imports System.Reflection

Public Class Form1
    Public m_devicenotify As DeviceNotify
    ''' <summary>
    ''' Passed to every FindD8 call along with the fixed identifier string.
    ''' </summary>
    Private KeyPath As String
    Private mD8 As New SoftKey.D8
    ''' <summary>
    ''' Each formNInstance field caches one child window. Its button brings that window forward
    ''' while it is open and not disposed, and creates a new one otherwise.
    ''' </summary>
    Public form2Instance As Form2 = Nothing
    Public form3Instance As Form3 = Nothing
    Public form4Instance As Form4 = Nothing
    Public form5Instance As Form5 = Nothing
    Public form6Instance As Form6 = Nothing
    Public form13Instance As Form13 = Nothing
    Public form15Instance As Form15 = Nothing
    Public form16Instance As Form16 = Nothing
    Public form18Instance As Form18 = Nothing
    Public form19Instance As Form19 = Nothing
    Public form20Instance As Form20 = Nothing
    Public form21Instance As Form21 = Nothing
    Public form22Instance As Form22 = Nothing
    Public form24Instance As Form24 = Nothing
    Public form26Instance As Form26 = Nothing
    ''' <summary>
    ''' Shared Setting instance behind GETvalue and save. Every control on this form reads and
    ''' writes through it.
    ''' </summary>
    Public sett As New Setting
    ''' <summary>
    ''' Each tick moves MovingPanel 15 px toward targetX. At a 10 ms interval, a 600 px slide needs
    ''' 40 ticks.
    ''' </summary>
    Private WithEvents moveTimer As New System.Windows.Forms.Timer With {.Interval = 10} ' 设置定时器间隔
    ''' <summary>
    ''' The panel being slid. When it is Nothing, the next tick only stops the timer.
    ''' </summary>
    Private MovingPanel As Panel = Nothing
    ''' <summary>
    ''' The Left value MovingPanel should reach: 12 for the visible slot, or Size.Width + 50 for
    ''' off-screen.
    ''' </summary>
    Private targetX As Integer

    ''' <summary>
    ''' Walks the control tree and attaches Control_MouseClick to each control, so a click on any
    ''' part of the form reaches that handler.
    ''' </summary>
    Private Sub AddClickHandler(parentControl As Control)
        ' 1. 获取系统 DPI 信息 (可选，用于计算缩放)
        Dim g As Graphics = Me.CreateGraphics() ' 获取当前窗体的 Graphics 对象
        Dim scaleX As Single = g.DpiX / 96     ' 水平缩放比例
        Dim scaleY As Single = g.DpiY / 96     ' 垂直缩放比例
        g.Dispose()

        ' 2. 遍历控件集合
        For Each ctrl As Control In parentControl.Controls
            ' 3. (核心) 为当前控件添加 MouseClick 事件处理程序
            ' AddHandler: 关键字，用于将事件处理程序动态绑定到对象的事件上
            ' ctrl: 当前控件对象
            ' MouseClick: 要绑定的事件名称
            ' AddressOf Control_MouseClick: 指向实际执行操作的方法 (Control_MouseClick)
            AddHandler parentControl.MouseClick, AddressOf Control_MouseClick
            AddHandler ctrl.MouseClick, AddressOf Control_MouseClick

            ' 5. (可选，用于处理嵌套控件) 如果当前控件有子控件
            If ctrl.HasChildren Then
                ' Recursion reaches controls inside panels and other containers at any depth.
                AddClickHandler(ctrl)
            End If
        Next
    End Sub

    ' 4. (实际操作) 定义控件被点击时要执行的代码
    ' sender: 触发事件的控件对象 (可以是 Button, Label 等)
    ' e: 包含事件数据的参数 (可选，用于获取点击的鼠标按钮、位置等)
    Private Sub Control_MouseClick(sender As Object, e As MouseEventArgs)
        ' Any click on the form or one of its children drops TopMost, so the form stops staying
        ' above other windows.
        Me.TopMost = False
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Handlers go on before anything else, so every control that exists at load time is
        ' covered.
        AddClickHandler(Me)

        ' Forms are collected first and closed afterwards, because closing one removes it from
        ' Application.OpenForms, which a For Each over that collection cannot tolerate.
        Dim formsToClose As New List(Of Form)
        For Each openForm As Form In Application.OpenForms
            If openForm IsNot Me Then
                formsToClose.Add(openForm)
            End If
        Next
        For Each formToClose As Form In formsToClose
            formToClose.Close()
        Next
        ' GETvalue("Thickness", "1") reads /Setting/Home/Module1/@Thickness. Setting each Text
        ' raises that box's TextChanged handler, which saves the same value back.
        TextBox3.Text = GETvalue("Thickness", "1")
        TextBox1.Text = GETvalue("RMthickness", "1")
        TextBox4.Text = GETvalue("RMthickness", "2")
        TextBox5.Text = GETvalue("K", "2")
        TextBox6.Text = GETvalue("Multiple", "2")
        TextBox10.Text = GETvalue("Fdepth", "3")
        TextBox13.Text = GETvalue("Bthickness", "3")
        TextBox14.Text = GETvalue("Hdepth", "3")
        TextBox15.Text = GETvalue("Hea", "3")
        TextBox21.Text = GETvalue("Tdepth", "3")
        TextBox11.Text = GETvalue("Tea", "3")
        ' Flags are stored as "1" or "0". Any other value, including an empty one, leaves the box
        ' unchecked.
        If GETvalue("RMdmc", "2") = "1" Then
            CheckBox6.Checked = True
        Else
            CheckBox6.Checked = False
        End If
        If GETvalue("NOpc", "2") = "1" Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If
        If GETvalue("Half", "2") = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        If GETvalue("Nob", "3") = "1" Then
            CheckBox5.Checked = True
        Else
            CheckBox5.Checked = False
        End If
        If GETvalue("Usetable", "4") = "1" Then
            CheckBox9.Checked = True
        Else
            CheckBox9.Checked = False
        End If
        ' Only "201" or "304" ticks a box. Ticking one runs its handler, which unticks the other
        ' and saves the choice again.
        Select Case GETvalue("Material", "")
            Case "201"
                CheckBox3.Checked = True
            Case "304"
                CheckBox4.Checked = True
        End Select
        ' As with Material, a stored value other than "1" or "2" leaves both boxes unticked.
        Select Case GETvalue("KandTH", "2")
            Case "1"
                CheckBox7.Checked = True
            Case "2"
                CheckBox8.Checked = True
        End Select
        ' This is the same enable rule as in CheckBox2_CheckedChanged. It is repeated because that
        ' handler does not run when the stored flag already matches the box's state.
        If CheckBox2.Checked Then
            CheckBox7.Enabled = True '中性层
            CheckBox8.Enabled = True
            TextBox6.Enabled = True '倍数改变
        Else
            CheckBox7.Enabled = False '中性层
            CheckBox8.Enabled = False
            TextBox6.Enabled = False '倍数改变
        End If
        Select Case GETvalue("Table", "4")
            Case "1"
                CheckBox10.Checked = True
            Case "2"
                CheckBox11.Checked = True
        End Select
        ' The version text is built by getvesion from the file versions of the listed DLLs.
        Label7.Text = "当前版本号：" + getvesion()
        ' Places the six panels for the stored page before the form is shown.
        Updatelocation()
        TextBox14.Visible = False
        TextBox21.Visible = False
        ' These assignments raise TextChanged, so each load saves Hdepth and Tdepth equal to
        ' Fdepth, and saves Hea and Tea as "0".
        TextBox14.Text = TextBox10.Text
        TextBox21.Text = TextBox10.Text
        TextBox15.Visible = False
        TextBox11.Visible = False
        TextBox15.Text = "0"
        TextBox11.Text = "0"
        Label14.Visible = False
        Label15.Visible = False
        Label21.Visible = False
        Label13.Visible = False
        Label17.Text = "柜体深度："
        TextBox2.Text = "  非常感谢您选择并使用红豆速拆！您的信任与支持是我们前进的最大动力。在您使用插件拆图的同时，我们温馨提醒您：请务必在使用后仔细检查最终生成的图纸。 红豆速拆虽力求精准，但参数的设置差异可能导致生成结果与您的具体预期不完全一致。 仔细核对有助于确保成果完美契合您的需求，红豆速拆将持续优化与更新迭代。我们会积极聆听您的反馈，不断打磨产品性能、拓展功能边界、提升用户体验。"
        ' Fills ComboBox1 with template names and builds the Panel7 parameter page.
        UpdateCOM(ComboBox1)
        ' This is the CheckBox9 enable rule, set directly for the same reason as CheckBox2 above.
        If CheckBox9.Checked Then
            CheckBox10.Enabled = True
            CheckBox11.Enabled = True
        Else
            CheckBox10.Enabled = False
            CheckBox11.Enabled = False
        End If
        '导入设置
        Dim us As New hdstart
        ' Applies hdstart's font smoothing, window icon and the arrow images on Button1 and
        ' Button2.
        us.SetSmoothFontForControls(Me)
        Me.Icon = us.GETicon()
        Button1.BackgroundImage = us.GETBitmap("left.jpg")
        Button2.BackgroundImage = us.GETBitmap("right.jpg")

    End Sub

    ''' <summary>
    ''' Adds every name returned by Setting.GetFile to the combo box. The parameter page is built
    ''' only when at least one name exists; with none, ComboBox1 has no selection and Panel7 stays
    ''' empty.
    ''' </summary>
    Private Sub UpdateCOM(CB As ComboBox)
        Dim s As New Setting
        Dim fileNames As List(Of String) = s.GetFile()
        If fileNames.Count > 0 Then
            For Each FN As String In fileNames
                CB.Items.Add(FN)
            Next
            UpdateFour()
        End If
        ' The deletes run whether or not any templates were found. File.Delete raises nothing for
        ' a missing file, but does throw when the Buckle\Buckle2 folder itself is absent.
        Dim baseDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim ystddwg = baseDirectory + "\Buckle\Buckle2\HDdata.xml"
        Dim ystdxml = baseDirectory + "\Buckle\Buckle2\HDdata.dwg"
        File.Delete(Path.Combine(ystddwg))
        File.Delete(Path.Combine(ystdxml))
    End Sub


    ''' <summary>
    ''' Rebuilds Panel7 as one label and one textbox for each parameter name of the selected
    ''' template.
    ''' </summary>
    Private Sub UpdateFour()
        Dim s As New Setting
        Panel7.AutoScroll = True
        ' The stored string converts implicitly to Integer, so an empty or non-numeric value
        ' throws here. A stored index past the end is clamped: 5 with three items selects index 2.
        Dim index As Integer = GETvalue("ComboBox1", "4")
        If ComboBox1.Items.Count > 0 Then
            If index > ComboBox1.Items.Count - 1 Then
                ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1
            Else
                ComboBox1.SelectedIndex = index
            End If
            ' Setting SelectedIndex above raises ComboBox1_SelectedIndexChanged when the index
            ' changes. That handler clears Panel7 and calls this method again before the loop
            ' below runs, so the page is cleared once more before it is built.
            Panel7.Controls.Clear()
            ' The selected template name is the key for both GetPatname and GETpat.
            Dim value As String = ComboBox1.Items(ComboBox1.SelectedIndex)
            Dim pcnList As List(Of String) = s.GetPatname(value)

            ' 循环创建控件
            Dim labelLocation As New Point(10, 30) ' 起始位置
            Dim textBoxList As New List(Of TextBox)

            For i As Integer = 0 To pcnList.Count - 1

                ' 创建 Label
                Dim labels As New System.Windows.Forms.Label()
                labels.Text = pcnList(i) + ":"
                labels.Size = New Size(120, 18)
                labels.Location = labelLocation
                labels.Font = New Font("黑体", 14.25F, FontStyle.Regular, GraphicsUnit.Point)
                Panel7.Controls.Add(labels)
                ' 创建 TextBox
                Dim valueBox As New TextBox()
                ' TextBox_Changed turns this Name into the attribute path, so it must stay equal
                ' to the parameter name.
                valueBox.Name = pcnList(i)
                ' Text is filled before the TextChanged handler is attached, so loading the value
                ' writes nothing back.
                valueBox.Text = s.GETpat(value, "/Base/Patname/@" + pcnList(i))
                valueBox.Size = New Size(120, 15)
                valueBox.Location = New Point(140, labelLocation.Y - 5)
                valueBox.Font = New Font("黑体", 12.0F, FontStyle.Regular, GraphicsUnit.Point)
                Panel7.Controls.Add(valueBox)

                ' 为 TextBox 添加文本更改事件
                AddHandler valueBox.TextChanged, AddressOf TextBox_Changed

                textBoxList.Add(valueBox)

                ' 更新 Label 的位置
                labelLocation = New Point(labelLocation.X, labelLocation.Y + 35)
            Next
            ' A template change rebuilds the labels after Load's SetSmoothFontForControls, so they get it here.
            Call New hdstart().SetSmoothFontForControls(Panel7)

        End If
    End Sub
    ''' <summary>
    ''' Saves on every change into the selected template at /Base/Patname/@&lt;box name&gt;. These
    ''' boxes exist only while ComboBox1 has a selection, so the index lookup has a valid item.
    ''' </summary>
    Private Sub TextBox_Changed(sender As Object, e As EventArgs)
        Dim changedTextBox As TextBox = DirectCast(sender, TextBox)
        Dim value As String = ComboBox1.Items(ComboBox1.SelectedIndex)
        Dim s As New Setting
        s.savepat(value, "/Base/Patname/@" + changedTextBox.Name, changedTextBox.Text)
    End Sub
    Private Function getvesion() As String

        Dim myDllFiles As String() = GetALLdllv()
        Dim x As Double = 0.0
        Dim xx As Double = 0.0

        For Each dllPath As String In myDllFiles
            Dim version As String = GetDllVersion(dllPath)
            x += Integer.Parse(version.Split("."c)(1))
            xx += Integer.Parse(version.Split("."c)(2))
        Next
        Return "3." + CType(x, String) + "." + CType(xx, String) + ".0"
    End Function

    ''' <summary>
    ''' Returns 11 fixed DLL paths in the folder of the executing assembly. getvesion only sums over
    ''' them, so their order does not affect the result.
    ''' </summary>
    Public Function GetALLdllv() As String()
        Dim baseDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        Return New String() {
            Path.Combine(baseDirectory, "CalbeTor.dll"),
            Path.Combine(baseDirectory, "dalbeno.dll"),
            Path.Combine(baseDirectory, "obmelia.dll"),
            Path.Combine(baseDirectory, "hdframe.dll"),
            Path.Combine(baseDirectory, "hdro.dll"),
            Path.Combine(baseDirectory, "lorratia.dll"),
            Path.Combine(baseDirectory, "valrirel.dll"),
            Path.Combine(baseDirectory, "OtherF.dll"),
            Path.Combine(baseDirectory, "velriria.dll"),
            Path.Combine(baseDirectory, "bradebex.dll"),
            Path.Combine(baseDirectory, "jaldalor.dll")
        }
    End Function
    Private Function GetDllVersion(dllPath As String) As String
        If Not File.Exists(dllPath) Then
            Return "0.0.0.0"
        End If
        Try
            Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(dllPath)
            Return versionInfo.FileVersion
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return "0.0.0.0"
        End Try
    End Function

    ''' <summary>
    ''' For page n, puts panel n in front at x=12 and the previous page (wrapping 1 to 6) behind it
    ''' at x=12. The other four go off-screen at Size.Width + 50. This resting layout lets leftm
    ''' reveal the previous page by sliding the current one away, and lets rightm slide the next
    ''' page in from the right. A Pal value outside 1 to 6 leaves all panels where they are.
    ''' </summary>
    Private Sub Updatelocation()
        Select Case GETvalue("Pal", "")
            Case "1"
                Panel1.BringToFront()
                Panel1.Location = New Point(12, Panel1.Location.Y)
                Panel2.Location = New Point(Size.Width + 50, Panel2.Location.Y)
                Panel3.Location = New Point(Size.Width + 50, Panel3.Location.Y)
                Panel4.Location = New Point(Size.Width + 50, Panel4.Location.Y)
                Panel5.Location = New Point(Size.Width + 50, Panel5.Location.Y)
                Panel6.Location = New Point(12, Panel6.Location.Y)
            Case "2"
                Panel2.BringToFront()
                Panel1.Location = New Point(12, Panel1.Location.Y)
                Panel2.Location = New Point(12, Panel2.Location.Y)
                Panel3.Location = New Point(Size.Width + 50, Panel3.Location.Y)
                Panel4.Location = New Point(Size.Width + 50, Panel4.Location.Y)
                Panel5.Location = New Point(Size.Width + 50, Panel5.Location.Y)
                Panel6.Location = New Point(Size.Width + 50, Panel6.Location.Y)
            Case "3"
                Panel3.BringToFront()
                Panel1.Location = New Point(Size.Width + 50, Panel1.Location.Y)
                Panel2.Location = New Point(12, Panel2.Location.Y)
                Panel3.Location = New Point(12, Panel3.Location.Y)
                Panel4.Location = New Point(Size.Width + 50, Panel4.Location.Y)
                Panel5.Location = New Point(Size.Width + 50, Panel5.Location.Y)
                Panel6.Location = New Point(Size.Width + 50, Panel6.Location.Y)
            Case "4"
                Panel4.BringToFront()
                Panel1.Location = New Point(Size.Width + 50, Panel1.Location.Y)
                Panel2.Location = New Point(Size.Width + 50, Panel2.Location.Y)
                Panel3.Location = New Point(12, Panel3.Location.Y)
                Panel4.Location = New Point(12, Panel4.Location.Y)
                Panel5.Location = New Point(Size.Width + 50, Panel5.Location.Y)
                Panel6.Location = New Point(Size.Width + 50, Panel6.Location.Y)
            Case "5"
                Panel5.BringToFront()
                Panel1.Location = New Point(Size.Width + 50, Panel1.Location.Y)
                Panel2.Location = New Point(Size.Width + 50, Panel2.Location.Y)
                Panel3.Location = New Point(Size.Width + 50, Panel3.Location.Y)
                Panel4.Location = New Point(12, Panel4.Location.Y)
                Panel5.Location = New Point(12, Panel5.Location.Y)
                Panel6.Location = New Point(Size.Width + 50, Panel6.Location.Y)
            Case "6"
                Panel6.BringToFront()
                Panel1.Location = New Point(Size.Width + 50, Panel1.Location.Y)
                Panel2.Location = New Point(Size.Width + 50, Panel2.Location.Y)
                Panel3.Location = New Point(Size.Width + 50, Panel3.Location.Y)
                Panel4.Location = New Point(Size.Width + 50, Panel4.Location.Y)
                Panel5.Location = New Point(12, Panel5.Location.Y)
                Panel6.Location = New Point(12, Panel6.Location.Y)
        End Select

    End Sub
    ''' <summary>
    ''' Calling this during a slide replaces the panel and target. The half-moved panel is put back
    ''' by Updatelocation when the new slide ends.
    ''' </summary>
    Private Sub StartMoving(panel As Panel, destinationX As Integer)
        MovingPanel = panel
        targetX = destinationX
        moveTimer.Start()
    End Sub
    ''' <summary>
    ''' Moves 15 px per tick toward targetX. From Left 612 to 12, 39 ticks reach 27; the 40th sees a
    ''' distance of 15, snaps to 12 and stops.
    ''' </summary>
    Private Sub Movep1(sender As Object, e As EventArgs) Handles moveTimer.Tick
        If MovingPanel Is Nothing Then
            moveTimer.Stop()
            Return
        End If

        Dim currentX As Integer = MovingPanel.Left
        Dim distance As Integer = targetX - currentX

        ' The 15 px tolerance equals the step size, so the panel never overshoots and never
        ' oscillates around the target.
        If Math.Abs(distance) <= 15 Then
            MovingPanel.Left = targetX
            moveTimer.Stop()
            ' Re-lays all six panels for the already saved Pal, moving the page just left behind
            ' to its resting spot.
            Updatelocation()
            Return
        End If

        ' 根据距离方向移动
        If distance > 0 Then
            MovingPanel.Left += 15
        Else
            MovingPanel.Left -= 15
        End If
    End Sub

    ''' <summary>
    ''' Escape closes the form. Letter keys are handled by the second KeyDown handler further down.
    ''' </summary>
    Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Function GETvalue(name As String, mud As String) As String
        If mud <> "" Then
            Return sett.GETSETstring("/Setting/Home/Module" & mud & "/@" & name)
        End If
        If mud = "" Then
            Return sett.GETSETstring("/Setting/Home/@" & name)
        End If
    End Function
    ''' <summary>
    ''' Write-side mirror of GETvalue, using the same path rules.
    ''' </summary>
    Private Sub save(name As String, mud As String, value As String)
        If mud <> "" Then
            sett.save("/Setting/Home/Module" & mud & "/@" & name, value)
        End If
        If mud = "" Then
            sett.save("/Setting/Home/@" & name, value)
        End If
    End Sub

    ''' <summary>
    ''' This form closes before Form4 is shown. Because the cache field belongs to this instance, a
    ''' later Form1 starts with Nothing and creates a fresh Form4.
    ''' </summary>
    Private Sub HdButton1_Click(sender As Object, e As EventArgs) Handles HdButton1.Click '卡扣设置
        Me.Close()
        If form4Instance Is Nothing OrElse form4Instance.IsDisposed Then
            form4Instance = New Form4()
            form4Instance.Show()
        Else
            form4Instance.BringToFront()
            form4Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form5.
    ''' </summary>
    Private Sub HdButton2_Click(sender As Object, e As EventArgs) Handles HdButton2.Click '设置
        Me.Close()
        If form5Instance Is Nothing OrElse form5Instance.IsDisposed Then
            form5Instance = New Form5()
            form5Instance.Show()
        Else
            form5Instance.BringToFront()
            form5Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form2.
    ''' </summary>
    Private Sub HdButton3_Click(sender As Object, e As EventArgs) Handles HdButton3.Click '外框设置
        Me.Close()
        If form2Instance Is Nothing OrElse form2Instance.IsDisposed Then
            form2Instance = New Form2()
            form2Instance.Show()
        Else
            form2Instance.BringToFront()
            form2Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form3.
    ''' </summary>
    Private Sub HdButton4_Click(sender As Object, e As EventArgs) Handles HdButton4.Click '层板设置
        Me.Close()
        If form3Instance Is Nothing OrElse form3Instance.IsDisposed Then
            form3Instance = New Form3()
            form3Instance.Show()
        Else
            form3Instance.BringToFront()
            form3Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Closes the form, then calls FindD8. A non-zero result shows the error box and calls
    ''' Application.Exit; otherwise the active drawing is focused and "bk " is queued. The trailing
    ''' space ends the command line. SendStringToExecute queues the string to run after this handler
    ''' returns, with activation on, no wrap-up of inactive documents and no echo.
    ''' </summary>
    Private Sub HdButton5_Click(sender As Object, e As EventArgs) Handles HdButton5.Click '开始拆图

        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        ' With neither material ticked, CheckBox3 is ticked, and its handler saves Material "201"
        ' before the command is queued.
        If CheckBox3.Checked = False And CheckBox4.Checked = False Then
            CheckBox3.Checked = True
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("bk ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Sub

    Private Sub HdButton6_Click(sender As Object, e As EventArgs) Handles HdButton6.Click '展开设置
        Me.Close()
        If form15Instance Is Nothing OrElse form15Instance.IsDisposed Then
            form15Instance = New Form15()
            form15Instance.Show()

        Else
            form15Instance.BringToFront()
            form15Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Same key check and command pattern as HdButton5, queuing "jm ".
    ''' </summary>
    Private Sub HdButton7_Click(sender As Object, e As EventArgs) Handles HdButton7.Click '开始截面展开

        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If

        Dim baseDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        If CheckBox3.Checked = False And CheckBox4.Checked = False Then
            CheckBox3.Checked = True
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("jm ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
    ''' <summary>
    ''' This button keeps Form1 open. Form26 is shown TopMost, and BeginInvoke queues Activate on
    ''' Form26's message loop so it runs after Show has finished.
    ''' </summary>
    Private Sub HdButton8_Click(sender As Object, e As EventArgs) Handles HdButton8.Click

        If form26Instance Is Nothing OrElse form26Instance.IsDisposed Then
            ' 创建并显示
            form26Instance = New Form26()
            form26Instance.Show()

            ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
            form26Instance.TopMost = True ' 确保最上层
            form26Instance.BeginInvoke(Sub()
                                           form26Instance.Activate()
                                       End Sub)
        Else
            ' 已存在且可见，只需激活到前台
            form26Instance.BringToFront()
            form26Instance.Activate()
            form26Instance.TopMost = True ' 确保最上层
        End If
    End Sub
    ''' <summary>
    ''' Same key check and command pattern as HdButton5, queuing "jmk ".
    ''' </summary>
    Private Sub HdButton9_Click(sender As Object, e As EventArgs) Handles HdButton9.Click '路径扫掠
        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If

        Dim baseDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        If CheckBox3.Checked = False And CheckBox4.Checked = False Then
            CheckBox3.Checked = True
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("jmk ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form16.
    ''' </summary>
    Private Sub HdButton11_Click(sender As Object, e As EventArgs) Handles HdButton11.Click
        Me.Close()

        If form16Instance Is Nothing OrElse form16Instance.IsDisposed Then
            form16Instance = New Form16()
            form16Instance.Show()
        Else
            form16Instance.BringToFront()
            form16Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "SDC " without first defaulting the material.
    ''' </summary>
    Private Sub HdButton12_Click(sender As Object, e As EventArgs) Handles HdButton12.Click
        Me.Close()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("SDC ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form6.
    ''' </summary>
    Private Sub HdButton10_Click(sender As Object, e As EventArgs) Handles HdButton10.Click
        Me.Close()

        If form6Instance Is Nothing OrElse form6Instance.IsDisposed Then
            form6Instance = New Form6()
            form6Instance.Show()
        Else
            form6Instance.BringToFront()
            form6Instance.Activate()
        End If

    End Sub


    ''' <summary>
    ''' Only ticking is saved. Unticking both boxes by hand leaves the last chosen Material stored.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged

        If CheckBox3.Checked Then
            CheckBox4.Checked = False
            save("Material", "", "201")
        End If

    End Sub

    ''' <summary>
    ''' Mirror of CheckBox3: ticking 304 unticks 201 and stores "304".
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked Then
            CheckBox3.Checked = False
            save("Material", "", "304")
        End If
    End Sub


    ''' <summary>
    ''' Text is saved on every keystroke without validation, so a partial entry such as "1." is
    ''' stored as typed.
    ''' </summary>
    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged

        save("RMthickness", "2", TextBox4.Text)
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged

        save("Thickness", "1", TextBox3.Text)
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        save("RMthickness", "1", TextBox1.Text)
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged

        save("K", "2", TextBox5.Text)
    End Sub
    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Stores the flag as "1" or "0", the form Load reads back.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged

        If CheckBox6.Checked Then
            save("RMdmc", "2", "1")
        Else
            save("RMdmc", "2", "0")
        End If
    End Sub

    ''' <summary>
    ''' TextBox4 is disabled when either CheckBox2 or CheckBox1 is ticked. CheckBox7, CheckBox8 and
    ''' TextBox6 are enabled only with CheckBox2 ticked.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

        If CheckBox2.Checked Then
            save("NOpc", "2", "1")
        Else
            save("NOpc", "2", "0")
        End If
        If CheckBox2.Checked Or CheckBox1.Checked Then
            TextBox4.Enabled = False
        Else
            TextBox4.Enabled = True
        End If
        If CheckBox2.Checked Then
            CheckBox7.Enabled = True '中性层
            CheckBox8.Enabled = True
            TextBox6.Enabled = True '倍数改变
        Else
            CheckBox7.Enabled = False '中性层
            CheckBox8.Enabled = False
            TextBox6.Enabled = False '倍数改变
        End If
    End Sub

    ''' <summary>
    ''' One edit stores three values: typing 500 saves Fdepth, and the mirrored TextBox14 and
    ''' TextBox21 handlers save Hdepth and Tdepth as 500.
    ''' </summary>
    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged
        TextBox14.Text = TextBox10.Text
        TextBox21.Text = TextBox10.Text
        save("Fdepth", "3", TextBox10.Text)

    End Sub


    ''' <summary>
    ''' Saved on every keystroke, like the other setting boxes.
    ''' </summary>
    Private Sub TextBox13_TextChanged(sender As Object, e As EventArgs) Handles TextBox13.TextChanged
        save("Bthickness", "3", TextBox13.Text)
    End Sub

    Private Sub TextBox14_TextChanged(sender As Object, e As EventArgs) Handles TextBox14.TextChanged
        save("Hdepth", "3", TextBox14.Text)
    End Sub

    Private Sub TextBox15_TextChanged(sender As Object, e As EventArgs) Handles TextBox15.TextChanged
        save("Hea", "3", TextBox15.Text)
    End Sub

    Private Sub TextBox21_TextChanged(sender As Object, e As EventArgs) Handles TextBox21.TextChanged
        save("Tdepth", "3", TextBox21.Text)
    End Sub

    Private Sub TextBox11_TextChanged(sender As Object, e As EventArgs) Handles TextBox11.TextChanged
        save("Tea", "3", TextBox11.Text)
    End Sub

    ''' <summary>
    ''' Form18 opens while Form1 stays open, using the TopMost and BeginInvoke Activate pattern
    ''' described at HdButton8.
    ''' </summary>
    Private Sub HdButton15_Click(sender As Object, e As EventArgs) Handles HdButton15.Click
        If form18Instance Is Nothing OrElse form18Instance.IsDisposed Then
            ' 创建并显示
            form18Instance = New Form18()
            form18Instance.Show()

            ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
            form18Instance.TopMost = True ' 确保最上层
            form18Instance.BeginInvoke(Sub()
                                           form18Instance.Activate()
                                       End Sub)
        Else
            ' 已存在且可见，只需激活到前台
            form18Instance.BringToFront()
            form18Instance.Activate()
            form18Instance.TopMost = True ' 确保最上层
        End If

    End Sub

    ''' <summary>
    ''' The arrow buttons and the A and D keys share leftm and rightm.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        rightm()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        leftm()
    End Sub

    ''' <summary>
    ''' Form13 opens while Form1 stays open, using the same TopMost pattern.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click '双截面设置
        If form13Instance Is Nothing OrElse form13Instance.IsDisposed Then
            ' 创建并显示
            form13Instance = New Form13()
            form13Instance.Show()

            ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
            form13Instance.TopMost = True ' 确保最上层
            form13Instance.BeginInvoke(Sub()
                                           form13Instance.Activate()
                                       End Sub)
        Else
            ' 已存在且可见，只需激活到前台
            form13Instance.BringToFront()
            form13Instance.Activate()
            form13Instance.TopMost = True ' 确保最上层
        End If
    End Sub

    ''' <summary>
    ''' Form19 opens while Form1 stays open, using the same TopMost pattern.
    ''' </summary>
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        '盒子
        If form19Instance Is Nothing OrElse form19Instance.IsDisposed Then
            ' 创建并显示
            form19Instance = New Form19()
            form19Instance.Show()

            ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
            form19Instance.TopMost = True ' 确保最上层
            form19Instance.BeginInvoke(Sub()
                                           form19Instance.Activate()
                                       End Sub)
        Else
            ' 已存在且可见，只需激活到前台
            form19Instance.BringToFront()
            form19Instance.Activate()
            form19Instance.TopMost = True ' 确保最上层
        End If
    End Sub

    ''' <summary>
    ''' The key check comes before the confirmation dialog, so a missing key exits without asking.
    ''' </summary>
    Private Sub HdButton16_Click(sender As Object, e As EventArgs) Handles HdButton16.Click
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        Else
            Dim s As New Setting
            Dim result As DialogResult = MessageBox.Show("是否确认重置所有参数设置？", "确认重置", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                ' Calls Setting.seveset on a new Setting, then closes this form and shows the
                ' success message.
                s.seveset()
                Me.Close()
                MessageBox.Show("参数已成功重置！", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Pal is written after seveset, so the replacement Form1 opens on page 6.
                save("Pal", "", "6")
            End If
        End If
        ' A new Form1 opens unless the key is missing. Its Load closes every other open form.
        Dim aaa As New Form1
        aaa.Show()
    End Sub

    ''' <summary>
    ''' Shares the TextBox4 enable rule with CheckBox2.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked Then
            save("Half", "2", "1")
        Else
            save("Half", "2", "0")
        End If
        If CheckBox2.Checked Or CheckBox1.Checked Then
            TextBox4.Enabled = False
        Else
            TextBox4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only ticking is saved, so unticking both leaves the last KandTH choice stored.
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged

        If CheckBox7.Checked Then
            save("KandTH", "2", "1")
            CheckBox8.Checked = False
        End If
    End Sub
    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked Then
            save("KandTH", "2", "2")
            CheckBox7.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Only editable while CheckBox2 is ticked, per the enable rule above.
    ''' </summary>
    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged

        save("Multiple", "2", TextBox6.Text)
    End Sub

    ''' <summary>
    ''' Stores the flag as "1" or "0" under Module3.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged

        If CheckBox5.Checked Then
            save("Nob", "3", "1")
        Else
            save("Nob", "3", "0")
        End If
    End Sub

    ''' <summary>
    ''' Same key check pattern. CheckBox9 picks exactly one command: "HDdraw " when unticked,
    ''' "HDdrawex " when ticked.
    ''' </summary>
    Private Sub HdButton18_Click(sender As Object, e As EventArgs) Handles HdButton18.Click
        '出图
        Me.Close()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            If CheckBox9.Checked = False Then Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDdraw ", True, False, False)
            If CheckBox9.Checked = True Then Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDdrawex ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Form20 opens while Form1 stays open, using the same TopMost pattern.
    ''' </summary>
    Private Sub HdButton19_Click(sender As Object, e As EventArgs) Handles HdButton19.Click
        '指令查看
        If form20Instance Is Nothing OrElse form20Instance.IsDisposed Then
            ' 创建并显示
            form20Instance = New Form20()
            form20Instance.Show()

            ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
            form20Instance.TopMost = True ' 确保最上层
            form20Instance.BeginInvoke(Sub()
                                           form20Instance.Activate()
                                       End Sub)
        Else
            ' 已存在且可见，只需激活到前台
            form20Instance.BringToFront()
            form20Instance.Activate()
            form20Instance.TopMost = True ' 确保最上层
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub Panel6_Paint(sender As Object, e As PaintEventArgs) Handles Panel6.Paint

    End Sub

    ''' <summary>
    ''' This second KeyDown handler runs alongside Form1_KeyDown for every key: A goes back one page
    ''' and D goes forward.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                leftm()
            Case Keys.D
                rightm()
        End Select
    End Sub
    ''' <summary>
    ''' Moves Pal back one page, wrapping 1 to 6, and slides the current page off to the right,
    ''' revealing the previous page resting behind it at x=12. Pal is saved before the slide, so the
    ''' final Updatelocation lays out the new page. An unknown Pal leaves panelToMove Nothing, and
    ''' the first tick just stops the timer.
    ''' </summary>
    Private Sub leftm()
        Dim panelToMove As Panel = Nothing
        Select Case GETvalue("Pal", "")
            Case "1"
                save("Pal", "", "6")
                Panel1.BringToFront()
                panelToMove = Panel1
            Case "2"
                save("Pal", "", "1")
                Panel2.BringToFront()
                panelToMove = Panel2
            Case "3"
                save("Pal", "", "2")
                Panel3.BringToFront()
                panelToMove = Panel3
            Case "4"
                save("Pal", "", "3")
                Panel4.BringToFront()
                panelToMove = Panel4
            Case "5"
                save("Pal", "", "4")
                Panel5.BringToFront()
                panelToMove = Panel5
            Case "6"
                save("Pal", "", "5")
                Panel6.BringToFront()
                panelToMove = Panel6
        End Select
        StartMoving(panelToMove, Size.Width + 50) ' 移动到右边
        moveTimer.Start()
    End Sub
    ''' <summary>
    ''' Moves Pal forward one page, wrapping 6 to 1, and slides the next page in from off-screen
    ''' right onto x=12, over the current one.
    ''' </summary>
    Private Sub rightm()
        Dim panelToMove As Panel = Nothing
        Select Case GETvalue("Pal", "")
            Case "1"
                save("Pal", "", "2")
                Panel2.BringToFront()
                panelToMove = Panel2
            Case "2"
                save("Pal", "", "3")
                Panel3.BringToFront()
                panelToMove = Panel3
            Case "3"
                save("Pal", "", "4")
                Panel4.BringToFront()
                panelToMove = Panel4
            Case "4"
                save("Pal", "", "5")
                Panel5.BringToFront()
                panelToMove = Panel5
            Case "5"
                save("Pal", "", "6")
                Panel6.BringToFront()
                panelToMove = Panel6
            Case "6"
                save("Pal", "", "1")
                Panel1.BringToFront()
                panelToMove = Panel1
        End Select
        StartMoving(panelToMove, 12)

    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "HBN ".
    ''' </summary>
    Private Sub HdButton22_Click(sender As Object, e As EventArgs) Handles HdButton22.Click
        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HBN ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "TTX ".
    ''' </summary>
    Private Sub HdButton20_Click(sender As Object, e As EventArgs) Handles HdButton20.Click
        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("TTX ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "HDEX ".
    ''' </summary>
    Private Sub HdButton21_Click(sender As Object, e As EventArgs) Handles HdButton21.Click
        Me.Close()
        ' 设置产品的16位识别码
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDEX ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' A cleared selection reports -1 and is not saved. The integer index is stored as text under
    ''' Module4.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex >= 0 Then
            save("ComboBox1", "4", ComboBox1.SelectedIndex)
        End If
        Panel7.Controls.Clear()
        UpdateFour()
    End Sub

    ''' <summary>
    ''' Creates a new TopMost Form22 on every click and replaces the stored reference. HDDG receives
    ''' template\&lt;name&gt;.HDP and the Buckle\Buckle2 folder, and its result goes to GetDwgImage.
    ''' </summary>
    Private Sub HdButton24_Click(sender As Object, e As EventArgs) Handles HdButton24.Click
        ' As 表格设置: the preview needs a selected template.
        If ComboBox1.SelectedIndex < 0 Then
            MessageBox.Show("未选择模版", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim dir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        form22Instance = New Form22 With {.TopMost = True}
        form22Instance.PictureBox1.Image = form22Instance.GetDwgImage(New HDkeyen().HDDG(Path.Combine(dir, "template\" & ComboBox1.Text & ".HDP"), Path.Combine(dir, "Buckle\Buckle2")))
        form22Instance.Show()
    End Sub

    ''' <summary>
    ''' Same close-then-open pattern for Form21.
    ''' </summary>
    Private Sub HdButton17_Click(sender As Object, e As EventArgs) Handles HdButton17.Click
        '模版管理
        Me.Close()
        If form21Instance Is Nothing OrElse form21Instance.IsDisposed Then
            form21Instance = New Form21()
            form21Instance.Show()
        Else
            form21Instance.BringToFront()
            form21Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Only ticking is saved, so unticking both leaves the last Table choice stored.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged
        If CheckBox10.Checked Then
            save("Table", "4", "1")
            CheckBox11.Checked = False
        End If
    End Sub

    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked Then
            save("Table", "4", "2")
            CheckBox10.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' CheckBox10 and CheckBox11 can be changed only while CheckBox9 is ticked.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        If CheckBox9.Checked Then
            save("Usetable", "4", "1")
            CheckBox10.Enabled = True
            CheckBox11.Enabled = True
        Else
            save("Usetable", "4", "0")
            CheckBox10.Enabled = False
            CheckBox11.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Form24 opens only when a template is selected; otherwise the same error is shown as at
    ''' HdButton24.
    ''' </summary>
    Private Sub HdButton23_Click(sender As Object, e As EventArgs) Handles HdButton23.Click
        If ComboBox1.SelectedIndex > -1 Then
            If form24Instance Is Nothing OrElse form24Instance.IsDisposed Then
                ' 创建并显示
                form24Instance = New Form24()
                form24Instance.Show()

                ' 确保在窗体显示后激活 (推荐) 或设置 TopMost
                form24Instance.TopMost = True ' 确保最上层
                form24Instance.BeginInvoke(Sub()
                                               form24Instance.Activate()
                                           End Sub)
            Else
                ' 已存在且可见，只需激活到前台
                form24Instance.BringToFront()
                form24Instance.Activate()
                form24Instance.TopMost = True ' 确保最上层
            End If
        Else
            MessageBox.Show("未选择模版", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "HDCI ".
    ''' </summary>
    Private Sub HdButton25_Click(sender As Object, e As EventArgs) Handles HdButton25.Click
        '均分
        Me.Close()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDCI ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same key check and command pattern, queuing "HDXX ".
    ''' </summary>
    Private Sub HdButton26_Click(sender As Object, e As EventArgs) Handles HdButton26.Click
        Me.Close()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        Dim currentDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If currentDoc IsNot Nothing Then
            currentDoc.Window.Focus()
        End If
        Try
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.Document.SendStringToExecute("HDXX ", True, False, False)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
End Class
