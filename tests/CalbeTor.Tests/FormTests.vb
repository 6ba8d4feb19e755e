Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.StandIn
Imports CalbeTor

''' <summary>The setting dialogs save what their readers use; HDXX cuts the micro-joint gaps.</summary>
Public Class FormTests
    ''' <summary>A designer control, by its name.</summary>
    Private Shared Function Ctl(Of T)(f As Form, name As String) As T
        ' Designer controls are reached as non-public instance properties of the form's runtime
        ' type. A misspelt name makes GetProperty return Nothing, so GetValue fails with a
        ' NullReferenceException instead of yielding Nothing.
        Return CType(f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), T)
    End Function

    ''' <summary>Shows the form, types the value into the box and presses 确定; closing the main window it re-opens.</summary>
    Private Shared Sub SaveThrough(f As Form, box As TextBox, value As String)
        ' Showing first raises Load, so whatever the form puts in the box while loading is already
        ' there when the test's value replaces it.
        f.Show()
        box.Text = value
        Ctl(Of Button)(f, "HdButton13").PerformClick()
        ' The main window is found by form name. The null-conditional call does nothing when none
        ' is open, and closing it keeps it from lingering into later tests.
        Application.OpenForms("Form1")?.Close()
    End Sub

    <Fact>
    Public Sub Form15_saves_the_count_per_row()
        WithSettingFile(Sub()
                            Dim f As New Form15
                            SaveThrough(f, Ctl(Of TextBox)(f, "TextBox2"), "13")
                            Assert.Equal("13", Value("/Setting/Page15/@Pcount"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub Form6_with_both_end_boxes_cleared_saves_no_end_extension_for_JM()
        WithSettingFile(Sub()
                            ' Seeding STEN as 1 first means the false results below can only come
                            ' from the save, not from the value already stored.
                            Call New Setting().save("/Setting/Page6/EXlength/@STEN", "1")
                            Dim f As New Form6
                            f.Show()
                            Ctl(Of CheckBox)(f, "CheckBox11").Checked = False
                            Ctl(Of Button)(f, "HdButton13").PerformClick()
                            Application.OpenForms("Form1")?.Close()
                            ' A fresh drawing gives Sheet_Metal a document to work in before
                            ' parameter() reads the saved settings.
                            NewDrawing()
                            Dim sm As New valrirel.Sheet_Metal
                            sm.parameter()
                            Assert.False(sm.EXone)
                            Assert.False(sm.EXtwo)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Form18_saves_the_route_mode_that_jmk_reads()
        WithSettingFile(Sub()
                            Call New Setting().save("/Setting/Page18/@Tal", "2")
                            Dim f As New Form18
                            ' The box is found by the XPath in its Tag rather than by designer
                            ' name; Single fails the test unless exactly one box carries it.
                            Dim tal = f.Controls.OfType(Of TextBox)().Single(Function(b) CStr(b.Tag) = "/Setting/Page18/@Tal")
                            SaveThrough(f, tal, "1")
                            NewDrawing()
                            Dim r As New HdRouting.route_open
                            r.getpolyortext()       ' reads Page18, then the selection is cancelled
                            Assert.True(r.InRoute)
                            Assert.False(r.OutRo)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Form18_check_box_saves_1_or_0_and_jmk_takes_only_1_as_on()
        WithSettingFile(Sub()
                            ' Cnt is seeded with 5, neither 1 nor 0, so both the box and the
                            ' reader must treat any value but 1 as off.
                            Call New Setting().save("/Setting/Page18/@Cnt", "5")
                            Dim f As New Form18
                            f.Show()
                            Dim cnt = f.Controls.OfType(Of CheckBox)().Single(Function(b) CStr(b.Tag) = "/Setting/Page18/@Cnt")
                            Assert.False(cnt.Checked)
                            NewDrawing()
                            Dim r As New HdRouting.route_open
                            r.getpolyortext()       ' reads Page18, then the selection is cancelled
                            Assert.False(r.InHoleBend)
                            cnt.Checked = True
                            Ctl(Of Button)(f, "HdButton13").PerformClick()
                            Application.OpenForms("Form1")?.Close()
                            Assert.Equal("1", Value("/Setting/Page18/@Cnt"))
                            r.getpolyortext()
                            Assert.True(r.InHoleBend)
                        End Sub)
    End Sub

    <Fact>
    Public Sub Form1_template_preview_with_no_template_selected_says_so()
        WithSettingFile(Sub()
                            Dim f As New Form1
                            f.Show()
                            Ctl(Of ComboBox)(f, "ComboBox1").Items.Clear()
                            NewDrawing("")          ' Enter closes the message box
                            Host.WatchMessageBoxes()
                            Dim shown As String
                            Try
                                shown = Said(Sub() Ctl(Of Button)(f, "HdButton24").PerformClick())
                            Finally
                                f.Close()
                            End Try
                            Assert.Contains("[错误] 未选择模版", shown)
                            Assert.Null(Application.OpenForms("Form22"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub HDXX_cuts_a_gap_at_the_middle_of_each_side_of_a_closed_polyline()
        Dim db = NewDrawing()
        ' The rectangle's handle answers the selection prompt and 4 answers the next one. The
        ' expected pieces show 4 as the gap width: the 100-long bottom side has its middle at 50,
        ' so its gap runs from 48 to 52, and the 50-long right side's gap runs from 23 to 27.
        Host.Feed(Add(db, Poly(True, 0, 0, 100, 0, 100, 50, 0, 50)), "4")
        Call New MicroJoint().HDXX()
        ' Each polyline becomes its vertices as x,y text, plus closed when it is closed, so a
        ' surviving closed rectangle or a wrong vertex order shows up in the comparison.
        Dim pieces = All(Of Polyline)(db).Select(Function(p) String.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(Function(i) p.GetPoint2dAt(i).X & "," & p.GetPoint2dAt(i).Y)) & If(p.Closed, " closed", "")).ToArray()
        ' The result is four open pieces and no closed one. Each runs from one gap round a corner
        ' to the next, starting after the bottom gap and following the rectangle's vertex order.
        Assert.Equal({"52,0 100,0 100,23", "100,27 100,50 52,50", "48,50 0,50 0,27", "0,23 0,0 48,0"}, pieces)
    End Sub

    <Fact>
    Public Sub Form14_deleting_a_set_leaves_a_set_whose_name_begins_with_its_name_and_a_dot()
        Dim sides = {"upper", "lower", "left", "right"}
        ' Each side folder gets the set t and a set t.x whose name begins with t and a dot, eight
        ' empty files in all.
        Dim files = sides.SelectMany(Function(s) {IO.Path.Combine(Dir, s, "t.HDs"), IO.Path.Combine(Dir, s, "t.x.HDs")}).ToArray()
        Try
            For Each file In files
                IO.File.WriteAllText(file, "")
            Next
            NewDrawing("")          ' Enter answers the question with 是
            Host.WatchMessageBoxes()
            Dim f As New Form14
            f.Show()
            Try
                ' The panel's one button tagged t deletes the set t; Single fails the test if the
                ' panel or that button is not unique.
                f.Controls.OfType(Of Panel)().Single().Controls.OfType(Of Button)().Single(Function(b) CStr(b.Tag) = "t").PerformClick()
            Finally
                f.Close()
            End Try
            ' Only the four t.x files may remain, in side order, so the delete matched the exact
            ' set name and not its prefix.
            Assert.Equal(sides.Select(Function(s) IO.Path.Combine(Dir, s, "t.x.HDs")), files.Where(AddressOf IO.File.Exists))
        Finally
            For Each file In files
                IO.File.Delete(file)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Form2_closed_with_Cancel_stops_watching_the_profile_files()
        Dim f As New Form2
        f.Show()
        Ctl(Of Button)(f, "HdButton14").PerformClick()
        Application.OpenForms("Form1")?.Close()
        Dim w = CType(GetType(Form2).GetField("watcher1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), IO.FileSystemWatcher)
        Assert.Throws(Of ObjectDisposedException)(Sub() w.EnableRaisingEvents = True)   ' disposed, so no later file change reaches the closed form
    End Sub

    <Fact>
    Public Sub Form21_import_that_cannot_copy_a_template_says_so_instead_of_throwing()
        Dim src = IO.Path.Combine(IO.Path.GetTempPath(), "t.hdp")
        IO.File.WriteAllText(src, "")
        NewDrawing("", "")                      ' Enter closes the failure box and the summary box
        Host.WatchMessageBoxes()
        ' The file dialog is modal and blocks inside the click below. A WinForms timer ticks on
        ' the UI thread during the modal loop, so it drives the dialog every 100 ms; typed counts
        ' the Open clicks.
        Dim t As New Timer With {.Interval = 100}, typed = 0
        AddHandler t.Tick, Sub()
                               Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.GetType().Name = "DialogForm")
                               If dlg Is Nothing Then Return
                               ' the folder first, then the file in it, as a user types them
                               dlg.Controls.OfType(Of ComboBox)().Single(Function(c) c.GetType() = GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = If(typed = 0, IO.Path.GetDirectoryName(src), "t.hdp")
                               dlg.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Open").PerformClick()
                               typed += 1
                               If typed < 2 Then Return
                               t.Stop()
                               IO.File.Delete(src)    ' picked, then gone (a drive taken out), so the copy fails
                           End Sub
        ' The timer starts before the click because the click does not return until the dialog
        ' closes.
        t.Start()
        Dim f As New Form21
        Try
            f.Show()
            ' No assertion follows: the test passes when the import returns without throwing and
            ' the queued Enters close its two boxes.
            Ctl(Of Button)(f, "HdButton10").PerformClick()
        Finally
            t.Stop()
            f.Close()
            Application.OpenForms("Form1")?.Close()
        End Try
    End Sub
End Class
