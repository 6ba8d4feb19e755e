' A settings window for a CAD plug-in that manages .HDP template files stored in a "template"
' folder beside the running assembly. ComboBox1 lists the templates, Panel7 shows the selected
' template's variables, and ListBox1 shows its strategies. Every edit to a template follows the
' same cycle: HDXL produces an XML path under Buckle\Buckle2, the XML is loaded, edited and saved,
' UpdateHDP writes it back to the .HDP, and the XML is then deleted. The CBLock field is refreshed
' by GETLB1 and blocks the run, formula and delete buttons. Combo selections and text boxes are
' saved under /Setting/Page21 through Setting.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Linq.Expressions

''' <summary>
''' Selecting an entry in ComboBox1 fires SelectedIndexChanged, which saves the index and rebuilds
''' both the variable panel and the strategy list, so UpdateCOM and UpdateFour cascade through that
''' handler whenever they set SelectedIndex.
''' </summary>
Public Class Form21
    ''' <summary>
    ''' Passed to mD8.FindD8 in HdButton1_Click.
    ''' </summary>
    Private KeyPath As String
    Private mD8 As New CalbeTor.SoftKey.D8()
    ''' <summary>
    ''' Holds at most one open Form23; HdButton13_Click creates a new one only when this is Nothing
    ''' or already disposed.
    ''' </summary>
    Public form23Instance As Form23 = Nothing
    ''' <summary>
    ''' Holds at most one open Form25, reused by HdButton8_Click on the same Nothing-or-disposed
    ''' test.
    ''' </summary>
    Public form25Instance As Form25 = Nothing
    ''' <summary>
    ''' When this is not empty, UpdateCOM selects the ComboBox1 entry whose text equals it exactly,
    ''' and that choice overrides the saved index.
    ''' </summary>
    Public Pname As String
    ''' <summary>
    ''' Lock state of the currently selected template, as last read by GETLB1; True makes HdButton1,
    ''' HdButton2 and HdButton4 refuse to act and switches HdButton6 to unlocking.
    ''' </summary>
    Private CBLock As Boolean
    ''' <summary>
    ''' Walks the control tree depth-first and wires every descendant's MouseClick to
    ''' Control_MouseClick, so a click anywhere inside the form drops its always-on-top state.
    ''' </summary>
    Private Sub AddClickHandler(parentControl As System.Windows.Forms.Control)
        Dim g As Graphics = Me.CreateGraphics()
        Dim dpiX As Single = g.DpiX / 96.0F
        Dim dpiY As Single = g.DpiY / 96.0F
        g.Dispose()

        For Each control As System.Windows.Forms.Control In parentControl.Controls
            AddHandler parentControl.MouseClick, AddressOf Control_MouseClick
            AddHandler control.MouseClick, AddressOf Control_MouseClick

            ' Recursion reaches controls nested inside panels and group boxes, which the Controls
            ' collection of the parent does not list directly.
            If control.HasChildren Then
                AddClickHandler(control)
            End If
        Next
    End Sub
    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Clearing TopMost lets other windows come in front of this form once the user has clicked
        ' into it.
        Me.TopMost = False
    End Sub
    ''' <summary>
    ''' Order matters here: the text boxes are filled first, then UpdateCOM loads the templates and
    ''' triggers the strategy list, then getCb fills the mode list before its saved index is
    ''' restored.
    ''' </summary>
    Private Sub Form21_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddClickHandler(Me)
        ' Assigning Text raises TextChanged, which writes the same value straight back to the
        ' settings.
        TextBox1.Text = GETvalue("Pcount", "")
        TextBox2.Text = GETvalue("Name", "")


        UpdateCOM(ComboBox1)
        getCb(ComboBox2)
        If ComboBox2.Items.Count > 0 Then
            ' getCb has just added its three items, so this restores the last saved mode index.
            ComboBox2.SelectedIndex = GETvalue("ComboBox2", "")

        End If

        Dim n As New hdstart
        n.SetSmoothFontForControls(Me)
        Me.Icon = n.GETicon
        Me.AutoScaleMode = AutoScaleMode.Dpi

    End Sub
    ''' <summary>
    ''' Rebuilds Panel7 with one label for each variable that Setting.GetPatname returns for the
    ''' selected template.
    ''' </summary>
    Private Sub UpdateFour()
        Panel7.Controls.Clear()
        Dim b As New Setting
        Panel7.AutoScroll = True
        ' Restores the saved template index and clamps it to the list, so with 3 templates a saved
        ' 5 selects index 2.
        Dim ind As Integer = GETvalue("ComboBox1", "")
        If ComboBox1.Items.Count > 0 Then

            If ind > ComboBox1.Items.Count - 1 Then
                ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1
            Else
                ComboBox1.SelectedIndex = ind
            End If

            Dim name As String = ComboBox1.Items(ComboBox1.SelectedIndex)
            Dim statements As List(Of String) = b.GetPatname(name)
            ' Labels start at (10,30) and each one moves 40 pixels down, so the third label sits
            ' at y=110.
            Dim tl As Point = New Point(10, 30)
            Dim textBox As List(Of TextBox) = New List(Of TextBox)
            For i As Integer = 0 To statements.Count - 1
                Dim la As New Label
                ' Numbering starts at 1 even though the loop is zero-based, so the first variable
                ' shows as "变量1:".
                la.Text = "变量" & i + 1 & ":" & statements(i)
                la.Size = New Size(160, 25)
                la.Location = tl
                la.Font = New Font("黑体", 14.25, FontStyle.Regular, GraphicsUnit.Point)
                Panel7.Controls.Add(la)
                tl = New Point(tl.X, tl.Y + 40)
            Next

        End If
    End Sub
    ''' <summary>
    ''' When this form closes, the main custom form is shown again.
    ''' </summary>
    Private Sub Form21_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim start As New hdstart
            start.ShowCustomForm1()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' 这里会捕获异常，但由于设置了抑制，不会弹窗
        End Try
        ' 确保窗体关闭时，Form21的引用被正确清理
        DirectCast(Application.OpenForms("Form1"), Form1).form21Instance = Nothing
    End Sub
    ''' <summary>
    ''' Refills the given combo with the template names from Setting.GetFile, then selects the saved
    ''' index or the Pname match and loads the strategy list.
    ''' </summary>
    Private Sub UpdateCOM(ByVal CB As ComboBox) '更新combox下拉选项

        CB.Items.Clear()
        Dim set1 As New Setting
        Dim table As List(Of String) = set1.GetFile()
        If table.Count > 0 Then
            For Each Value As String In table
                CB.Items.Add(Value)

            Next
            ' Nothing is selected and GETLB1 is not called when GetFile returns no templates, so
            ' the strategy list keeps its previous contents.
            If ComboBox1.Items.Count > 0 Then
                ' The saved index is clamped in the same way as in UpdateFour: a stored value
                ' larger than the last position selects the last template.
                Dim index As Double = GETvalue("ComboBox1", "")
                If index > ComboBox1.Items.Count - 1 Then
                    ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1
                Else
                    ComboBox1.SelectedIndex = index
                End If

                If Not Pname = "" Then
                    ' Stops at the first exact match; if no entry equals Pname, the clamped saved
                    ' index stays selected.
                    For i As Integer = 0 To ComboBox1.Items.Count - 1
                        If ComboBox1.Items(i) = Pname Then

                            ComboBox1.SelectedIndex = i
                            Exit For
                        End If
                    Next

                End If

                ' Called explicitly as well as through the selection event, because
                ' SelectionChanged does not fire when the restored index equals the current one.
                GETLB1()
            End If


        End If

    End Sub
    ''' <summary>
    ''' Reloads ListBox1 for the selected template and refreshes CBLock and the lock button caption
    ''' from the template's Lock node.
    ''' </summary>
    Private Sub GETLB1()
        If ComboBox1.Items.Count > 0 Then
            ListBox1.Items.Clear()
            Dim Pname As String = ComboBox1.Items(ComboBox1.SelectedIndex)

            ' GETlock returns True only when the Lock node carries CBLock="1", so a missing file,
            ' node or attribute reads as unlocked.
            CBLock = GETlock(Pname, "CBLock")
            If CBLock = True Then
                HdButton6.Text = "解锁策略"
            End If
            If CBLock = False Then
                HdButton6.Text = "锁定策略"
            End If
            ' A locked template shows a single placeholder line instead of its strategies, so its
            ' strategy indexes cannot be selected.
            If CBLock = True Then
                ListBox1.Items.Add("当前策略已锁定")
            Else
                Dim set1 As New Setting
                ' The strategy rows come from Setting.getStty, and their order matches the child
                ' order under Stty that SaveFormula and DeleteStty index into.
                Dim b As List(Of String) = set1.getStty(Pname)
                For i As Integer = 0 To b.Count - 1
                    ListBox1.Items.Add(b(i))
                Next
            End If

        Else
            MessageBox.Show("当前无模版，请配置模版")
        End If
        ' Runs even when no template exists, and clears HDdata.xml and HDdata.dwg from
        ' Buckle\Buckle2 on every refresh; File.Delete does nothing when a file is already absent.
        Dim desktopPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim filePath As String = Path.Combine(desktopPath & "\Buckle\Buckle2\HDdata.xml")
        Dim filePath2 As String = Path.Combine(desktopPath & "\Buckle\Buckle2\HDdata.dwg")
        File.Delete(filePath)
        File.Delete(filePath2)
    End Sub
    ''' <summary>
    ''' Reads one attribute of /Base/Lock from the template's extracted XML and returns True only
    ''' when its value is exactly "1".
    ''' </summary>
    Private Function GETlock(name As String, Lkname As String) As Boolean
        Try

            Dim a As String = Nothing
            Dim b As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim rh As New HDkeyen
            Dim xmlPath As String = rh.HDXL(Path.Combine(b, "template\" & name & ".HDP"), Path.Combine(b & "\Buckle\Buckle2"))
            Dim XMLtxt As String = Nothing

            ' When HDXL yields no file, the template counts as unlocked.
            If Not File.Exists(xmlPath) Then
                Return False
            End If
            Dim doc As New XmlDocument
            doc.Load(xmlPath)

            ' 安全地检查节点和属性
            Dim lockNode = doc.SelectSingleNode("/Base/Lock")
            ' Each level is checked before use, so a template saved before locking existed still
            ' loads as unlocked.
            If lockNode IsNot Nothing AndAlso lockNode.Attributes IsNot Nothing Then
                Dim lockAttr = lockNode.Attributes(Lkname)
                If lockAttr IsNot Nothing Then
                    Return (lockAttr.Value = "1")
                End If
            End If
            Return False
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the decrypted value of one /Base/Lock attribute, which HdButton6_Click compares
    ''' against the password the user enters.
    ''' </summary>
    Private Function GETlockkey(name As String, Lkname As String) As String
        Try
            Dim a As String = Nothing
            Dim b As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim rh As New HDkeyen
            Dim xmlPath As String = rh.HDXL(Path.Combine(b, "template\" & name & ".HDP"), Path.Combine(b & "\Buckle\Buckle2"))
            Dim XMLtxt As String = Nothing

            ' A missing extracted file returns a fixed string, so an unlock attempt only succeeds
            ' when the user types that exact string.
            If Not File.Exists(xmlPath) Then
                Return "999999999"
            End If
            Dim doc As New XmlDocument
            doc.Load(xmlPath)
            ' HDkey.DecryptString reverses the HDkey.EncryptString call that saveLk uses when it
            ' writes this attribute.
            a = HDkey.DecryptString(doc.SelectSingleNode("/Base/Lock").Attributes(Lkname).Value)

            Return a
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return "999999999"
        End Try

    End Function
    ''' <summary>
    ''' Index 0 and 1 are tested in HdButton1_Click to choose lineEA or LabelEA, so keep this order.
    ''' </summary>
    Private Sub getCb(ByVal CB As ComboBox) '更新combox下拉选项
        ' The guard keeps repeated calls, such as those made after Form25 closes or after a lock
        ' change, from adding the three entries twice.
        If CB.Items.Count > 0 Then Return
        CB.Items.Add("线性拉伸")
        CB.Items.Add("文字标签")
        CB.Items.Add("待更新")
    End Sub
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Saves on every keystroke, so the stored value always matches the box.
        save("Pcount", "", TextBox1.Text)
    End Sub
    Private Function GETvalue(name As String, mud As String) As String
        Dim a As New Setting
        Dim d As String
        If Not mud = "" Then
            d = a.GETSETstring("/Setting/Page21/" & mud & "/@" & name)
        ElseIf mud = "" Then
            d = a.GETSETstring("/Setting/Page21/@" & name)
        End If
        Return d
    End Function
    ''' <summary>
    ''' Mirrors GETvalue's path rules so each value is written to the same attribute it is read
    ''' from.
    ''' </summary>
    Private Sub save(name As String, mud As String, value As String)
        Dim a As New Setting
        If Not mud = "" Then
            a.save("/Setting/Page21/" & mud & "/@" & name, value)
        End If
        If mud = "" Then
            a.save("/Setting/Page21/@" & name, value)
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        save("Name", "", TextBox2.Text)
    End Sub

    ''' <summary>
    ''' Hides this form and shows a single Form23, creating it again only after the previous one was
    ''' closed.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Me.Hide()
        If form23Instance Is Nothing OrElse form23Instance.IsDisposed Then
            form23Instance = New Form23()
            form23Instance.Show()
        Else
            form23Instance.BringToFront()
            form23Instance.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Negative indexes are not saved, so clearing the list does not overwrite the stored choice.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex >= 0 Then
            save("ComboBox1", "", ComboBox1.SelectedIndex)
        End If
        ' Clearing here is repeated by GETLB1; UpdateFour rebuilds the variable labels before
        ' GETLB1 reloads strategies and lock state.
        ListBox1.Items.Clear()
        UpdateFour()
        GETLB1()
    End Sub

    ''' <summary>
    ''' Only non-negative indexes are stored, matching the restore in Form21_Load.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        If ComboBox2.SelectedIndex >= 0 Then
            save("ComboBox2", "", ComboBox2.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Runs the action chosen in ComboBox2 for the current template, after the lock test and the
    ''' FindD8 test.
    ''' </summary>
    Private Sub HdButton1_Click(sender As Object, e As EventArgs) Handles HdButton1.Click
        If CBLock = True Then
            MessageBox.Show("当前策略已被锁定", "禁止操作", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If ComboBox1.Items.Count > 0 Then
            ' The form is hidden before FindD8 runs, so it stays hidden whichever branch follows.
            Me.Hide()
            ' Any non-zero result from FindD8 shows the error and ends the whole application
            ' rather than only closing this form.
            If mD8.FindD8(0, "YOUR_DONGLE_KEY", KeyPath) <> 0 Then
                MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                Exit Sub
            End If

            ' Index 0 runs GETent.lineEA and index 1 runs GETent.LabelEA; the third entry matches
            ' neither branch, so nothing runs.
            If ComboBox2.SelectedIndex = 0 Then
                Dim j As New GETent
                j.lineEA()
                Exit Sub
            End If
            If ComboBox2.SelectedIndex = 1 Then
                Dim j As New GETent
                j.LabelEA()
                Exit Sub
            End If

        Else
            MessageBox.Show("当前无模版，请配置模版")

        End If

    End Sub

    Private Sub HdButton3_Click(sender As Object, e As EventArgs) Handles HdButton3.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the formula in TextBox3 against the template's variables and, when every name is
    ''' known, stores it on the selected strategy.
    ''' </summary>
    Private Sub HdButton2_Click(sender As Object, e As EventArgs) Handles HdButton2.Click
        If CBLock = True Then
            MessageBox.Show("当前策略已被锁定", "禁止操作", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If ComboBox1.Items.Count > 0 Then
            Dim Pname As String = ComboBox1.Items(ComboBox1.SelectedIndex)
            Dim set1 As New Setting
            ' The variable names that a formula may use.
            Dim table As List(Of String) = set1.GetPatname(Pname)
            ' Spaces are removed and every #...# span becomes "+", so "L#note#*2" becomes "L+*2"
            ' before it is split.
            Dim formula1 As String = ReText(TextBox3.Text.Trim.Replace(" ", ""))
            ' The split set includes the full-width brackets （ and ） as well as ASCII operators,
            ' brackets and the comma.
            Dim val As String = "[\+\-\*\/\(\)\（\）\,]"
            Dim fparts() As String = Regex.Split(formula1, val)
            Dim raiseNotExist As New List(Of String)

            ' Empty parts left by adjacent operators are skipped, numbers pass, and "!C" is always
            ' accepted; for example "L*2+W" with variables {L} reports only W.
            For Each part As String In fparts
                If Not String.IsNullOrEmpty(part) Then
                    part = part.Trim()
                    Dim number As Double
                    If Not Double.TryParse(part, number) Then
                        If Not part = "!C" Then
                            If Not table.Contains(part) Then
                                If Not raiseNotExist.Contains(part) Then
                                    raiseNotExist.Add(part)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            Dim result As String = ""

            ' Joins the unknown names with "、"; the names X, Y and Z become "X、Y、Z", and two names
            ' become "X、Y".
            If raiseNotExist.Count > 1 Then
                For i As Integer = 0 To raiseNotExist.Count - 1
                    If i = 0 Then
                        result = raiseNotExist(i) & "、"
                    End If
                    If i > 0 And i < raiseNotExist.Count - 1 Then
                        result = result & raiseNotExist(i) & "、"
                    End If
                    If i = raiseNotExist.Count - 1 Then
                        result = result & raiseNotExist(i)
                    End If
                Next
            End If
            If raiseNotExist.Count = 1 Then
                MessageBox.Show(raiseNotExist(0) & "不属于用户变量")
            End If
            If raiseNotExist.Count > 1 Then
                MessageBox.Show(result & "不属于用户变量")
            End If


            ' The formula is saved only when no unknown name remains, and the raw TextBox3 text is
            ' stored, not the stripped version.
            If raiseNotExist.Count = 0 Then
                Dim num As Integer
                ' With exactly one strategy it is written without needing a selection; with
                ' several, one must be selected; with none, nothing is saved.
                Select Case ListBox1.Items.Count
                    Case = 1
                        SaveFormula(Pname, 0, TextBox3.Text)
                        GETLB1()
                    Case > 1
                        If Not ListBox1.SelectedIndex = -1 Then
                            num = ListBox1.SelectedIndex
                            SaveFormula(Pname, num, TextBox3.Text)
                            GETLB1()
                        Else
                            MessageBox.Show("请选择一个策略写入公式")
                            Exit Sub
                        End If

                End Select

            End If

        Else
            MessageBox.Show("当前无模版，请配置模版")
        End If



    End Sub
    ''' <summary>
    ''' Replaces each #...# run, which contains no inner #, with "+", so "A#x#B" becomes "A+B" and
    ''' the text between the marks is not checked as a variable.
    ''' </summary>
    Function ReText(ByVal inputStr As String) As String
        Dim pattern As String = "#[^#]+#"
        Return Regex.Replace(inputStr, pattern, "+")
    End Function
    ''' <summary>
    ''' Sets the Formula attribute on the num-th element under Stty and writes the change back into
    ''' the .HDP file.
    ''' </summary>
    Public Sub SaveFormula(name As String, num As Integer, Value As String)
        Try
            Dim a As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim rh As New HDkeyen
            Dim xmlPath As String = rh.HDXL(Path.Combine(a & "\template", name & ".HDP"), Path.Combine(a & "\Buckle\Buckle2"))
            Dim XMLtxt As String = Nothing
            Dim doc As New XmlDocument
            doc.Load(xmlPath)
            Dim sttyElement As XmlElement = doc.SelectNodes("//Stty/*")(num)
            sttyElement.SetAttribute("Formula", Value)
            doc.Save(xmlPath)
            ' The edited XML must go back through UpdateHDP before it is deleted, or the change is
            ' lost.
            rh.UpdateHDP(Path.Combine(a & "\template", name & ".HDP"), xmlPath)
            File.Delete(xmlPath)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Removes the num-th child of the first Stty node and writes the template back.
    ''' </summary>
    Public Sub DeleteStty(ByVal Pname As String, ByVal num As Integer)
        Dim xml As New XmlDocument()
        Dim startPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim rh As New HDkeyen()
        Dim XMLtxt As String = rh.HDXL(Path.Combine(startPath & "\template", Pname & ".HDP"), Path.Combine(startPath & "\Buckle\Buckle2"))
        xml.Load(XMLtxt)
        Dim stty As XmlNodeList = xml.SelectNodes("//Stty")
        If stty.Count = 0 Then
            MessageBox.Show("未找到策略")
            Exit Sub
        End If
        Dim parentNode As XmlNode = stty(0)
        Dim childNodes As XmlNodeList = parentNode.ChildNodes

        ' The bounds check needs num+1 children, so removing index 2 requires at least 3; an
        ' out-of-range index leaves the file untouched and shows no message.
        If childNodes.Count >= (num + 1) Then
            Dim childToRemove As XmlNode = childNodes(num)
            parentNode.RemoveChild(childToRemove)
            xml.Save(XMLtxt)
            rh.UpdateHDP(Path.Combine(startPath & "\template", Pname & ".HDP"), XMLtxt)
            File.Delete(XMLtxt)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected template file after confirmation, then reloads the template list.
    ''' </summary>
    Private Sub HdButton7_Click(sender As Object, e As EventArgs) Handles HdButton7.Click
        Try

            Dim templateFolderPath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "template\")


            If ComboBox1.Items.Count = 0 Then
                MessageBox.Show("当前无模版", "无模版", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' 获取要删除的模板文件路径
            Dim selectedRule As String = CType(ComboBox1.Items(ComboBox1.SelectedIndex), String)
            ' The file is rebuilt from the combo text, so its name must match the one
            ' Setting.GetFile listed.
            Dim templateFilePath As String = Path.Combine(templateFolderPath, selectedRule & ".HDP")
            Dim templateFileExists As Boolean = File.Exists(templateFilePath)

            ' 验证文件存在性
            If Not templateFileExists Then
                MessageBox.Show("模板文件不存在！", "模板不存在", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' 确认删除操作
            Dim confirmMessage As String = $"确定要删除以下模板文件吗？{vbCrLf}{selectedRule}"
            Dim result As DialogResult = MessageBox.Show(confirmMessage, "确认删除", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            ' Only OK deletes the file; Cancel leaves everything unchanged.
            If result = DialogResult.OK Then
                ' 删除文件
                If templateFileExists Then
                    File.Delete(templateFilePath)
                End If

                ' 更新UI
                UpdateCOM(ComboBox1)
                ' UpdateCOM has already restored the clamped saved index; the decrement then moves
                ' the selection one entry up from there.
                If ComboBox1.Items.Count > 0 Then
                    ComboBox1.SelectedIndex -= 1
                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show($"删除模版时出错：{vbCrLf}{ex.Message}", "操作失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the strategy selected in ListBox1 from the current template after confirmation, then
    ''' refreshes the list in every case.
    ''' </summary>
    Private Sub HdButton4_Click(sender As Object, e As EventArgs) Handles HdButton4.Click
        If CBLock = True Then
            MessageBox.Show("当前策略已被锁定", "禁止操作", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        Try

            Dim selectedIndex As Integer = ListBox1.SelectedIndex
            If selectedIndex <> -1 Then
                Dim confirmMessage As String = $"确定要删除以下策略吗？{vbCrLf}{ListBox1.Items(selectedIndex)}"
                Dim result As DialogResult = MessageBox.Show(confirmMessage, "确认删除", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If result = DialogResult.OK Then
                    ' 删除策略
                    Dim selectedstencil As String = CType(ComboBox1.Items(ComboBox1.SelectedIndex), String)
                    ' The ListBox position is used directly as the child index under Stty, which
                    ' relies on both lists having the same order.
                    DeleteStty(selectedstencil, selectedIndex)
                End If
            Else
                MessageBox.Show("请选择需要删除的策略", "未选择策略", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            ' 更新列表
            GETLB1()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MessageBox.Show($"删除策略时出错：{vbCrLf}{ex.Message}", "操作失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub


    ''' <summary>
    ''' Opens a single Form25 on top, and reloads both combos when it closes so that templates it
    ''' created appear.
    ''' </summary>
    Private Sub HdButton8_Click(sender As Object, e As EventArgs) Handles HdButton8.Click

        If form25Instance Is Nothing OrElse form25Instance.IsDisposed Then
            form25Instance = New Form25
            form25Instance.Show()
            form25Instance.TopMost = True
            ' Activate is queued with BeginInvoke so it runs after Show has finished, which gives
            ' the new form focus.
            form25Instance.BeginInvoke(Sub()
                                           form25Instance.Activate()
                                       End Sub)
        Else
            form25Instance.BringToFront()
            form25Instance.Activate()
            form25Instance.TopMost = True
        End If
        ' This runs on every click, including when the existing form is only brought to the front.
        AddHandler form25Instance.FormClosed, AddressOf Form25_FormClosed
    End Sub
    ''' <summary>
    ''' Reloads the template list and the mode list after Form25 closes.
    ''' </summary>
    Private Sub Form25_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
        UpdateCOM(ComboBox1)
        getCb(ComboBox2)
    End Sub
    ''' <summary>
    ''' Adds an attribute named Dname with an empty value to every Patname, Basis and Table node, or
    ''' clears it where it already exists, which adds a new variable to the template.
    ''' </summary>
    Public Sub SetEmptyValue(ByVal Pname As String, ByVal Dname As String)
        Dim xml As New XmlDocument()
        Dim startPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim rh As New HDkeyen()
        Dim XMLtxt As String = rh.HDXL(Path.Combine(startPath & "\template", Pname & ".HDP"), Path.Combine(startPath & "\Buckle\Buckle2"))
        xml.Load(XMLtxt)
        ' The union XPath collects all three node kinds in document order; if none exist, the file
        ' is left unchanged.
        Dim nodes2 As XmlNodeList = xml.SelectNodes("//Patname | //Basis | //Table")
        If nodes2.Count = 0 Then
            MessageBox.Show("未找到需要处理的节点")
            Exit Sub
        End If
        For Each node As XmlNode In nodes2
            If node.Attributes IsNot Nothing Then
                Dim d As XmlAttribute = node.Attributes(Dname)
                If d IsNot Nothing Then
                    d.Value = ""
                Else
                    d = xml.CreateAttribute(Dname)
                    d.Value = ""
                    node.Attributes.Append(d)
                End If
            Else
                Dim newd As XmlAttribute = xml.CreateAttribute(Dname)
                newd.Value = ""
                node.Attributes.Append(newd)
            End If
        Next
        ' Saves the XML, writes it back to the .HDP through UpdateHDP, and deletes the XML, like
        ' the other edit methods.
        xml.Save(XMLtxt)
        rh.UpdateHDP(Path.Combine(startPath & "\template", Pname & ".HDP"), XMLtxt)
        File.Delete(XMLtxt)

    End Sub

    ''' <summary>
    ''' Asks for a variable name and adds it to the selected template; a cancelled or empty input
    ''' does nothing.
    ''' </summary>
    Private Sub HdButton5_Click(sender As Object, e As EventArgs) Handles HdButton5.Click
        Dim b As String = InputBox("请输入即将添加的变量名称:", "增加变量", "")
        If Not String.IsNullOrEmpty(b) Then
            Dim Pname As String = CType(ComboBox1.Items(ComboBox1.SelectedIndex), String)
            ' The name is used as an XML attribute name, so a name that is not a valid XML name
            ' fails in CreateAttribute.
            SetEmptyValue(Pname, b)
            ' Reloading runs GETLB1 and, through the selection event, UpdateFour, so the new
            ' variable label appears.
            UpdateCOM(ComboBox1)
            getCb(ComboBox2)

        End If

    End Sub

    ''' <summary>
    ''' Toggles the lock of the selected template: unlocking needs the stored password, and locking
    ''' stores whatever the user types as the new one.
    ''' </summary>
    Private Sub HdButton6_Click(sender As Object, e As EventArgs) Handles HdButton6.Click
        If CBLock = True Then
            Dim b As String = InputBox("请输入密码:", "解锁策略", "")
            If Not String.IsNullOrEmpty(b) Then
                Dim Pname As String = CType(ComboBox1.Items(ComboBox1.SelectedIndex), String)
                ' The entered text must equal the decrypted CBLk value exactly, including case and
                ' spaces.
                Dim key As String = GETlockkey(Pname, "CBLk")
                If b = key Then
                    ' Unlocking writes CBLock="0", and the reload through UpdateCOM then refreshes
                    ' CBLock and the button caption.
                    saveLk(Pname, "CBLock", "0", "CBLk", "")
                    UpdateCOM(ComboBox1)
                    getCb(ComboBox2)
                Else
                    MessageBox.Show("密码错误", "操作失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If

        ElseIf CBLock = False Then
            Dim b As String = InputBox("请输入密码:", "锁定策略", "")
            If Not String.IsNullOrEmpty(b) Then
                Dim Pname As String = CType(ComboBox1.Items(ComboBox1.SelectedIndex), String)
                ' Locking writes CBLock="1" and stores the typed password encrypted in CBLk.
                saveLk(Pname, "CBLock", "1", "CBLk", b)
                UpdateCOM(ComboBox1)
                getCb(ComboBox2)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes a state attribute and an encrypted key attribute on the template's Lock node,
    ''' creating the node when it does not exist.
    ''' </summary>
    Private Sub saveLk(ByVal Pname As String, ByVal state As String, ByVal statevalue As String, ByVal stateKey As String, ByVal Keyvalue As String)
        Dim xml As New XmlDocument()
        Dim startPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim rh As New HDkeyen()
        Dim XMLtxt As String = rh.HDXL(Path.Combine(startPath & "\template", Pname & ".HDP"), Path.Combine(startPath & "\Buckle\Buckle2"))
        ' Returns without changes when HDXL yields no file.
        If Not File.Exists(XMLtxt) Then
            MessageBox.Show($"文件不存在: {XMLtxt}")
            Exit Sub
        End If
        xml.Load(XMLtxt)
        ' Keyvalue is encrypted before it is stored, and GETlockkey decrypts it with
        ' HDkey.DecryptString.
        Dim Key As String = HDkey.EncryptString(Keyvalue)
        Dim lockNode As XmlNode = xml.SelectSingleNode("//Lock")
        If lockNode Is Nothing Then
            Dim rootNode As XmlNode = xml.DocumentElement
            If rootNode Is Nothing Then
                MessageBox.Show("未找到根节点")
                Exit Sub
            End If
            ' A new Lock node is placed before Stty when Stty exists, otherwise it is appended at
            ' the end of the root.
            lockNode = xml.CreateElement("Lock")
            Dim sttyNode As XmlNode = xml.SelectSingleNode("//Stty")
            If sttyNode IsNot Nothing Then
                rootNode.InsertBefore(lockNode, sttyNode)
            Else
                rootNode.AppendChild(lockNode)
            End If
        End If
        ' Each attribute is overwritten when it exists and created otherwise, so repeated locks
        ' leave one state and one key attribute.
        If lockNode.Attributes IsNot Nothing Then
            Dim stateAttr As XmlAttribute = lockNode.Attributes(state)
            If stateAttr IsNot Nothing Then
                stateAttr.Value = statevalue
            Else
                stateAttr = xml.CreateAttribute(state)
                stateAttr.Value = statevalue
                lockNode.Attributes.Append(stateAttr)
            End If

        Else

            Dim stateAttr As XmlAttribute = xml.CreateAttribute(state)
            stateAttr.Value = statevalue
            lockNode.Attributes.Append(stateAttr)
        End If

        If lockNode.Attributes IsNot Nothing Then
            Dim stateKeyAttr As XmlAttribute = lockNode.Attributes(stateKey)
            If stateKeyAttr IsNot Nothing Then
                stateKeyAttr.Value = Key
            Else
                stateKeyAttr = xml.CreateAttribute(stateKey)
                stateKeyAttr.Value = Key
                lockNode.Attributes.Append(stateKeyAttr)
            End If
        Else

            Dim stateKeyAttr As XmlAttribute = xml.CreateAttribute(stateKey)
            stateKeyAttr.Value = Key
            lockNode.Attributes.Append(stateKeyAttr)
        End If
        ' The write-back through UpdateHDP comes before deleting the extracted XML.
        xml.Save(XMLtxt)
        rh.UpdateHDP(Path.Combine(startPath & "\template", Pname & ".HDP"), XMLtxt)
        File.Delete(XMLtxt)
    End Sub

    ''' <summary>
    ''' Exports the selected .HDP file unchanged to a location the user picks.
    ''' </summary>
    Private Sub HdButton9_Click(sender As Object, e As EventArgs) Handles HdButton9.Click
        Dim templatesFolder = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "template")
        ' 2. 构建完整的源文件路径
        Dim selectedFileName As String = ComboBox1.Items(ComboBox1.SelectedIndex) & ".HDP"
        ' The source path is rebuilt from the combo text, so it must match the file name on disk.
        Dim sourceFilePath = Path.Combine(templatesFolder, selectedFileName)

        ' 3. 检查文件是否存在
        If Not File.Exists(sourceFilePath) Then
            MessageBox.Show($"指定的模版文件不存在: {sourceFilePath}", _
                        "错误", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            Exit Sub
        End If

        ' 4. 显示保存文件对话框
        Using saveFileDialog As New SaveFileDialog()
            saveFileDialog.FileName = selectedFileName
            saveFileDialog.Filter = "HDP文件|*.hdp"

            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim destinationPath = saveFileDialog.FileName

                ' 5. 执行文件复制
                Try
                    ' 检查目标文件是否已存在
                    If File.Exists(destinationPath) Then
                        ' Declining the overwrite leaves the Using block early, so nothing is
                        ' copied.
                        Dim overwriteResult = MessageBox.Show($"文件 '{Path.GetFileName(destinationPath)}' 已存在，是否覆盖？", _
                                                        "确认覆盖", _
                                                        MessageBoxButtons.YesNo, _
                                                        MessageBoxIcon.Question)
                        If overwriteResult = DialogResult.No Then
                            Exit Sub
                        End If
                    End If

                    ' 执行复制操作
                    File.Copy(sourceFilePath, destinationPath, True)

                    ' The copy above passes True for overwrite, so the Yes answer replaces the
                    ' existing file.
                    MessageBox.Show("模版文件已成功导出到:" & vbCrLf & destinationPath, _
                                  "导出成功", _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Information)

                Catch ex As System.Exception
                    MessageBox.Show($"导出文件失败: {ex.Message}", _
                                  "错误", _
                                  MessageBoxButtons.OK, _
                                  MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Imports one or more .HDP files into the template folder, asking for each name that already
    ''' exists, then reports the counts.
    ''' </summary>
    Private Sub HdButton10_Click(sender As Object, e As EventArgs) Handles HdButton10.Click
        ' 获取模版文件夹路径（与导出位置一致）
        Dim templatesFolder As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "template")

        ' 确保模版文件夹存在
        If Not Directory.Exists(templatesFolder) Then
            ' The folder is created first so the copies below have a target even on a fresh
            ' install.
            Directory.CreateDirectory(templatesFolder)
        End If

        ' 创建打开文件对话框
        Using openFileDialog As New OpenFileDialog()
            openFileDialog.Title = "选择HDP模版文件"
            ' Several files may be picked, and each is handled on its own by the loop below.
            openFileDialog.Multiselect = True  ' 允许多选
            openFileDialog.Filter = "HDP文件 (*.hdp)|*.hdp"
            openFileDialog.RestoreDirectory = True

            ' 显示对话框
            If openFileDialog.ShowDialog() = DialogResult.OK Then
                Try
                    ' 用于统计操作结果
                    Dim successCount As Integer = 0
                    ' Counts files that existed and were not copied; per-file failures are shown
                    ' but counted in neither total.
                    Dim skipCount As Integer = 0
                    ' Once either flag is set, later existing files are overwritten or skipped
                    ' without asking.
                    Dim overwriteAll As Boolean = False
                    Dim skipAll As Boolean = False

                    ' 处理所有选中的文件
                    For Each sourceFilePath As String In openFileDialog.FileNames
                        Try
                            ' 获取文件名和目标路径
                            Dim fileName As String = Path.GetFileName(sourceFilePath)
                            ' Only the file name is kept, so two sources with the same name in
                            ' different folders go to the same destination.
                            Dim destFilePath As String = Path.Combine(templatesFolder, fileName)

                            ' 检查文件是否已存在
                            If File.Exists(destFilePath) Then
                                ' 如果已经选择了"全部覆盖"或"全部跳过"，则直接处理
                                If overwriteAll Then
                                    ' With overwriteAll set, the existing file is replaced with no
                                    ' prompt.
                                    File.Copy(sourceFilePath, destFilePath, True)
                                    successCount += 1
                                    Continue For
                                End If

                                If skipAll Then
                                    skipCount += 1
                                    Continue For
                                End If

                                ' 询问用户是否覆盖此文件
                                Dim result As DialogResult = MessageBox.Show($"模版文件 '{fileName}' 已存在。" & vbCrLf & _
                                              "是否覆盖？" & vbCrLf & _
                                              "是(Y): 覆盖此文件" & vbCrLf & _
                                              "否(N): 跳过此文件",
                                              "文件已存在",
                                              MessageBoxButtons.YesNo,
                                              MessageBoxIcon.Question)

                                ' The prompt offers Yes and No; Yes overwrites and counts a
                                ' success, No skips and counts a skip.
                                Select Case result
                                    Case DialogResult.Yes
                                        File.Copy(sourceFilePath, destFilePath, True)
                                        successCount += 1
                                    Case DialogResult.No
                                        skipCount += 1
                                    Case DialogResult.Abort
                                        ' 停止检查直接覆盖所有
                                        File.Copy(sourceFilePath, destFilePath, True)
                                        successCount += 1
                                        overwriteAll = True
                                    Case DialogResult.Ignore
                                        ' 停止检查直接跳过所有
                                        skipCount += 1
                                        skipAll = True
                                End Select
                            Else
                                ' 文件不存在，直接复制
                                File.Copy(sourceFilePath, destFilePath)
                                ' New names are copied without the overwrite flag, so they are
                                ' counted straight away as successes.
                                successCount += 1
                            End If
                        Catch ex As System.Exception
                            ' A failure on one file shows a warning and the loop moves on to the
                            ' next file.
                            MessageBox.Show($"复制文件 {Path.GetFileName(sourceFilePath)} 失败: {ex.Message}",
                                    "错误",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning)
                        End Try
                    Next

                    ' 显示操作结果
                    MessageBox.Show("文件复制完成！" & vbCrLf &
                          $"成功复制: {successCount} 个文件" & vbCrLf &
                          $"跳过: {skipCount} 个文件",
                          "完成",
                          MessageBoxButtons.OK,
                          MessageBoxIcon.Information)

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    MessageBox.Show($"复制文件过程中发生错误: {ex.Message}",
                            "错误",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub
End Class
