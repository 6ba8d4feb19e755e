Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Edits four point profiles stored next to the assembly as hex text of encrypted lines. It shows
''' each profile's span and loads the option checkboxes from /Setting/Page2 attributes. G_up,
''' G_lower, G_left and G_right each decode one file, refill that side's point list and extreme
''' points, and return the rounded span. File watchers and the group box Paint handlers re-read the
''' same files when they change or repaint. The OK button saves the options, stops the watchers, and
''' for each side whose entered span differs from the file calls Save_*. Save_* shifts the run of
''' points at one extreme by the difference and rewrites the file with its depth entries, so it
''' depends on the lists and extremes its G_* call has just refreshed.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' Folder of the running assembly; each profile path is built beneath it as
    ''' &lt;side&gt;\Public\&lt;side&gt;.HDs, and the constructor, watchers and Paint handlers all
    ''' take their paths from it.
    ''' </summary>
    Public dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
    ''' <summary>
    ''' These are extreme points from the last G_up, G_left, G_right or G_lower call. Save_* uses
    ''' them to find the run of points to move, so they must come from a fresh read of the same
    ''' file.
    ''' </summary>
    Public up_maxY As Point3d
    Public up_minY As Point3d
    Public up_maxX As Point3d
    Public up_minX As Point3d
    ''' <summary>
    ''' Save_left and Save_right test each point's Y against these minimum and maximum fields by
    ''' exact equality, which works because the fields are copies of elements of the same list.
    ''' </summary>
    Public left_maxY As Point3d
    Public left_minY As Point3d
    Public left_maxX As Point3d
    Public left_minX As Point3d
    Public right_maxY As Point3d
    Public right_minY As Point3d
    Public right_maxX As Point3d
    Public right_minX As Point3d
    ''' <summary>
    ''' Save_up and Save_lower read the X extremes of their side, since upper and lower spans are
    ''' measured along X.
    ''' </summary>
    Public lower_minY As Point3d
    Public lower_maxY As Point3d
    Public lower_minX As Point3d
    Public lower_maxX As Point3d
    ''' <summary>
    ''' Each list holds one profile's point lines in file order and is cleared and refilled by its
    ''' G_* call. The Save_* scans store indices into it, so those indices match the file only while
    ''' nothing rewrites it in between.
    ''' </summary>
    Public right_points As New List(Of Point3d)
    Public left_points As New List(Of Point3d)
    Public lower_points As New List(Of Point3d)
    Public up_points As New List(Of Point3d)
    ''' <summary>
    ''' There is one watcher per profile file. Each is created in InitFileWatcher during Load and
    ''' disposed both when OK is pressed and when the form closes.
    ''' </summary>
    Private watcher1 As FileSystemWatcher
    Private watcher2 As FileSystemWatcher
    Private watcher3 As FileSystemWatcher
    Private watcher4 As FileSystemWatcher
    ''' <summary>
    ''' Each HDControl receives its profile path in New and is placed inside its group box by
    ''' loadccl; upper and lower share one wide, short layout, and left and right share a narrow,
    ''' tall one.
    ''' </summary>
    Dim UControl As HDControl
    Dim DControl As HDControl
    Dim LControl As HDControl
    Dim RControl As HDControl
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each G_* call reads and decrypts one profile file, so a missing or unreadable file makes
        ' Load throw.
        InitFileWatcher()
        ' Besides filling the text box, each G_* call refills its side's point list and extreme
        ' fields, so all four are current before any Save_* can run.
        TextBox2.Text = G_up()
        TextBox1.Text = G_lower()
        TextBox3.Text = G_left()
        TextBox4.Text = G_right()
        ' Text settings go into the boxes exactly as stored, with no numeric check, and are saved
        ' back the same way by the OK handler.
        TextBox5.Text = GETvalue("Back3size")
        TextBox6.Text = GETvalue("UNdepthvalue")
        TextBox7.Text = GETvalue("Back3sizeCT")
        ' A Back value outside "1" to "4", including an empty one, matches no case and leaves that
        ' whole group unchecked.
        Dim value6 As String = GETvalue("Back")
        ' Setting Checked raises the CheckedChanged handlers, which clear the other boxes of the
        ' same group.
        Select Case value6
            Case "1"
                CheckBox1.Checked = True
            Case "2"
                CheckBox7.Checked = True
            Case "3"
                CheckBox3.Checked = True
            Case "4"
                CheckBox2.Checked = True
        End Select
        ' Backsize maps the same way: "3", for example, checks CheckBox8, and an unknown value
        ' leaves all four boxes unchecked.
        Dim value5 As String = GETvalue("Backsize")
        Select Case value5
            Case "1"
                CheckBox4.Checked = True
            Case "2"
                CheckBox5.Checked = True
            Case "3"
                CheckBox8.Checked = True
            Case "4"
                CheckBox15.Checked = True
        End Select
        ' Any Usebk value other than "1" leaves CheckBox10 unchecked; Splice and UNdepth below
        ' follow the same rule.
        If GETvalue("Usebk") = "1" Then
            CheckBox10.Checked = True
        Else
            CheckBox10.Checked = False
        End If
        If GETvalue("Splice") = "1" Then
            CheckBox14.Checked = True
        Else
            CheckBox14.Checked = False
        End If
        ' Checking CheckBox9 here raises its CheckedChanged, which disables the four per-side
        ' depth boxes as soon as the form is loaded.
        If GETvalue("UNdepth") = "1" Then
            CheckBox9.Checked = True
        Else
            CheckBox9.Checked = False
        End If
        ' Usebkty "1" checks CheckBox11 and "2" checks CheckBox12; any other value leaves both
        ' unchecked.
        Dim value10 As String = GETvalue("Usebkty")
        Select Case value10
            Case "1"
                CheckBox11.Checked = True
            Case "2"
                CheckBox12.Checked = True
        End Select
        ' Splice is read a second time. "1" sets CheckBox14 again, which is no change and raises
        ' nothing, while "2" checks CheckBox13, whose handler clears CheckBox14.
        Dim value7 As String = GETvalue("Splice")
        Select Case value7
            Case "1"
                CheckBox14.Checked = True
            Case "2"
                CheckBox13.Checked = True
        End Select
        ' CheckedChanged fires only on a change, and CheckBox10 starts unchecked, so setting it
        ' False above raises nothing. The clip options are therefore disabled here directly.
        If CheckBox10.Checked = False Then
            CheckBox11.Enabled = False
            CheckBox12.Enabled = False
        End If
        ' loadccl needs the HDControls created in New and the group box sizes set by
        ' InitializeComponent.
        loadccl()
        ' The font and icon are applied last, after loadccl has added the HDControls to their
        ' group boxes.
        Dim hds As New hdstart
        hds.SetSmoothFontForControls(Me)
        Me.Icon = hds.GETicon()
        Me.AutoScaleMode = AutoScaleMode.Dpi
    End Sub
    ''' <summary>
    ''' All four controls take their sizes from GroupBox1, so this layout relies on GroupBox2 to
    ''' GroupBox4 having the same size as GroupBox1.
    ''' </summary>
    Private Sub loadccl()
        ' Sizes are fractions of the 311 x 508 group box: ccw 260, cch 50, lrw 50, lrh 260, cclY
        ' 150 and lrlY 75, which gives cclX 25.5 and lrlX 130.5. Point and Size take Integers, so
        ' these Doubles are rounded on conversion.
        Dim ccw As Double = GroupBox1.Size.Width * 0.8360128617363344
        Dim cch As Double = GroupBox1.Size.Height * 0.0984251968503937
        Dim lrw As Double = GroupBox1.Size.Width * 0.1607717041800643
        Dim lrh As Double = GroupBox1.Size.Height * 0.5118110236220472
        Dim cclX As Double = (GroupBox1.Size.Width - ccw) / 2
        Dim cclY As Double = GroupBox1.Size.Height * 0.2952755905511811
        Dim lrlX As Double = (GroupBox1.Size.Width - lrw) / 2
        Dim lrlY As Double = GroupBox1.Size.Height * 0.14763779527559054
        ' Upper and lower controls sit at the same spot in their boxes, centered horizontally at
        ' cclY; left and right are centered horizontally at lrlY.
        UControl.Location = New Point(cclX, cclY)
        UControl.Size = New Size(ccw, cch)
        GroupBox1.Controls.Add(UControl)

        DControl.Location = New Point(cclX, cclY)
        DControl.Size = New Size(ccw, cch)
        GroupBox2.Controls.Add(DControl)

        LControl.Location = New Point(lrlX, lrlY)
        LControl.Size = New Size(lrw, lrh)
        GroupBox3.Controls.Add(LControl)

        RControl.Location = New Point(lrlX, lrlY)
        RControl.Size = New Size(lrw, lrh)
        GroupBox4.Controls.Add(RControl)
    End Sub
    ''' <summary>
    ''' Field initializers, including dllDirectory, run before this body, so these paths are already
    ''' rooted. The HDControls exist before InitializeComponent and are placed by loadccl during
    ''' Load.
    ''' </summary>
    Public Sub New()
        ' Each control is given the same path that the matching watcher, G_* reader and Paint
        ' handler use.
        UControl = New HDControl(Path.Combine(dllDirectory, "upper\Public\upper.HDs"))
        DControl = New HDControl(Path.Combine(dllDirectory, "lower\Public\lower.HDs"))
        LControl = New HDControl(Path.Combine(dllDirectory, "left\Public\left.HDs"))
        RControl = New HDControl(Path.Combine(dllDirectory, "right\Public\right.HDs"))
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Each watcher covers one profile file and reacts only to last-write changes.
    ''' </summary>
    Private Sub InitFileWatcher()
        watcher1 = New FileSystemWatcher()
        ' Path gets the folder and Filter the bare file name, both split from one full path, so
        ' this watcher reports only that single file.
        watcher1.Path = Path.GetDirectoryName(Path.Combine(dllDirectory, "upper\Public\upper.HDs"))
        watcher1.Filter = Path.GetFileName(Path.Combine(dllDirectory, "upper\Public\upper.HDs"))
        ' Only Changed is handled, and with LastWrite as the only filter it follows content
        ' writes. One save can raise it more than once, and each time the handler rereads the
        ' file.
        watcher1.NotifyFilter = NotifyFilters.LastWrite
        AddHandler watcher1.Changed, AddressOf OnFile1Changed
        ' Raising is switched on only after the handler has been attached.
        watcher1.EnableRaisingEvents = True
        watcher2 = New FileSystemWatcher()
        watcher2.Path = Path.GetDirectoryName(Path.Combine(dllDirectory, "lower\Public\lower.HDs"))
        watcher2.Filter = Path.GetFileName(Path.Combine(dllDirectory, "lower\Public\lower.HDs"))
        watcher2.NotifyFilter = NotifyFilters.LastWrite
        AddHandler watcher2.Changed, AddressOf OnFile2Changed
        watcher2.EnableRaisingEvents = True
        watcher3 = New FileSystemWatcher()
        watcher3.Path = Path.GetDirectoryName(Path.Combine(dllDirectory, "left\Public\left.HDs"))
        watcher3.Filter = Path.GetFileName(Path.Combine(dllDirectory, "left\Public\left.HDs"))
        watcher3.NotifyFilter = NotifyFilters.LastWrite
        AddHandler watcher3.Changed, AddressOf OnFile3Changed
        watcher3.EnableRaisingEvents = True
        watcher4 = New FileSystemWatcher()
        watcher4.Path = Path.GetDirectoryName(Path.Combine(dllDirectory, "right\Public\right.HDs"))
        watcher4.Filter = Path.GetFileName(Path.Combine(dllDirectory, "right\Public\right.HDs"))
        watcher4.NotifyFilter = NotifyFilters.LastWrite
        AddHandler watcher4.Changed, AddressOf OnFile4Changed
        watcher4.EnableRaisingEvents = True
    End Sub
    Private Sub OnFile1Changed(ByVal source As Object, ByVal e As FileSystemEventArgs)
        ' Changed runs on a thread-pool thread and can be raised while the writer still has the
        ' file open. The handler waits briefly before reading, then moves the text update onto the
        ' UI thread.
        System.Threading.Thread.Sleep(100)
        Try
            ' Invoke blocks until the UI thread has run G_up. An exception thrown there is passed
            ' back through Invoke and lands in the empty Catch, so TextBox2 keeps its previous
            ' text.
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub()
                                                ' G_up also refills up_points and the up_* extremes
                                                ' here, on the UI thread, which is the same thread
                                                ' the OK handler and Save_up run on.
                                                TextBox2.Text = G_up()
                                            End Sub))
            Else
                TextBox2.Text = G_up()
            End If
            ' Invalidating the group box reruns its Paint handler, which re-reads the file and
            ' refreshes the depth-tool status.
            GroupBox1.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The lower, left and right handlers repeat OnFile1Changed, each for its own file, text box
    ''' and group box.
    ''' </summary>
    Private Sub OnFile2Changed(ByVal source As Object, ByVal e As FileSystemEventArgs)
        System.Threading.Thread.Sleep(100)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub()
                                                TextBox1.Text = G_lower()
                                            End Sub))
            Else
                TextBox1.Text = G_lower()
            End If
            GroupBox2.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub OnFile3Changed(ByVal source As Object, ByVal e As FileSystemEventArgs)
        System.Threading.Thread.Sleep(100)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub()
                                                TextBox3.Text = G_left()
                                            End Sub))
            Else
                TextBox3.Text = G_left()
            End If
            GroupBox3.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub OnFile4Changed(ByVal source As Object, ByVal e As FileSystemEventArgs)
        System.Threading.Thread.Sleep(100)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub()
                                                TextBox4.Text = G_right()
                                            End Sub))
            Else
                TextBox4.Text = G_right()
            End If
            GroupBox4.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    Public Function G_left() As String
        ' The path is rebuilt from the assembly location instead of dllDirectory; both name the
        ' same folder.
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "left\Public\left.HDs"))
        ' The file holds hex text, two characters per byte, so a 10-character file gives 5 bytes.
        ' An odd length makes the last Substring call throw.
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            ' Base-16 parsing accepts upper or lower case, so "3F" and "3f" give the same byte; a
            ' pair that is not hex throws FormatException.
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        ' The decoded bytes are read as UTF-8 to get back the ciphertext string that
        ' HDkey.DecryptString takes; Save_* produce it in the opposite order.
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        ' Splitting on Environment.NewLine matches the AppendLine endings used when the file is
        ' written.
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' Clearing first makes the list reflect only this read. If a parse below throws, the list
        ' stays partly filled while the extreme fields still hold the previous read.
        left_points.Clear()
        For Each line As String In lines
            ' Lines that are not point lines, such as the depth entries, fail this pattern and are
            ' skipped.
            Dim pattern As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)
            If found.Success Then
                ' The invariant culture keeps '.' as the decimal point whatever the system locale.
                ' A captured value such as "1..2" matches the pattern but still makes Double.Parse
                ' throw.
                Dim x As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(found.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                left_points.Add(pt)
            End If
        Next
        ' If no line matched, the list is empty and indexing element 0 throws.
        left_maxY = left_points(0)
        left_minY = left_points(0)
        left_maxX = left_points(0)
        left_minX = left_points(0)
        ' Strict comparisons mean ties keep the earliest point. With Y values 3, 0, 0, left_minY
        ' is the point at index 1, and the Save_left scan relies only on the Y value of that
        ' point.
        For Each pt In left_points
            If pt.Y > left_maxY.Y Then
                left_maxY = pt
            End If
            If pt.Y < left_minY.Y Then
                left_minY = pt
            End If
            If pt.X > left_maxX.X Then
                left_maxX = pt
            End If
            If pt.X < left_minX.X Then
                left_minX = pt
            End If
        Next
        ' Left and right depth is the Y span. The rounded Double is returned as text, so callers
        ' compare strings.
        G_left = Math.Round(left_maxY.Y - left_minY.Y, 2)
    End Function
    ''' <summary>
    ''' Works like G_left for right.HDs and right_points. Example: Y values 2 and 20.456 give
    ''' 18.456, rounded to 18.46. The Double becomes text through the current culture, the same
    ''' culture CDbl uses when Save_right reads it back.
    ''' </summary>
    Public Function G_right() As String
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "right\Public\right.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        right_points.Clear()
        For Each line As String In lines
            Dim pattern As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)
            If found.Success Then
                Dim x As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(found.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                right_points.Add(pt)
            End If
        Next
        ' As in G_left, at least one point line must match, or indexing element 0 throws.
        right_maxY = right_points(0)
        right_minY = right_points(0)
        right_maxX = right_points(0)
        right_minX = right_points(0)
        For Each pt In right_points
            If pt.Y > right_maxY.Y Then
                right_maxY = pt
            End If
            If pt.Y < right_minY.Y Then
                right_minY = pt
            End If
            If pt.X > right_maxX.X Then
                right_maxX = pt
            End If
            If pt.X < right_minX.X Then
                right_minX = pt
            End If
        Next
        G_right = Math.Round(right_maxY.Y - right_minY.Y, 2)
    End Function
    ''' <summary>
    ''' Works like G_left for upper.HDs but returns the X span. Points at X 100 and 700.5, for
    ''' example, give "600.5".
    ''' </summary>
    Public Function G_up() As String
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "upper\Public\upper.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        up_points.Clear()
        For Each line As String In lines
            Dim pattern As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)
            If found.Success Then
                Dim x As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(found.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                up_points.Add(pt)
            End If
        Next
        up_maxY = up_points(0)
        up_minY = up_points(0)
        up_maxX = up_points(0)
        up_minX = up_points(0)
        ' Ties again keep the earliest point, and Save_up's forward scan starts from the first
        ' index whose X equals up_minX.X.
        For Each pt In up_points
            If pt.Y > up_maxY.Y Then
                up_maxY = pt
            End If
            If pt.Y < up_minY.Y Then
                up_minY = pt
            End If
            If pt.X > up_maxX.X Then
                up_maxX = pt
            End If
            If pt.X < up_minX.X Then
                up_minX = pt
            End If
        Next
        ' Upper and lower depth is the X span, unlike left and right.
        G_up = Math.Round(up_maxX.X - up_minX.X, 2)
    End Function
    ''' <summary>
    ''' Works like G_up for lower.HDs, returning the X span rounded to two places as text.
    ''' </summary>
    Public Function G_lower() As String
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "lower\Public\lower.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        lower_points.Clear()
        For Each line As String In lines
            Dim pattern As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)
            If found.Success Then
                Dim x As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(found.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                lower_points.Add(pt)
            End If
        Next
        ' The extremes are assigned in a different order than in the other readers. The strict
        ' comparisons still keep the first point found at each extreme.
        lower_minY = lower_points(0)
        lower_maxY = lower_points(0)
        lower_minX = lower_points(0)
        lower_maxX = lower_points(0)
        For Each pt In lower_points
            If pt.Y < lower_minY.Y Then
                lower_minY = pt
            End If
            If pt.Y > lower_maxY.Y Then
                lower_maxY = pt
            End If
            If pt.X < lower_minX.X Then
                lower_minX = pt
            End If
            If pt.X > lower_maxX.X Then
                lower_maxX = pt
            End If
        Next
        G_lower = Math.Round(lower_maxX.X - lower_minX.X, 2)
    End Function
    ''' <summary>
    ''' Every repaint re-reads and decrypts upper.HDs. The circle is lime when at least one
    ''' position/value line exists and red otherwise, and Label8 shows the count.
    ''' </summary>
    Private Sub GroupBox1_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox1.Paint
        ' Like G_up, this throws if the file is missing or its hex text is malformed, and such an
        ' exception is raised while the box is being painted.
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(dllDirectory, "upper\Public\upper.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}
        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' Only the number of parsed entries is used below, to choose the circle colour and the
        ' label text.
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            ' Point lines do not match this pattern. A file holding only point lines therefore
            ' yields a count of 0 and the red, not-configured state.
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim g As Graphics = e.Graphics
        Dim circleColor As Color
        Dim msg As String
        If deepValues.Count > 0 Then
            circleColor = Color.Lime
            ' With three position/value lines, for example, the label shows the configured message
            ' followed by " * 3".
            msg = "已配置加深刀" & " * " & CStr(deepValues.Count)
        Else
            circleColor = Color.Red
            msg = "未配置加深刀"
        End If
        ' The DPI is read from a Graphics created for the form itself, while drawing goes to the
        ' group box's e.Graphics; g2 is used only for that reading.
        Dim g2 As Graphics = CreateGraphics()

        ' 获取当前屏幕的DPI缩放因子
        Dim dpiScaleX As Single = g2.DpiX / 96 ' 96 DPI为标准100%缩放
        ' Coordinates are given in 96-DPI units. At 144 DPI the scale is 1.5, so the 15-unit
        ' circle at (65, 464) is drawn 22.5 wide at (97.5, 696).
        Dim dpiScaleY As Single = g2.DpiY / 96 ' 96 DPI为标准100%缩放

        ' 绘制圆
        Using circleBrush As SolidBrush = New SolidBrush(circleColor)
            ' Drawing through the group box's own Graphics places the circle relative to that
            ' box's client area, not the form.
            g.FillEllipse(circleBrush, 65 * dpiScaleX, 464 * dpiScaleY, 15 * dpiScaleX, 15 * dpiScaleY)
        End Using
        ' Only g2 is disposed here, because e.Graphics belongs to the paint event.
        g2.Dispose()
        ' The label is set on every repaint, so an Invalidate from a watcher handler refreshes
        ' both the circle and this text.
        Label8.Text = msg
    End Sub
    ''' <summary>
    ''' This matches GroupBox1_Paint, for lower.HDs and Label2.
    ''' </summary>
    Private Sub GroupBox2_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox2.Paint
        ' The steps match GroupBox1_Paint, so a change to the file format or the drawing has to be
        ' made in all four Paint handlers.
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(dllDirectory, "lower\Public\lower.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}
        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim g As Graphics = e.Graphics
        Dim circleColor As Color
        Dim msg As String
        If deepValues.Count > 0 Then
            circleColor = Color.Lime
            msg = "已配置加深刀" & " * " & CStr(deepValues.Count)
        Else
            circleColor = Color.Red
            msg = "未配置加深刀"
        End If
        Dim g2 As Graphics = CreateGraphics()

        ' 获取当前屏幕的DPI缩放因子
        Dim dpiScaleX As Single = g2.DpiX / 96 ' 96 DPI为标准100%缩放
        Dim dpiScaleY As Single = g2.DpiY / 96 ' 96 DPI为标准100%缩放

        ' 绘制圆
        Using circleBrush As SolidBrush = New SolidBrush(circleColor)
            g.FillEllipse(circleBrush, 65 * dpiScaleX, 464 * dpiScaleY, 15 * dpiScaleX, 15 * dpiScaleY)
        End Using
        g2.Dispose()
        Label2.Text = msg
    End Sub
    ''' <summary>
    ''' This matches GroupBox1_Paint, for left.HDs and Label4.
    ''' </summary>
    Private Sub GroupBox3_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox3.Paint
        ' This reads left.HDs and so shares the file-format rules of G_left and Save_left.
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(dllDirectory, "left\Public\left.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}
        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim g As Graphics = e.Graphics
        Dim circleColor As Color
        Dim msg As String
        If deepValues.Count > 0 Then
            circleColor = Color.Lime
            msg = "已配置加深刀" & " * " & CStr(deepValues.Count)
        Else
            circleColor = Color.Red
            msg = "未配置加深刀"
        End If
        Dim g2 As Graphics = CreateGraphics()

        ' 获取当前屏幕的DPI缩放因子
        Dim dpiScaleX As Single = g2.DpiX / 96 ' 96 DPI为标准100%缩放
        Dim dpiScaleY As Single = g2.DpiY / 96 ' 96 DPI为标准100%缩放

        ' 绘制圆
        Using circleBrush As SolidBrush = New SolidBrush(circleColor)
            g.FillEllipse(circleBrush, 65 * dpiScaleX, 464 * dpiScaleY, 15 * dpiScaleX, 15 * dpiScaleY)
        End Using
        g2.Dispose()
        Label4.Text = msg
    End Sub
    ''' <summary>
    ''' This matches GroupBox1_Paint, for right.HDs and Label6.
    ''' </summary>
    Private Sub GroupBox4_Paint(sender As Object, e As PaintEventArgs) Handles GroupBox4.Paint
        ' This reads right.HDs, the same file that G_right and Save_right read and write.
        Dim encryptedLines As String = System.IO.File.ReadAllText(Path.Combine(dllDirectory, "right\Public\right.HDs"))
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}
        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)
            If found.Success Then
                Dim pos As Double = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim g As Graphics = e.Graphics
        Dim circleColor As Color
        Dim msg As String
        If deepValues.Count > 0 Then
            circleColor = Color.Lime
            msg = "已配置加深刀" & " * " & CStr(deepValues.Count)
        Else
            circleColor = Color.Red
            msg = "未配置加深刀"
        End If
        Dim g2 As Graphics = CreateGraphics()

        ' 获取当前屏幕的DPI缩放因子
        Dim dpiScaleX As Single = g2.DpiX / 96 ' 96 DPI为标准100%缩放
        Dim dpiScaleY As Single = g2.DpiY / 96 ' 96 DPI为标准100%缩放

        ' 绘制圆
        Using circleBrush As SolidBrush = New SolidBrush(circleColor)
            g.FillEllipse(circleBrush, 65 * dpiScaleX, 464 * dpiScaleY, 15 * dpiScaleX, 15 * dpiScaleY)
        End Using
        g2.Dispose()
        Label6.Text = msg
    End Sub
    ''' <summary>
    ''' Settings are attributes under /Setting/Page2, and the key is the attribute name.
    ''' </summary>
    Private Function GETvalue(ByVal key As String) As String
        ' Each call makes its own Setting object and returns the attribute as a string, which
        ' callers compare with literals such as "1".
        Dim set1 As New Setting
        GETvalue = set1.GETSETstring("/Setting/Page2/@" & key)
    End Function
    ''' <summary>
    ''' Closing stops the four profile watchers, however the form was closed, then reopens the
    ''' custom form through hdstart; only AutoCAD runtime exceptions from that call are ignored.
    ''' </summary>
    Private Sub Form2_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The null-conditional call covers watchers that were never created. The OK handler may
        ' already have disposed them, in which case they are disposed again here.
        For Each w In {watcher1, watcher2, watcher3, watcher4}
            w?.Dispose()
        Next
        Try
            ' An exception of any other type leaves this handler before Form1's reference below is
            ' cleared.
            Dim ccl As New hdstart
            ccl.ShowCustomForm1()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ' This assumes Form1 is open; it clears Form1's reference to this window.
        Dim formA As Form1 = CType(System.Windows.Forms.Application.OpenForms("Form1"), Form1)
        formA.form2Instance = Nothing
    End Sub
    ''' <summary>
    ''' This is the write counterpart of GETvalue: one attribute under /Setting/Page2 per call,
    ''' through a new Setting object each time.
    ''' </summary>
    Private Sub SaveValue(ByVal key As String, ByVal value As String)
        Dim set1 As New Setting
        set1.save("/Setting/Page2/@" & key, value)
    End Sub
    ''' <summary>
    ''' CheckBox14 and CheckBox13 exclude each other, and leaving both unchecked is allowed.
    ''' </summary>
    Private Sub CheckBox14_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox14.CheckedChanged
        If CheckBox14.Checked = True Then
            ' Clearing the other box raises its CheckedChanged, which acts only when its box
            ' becomes checked, so the two handlers do not call each other in a loop.
            CheckBox13.Checked = False
        End If
    End Sub
    Private Sub CheckBox13_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox13.CheckedChanged
        If CheckBox13.Checked = True Then
            CheckBox14.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' CheckBox1, 7, 3 and 2 form one exclusive group, stored as Back values 1, 2, 3 and 4.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            ' Each cleared box raises its own handler, which does nothing because it reacts only
            ' to becoming checked. At most one box of the group stays checked.
            CheckBox7.Checked = False
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked = True Then
            CheckBox7.Checked = False
            CheckBox2.Checked = False
            CheckBox1.Checked = False
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            CheckBox7.Checked = False
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged
        If CheckBox7.Checked = True Then
            CheckBox2.Checked = False
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' CheckBox4, 5, 8 and 15 form one exclusive group, stored as Backsize values 1, 2, 3 and 4.
    ''' </summary>
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            ' This group follows the same pattern as the Back group: checking one box clears the
            ' other three, and their handlers then do nothing.
            CheckBox5.Checked = False
            CheckBox8.Checked = False
            CheckBox15.Checked = False
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = True Then
            CheckBox4.Checked = False
            CheckBox8.Checked = False
            CheckBox15.Checked = False
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked = True Then
            CheckBox5.Checked = False
            CheckBox4.Checked = False
            CheckBox15.Checked = False
        End If
    End Sub

    Private Sub CheckBox15_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox15.CheckedChanged
        If CheckBox15.Checked = True Then
            CheckBox5.Checked = False
            CheckBox8.Checked = False
            CheckBox4.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The clip choices can be used only while clips are on. When disabled they keep their checked
    ''' state, and the OK handler still saves it.
    ''' </summary>
    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged
        ' Only Enabled changes here, so CheckBox11 and CheckBox12 keep whichever state they had.
        If CheckBox10.Checked = False Then
            CheckBox11.Enabled = False
            CheckBox12.Enabled = False
        Else
            CheckBox11.Enabled = True
            CheckBox12.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' CheckBox11 and CheckBox12 exclude each other, stored as Usebkty 1 or 2.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked = True Then
            ' Leaving both unchecked is possible, and then the OK handler writes no Usebkty value.
            CheckBox12.Checked = False
        End If
    End Sub

    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged
        If CheckBox12.Checked = True Then
            CheckBox11.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Each option group is saved only when one of its boxes is checked; with none checked, the
    ''' stored value stays as it was. UNdepth and Usebk are always written.
    ''' </summary>
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        ' The exclusive-group handlers keep at most one box per group checked, so at most one
        ' write per key happens in each group below.
        If CheckBox14.Checked = True Then
            SaveValue("Splice", "1")
        End If
        If CheckBox13.Checked = True Then
            SaveValue("Splice", "2")
        End If
        ' CheckBox9 here is the uniform-depth switch whose TextBox6 value is also copied into the
        ' per-side boxes further down.
        If CheckBox9.Checked = True Then
            SaveValue("UNdepth", "1")
        Else
            SaveValue("UNdepth", "0")
        End If
        If CheckBox1.Checked = True Then
            SaveValue("Back", "1")
        End If
        If CheckBox7.Checked = True Then
            SaveValue("Back", "2")
        End If
        If CheckBox3.Checked = True Then
            SaveValue("Back", "3")
        End If
        If CheckBox2.Checked = True Then
            SaveValue("Back", "4")
        End If
        If CheckBox4.Checked = True Then
            SaveValue("Backsize", "1")
        End If
        If CheckBox5.Checked = True Then
            SaveValue("Backsize", "2")
        End If
        If CheckBox8.Checked = True Then
            SaveValue("Backsize", "3")
        End If
        If CheckBox15.Checked = True Then
            SaveValue("Backsize", "4")
        End If
        If CheckBox10.Checked = True Then
            SaveValue("Usebk", "1")
        Else
            SaveValue("Usebk", "0")
        End If
        ' CheckBox11 and CheckBox12 are saved from their Checked state even while CheckBox10 is
        ' off and they are disabled.
        If CheckBox11.Checked = True Then
            SaveValue("Usebkty", "1")
        End If
        If CheckBox12.Checked = True Then
            SaveValue("Usebkty", "2")
        End If
        ' Text box values are saved exactly as typed, with no numeric check.
        SaveValue("Back3sizeCT", TextBox7.Text)
        SaveValue("Back3size", TextBox5.Text)
        SaveValue("UNdepthvalue", TextBox6.Text)
        ' The watchers are shut down before the files are rewritten below, so those writes do not
        ' raise Changed events back into this form.
        If Not watcher1 Is Nothing Then
            ' Events are switched off and the handler detached before Dispose, which ends this
            ' watcher for the rest of the form's life.
            watcher1.EnableRaisingEvents = False
            RemoveHandler watcher1.Changed, AddressOf OnFile1Changed
            watcher1.Dispose()
        End If
        If Not watcher2 Is Nothing Then
            watcher2.EnableRaisingEvents = False
            RemoveHandler watcher2.Changed, AddressOf OnFile2Changed
            watcher2.Dispose()
        End If
        If Not watcher3 Is Nothing Then
            watcher3.EnableRaisingEvents = False
            RemoveHandler watcher3.Changed, AddressOf OnFile2Changed
            watcher3.Dispose()
        End If
        If Not watcher4 Is Nothing Then
            watcher4.EnableRaisingEvents = False
            RemoveHandler watcher4.Changed, AddressOf OnFile2Changed
            watcher4.Dispose()
        End If
        ' With uniform depth checked, all four boxes take TextBox6 first, so every file whose span
        ' differs from it is rewritten.
        If CheckBox9.Checked = True Then
            ' UNdepthvalue was saved from TextBox6 just above, so after this copy the four side
            ' keys below hold the same text as UNdepthvalue.
            TextBox2.Text = TextBox6.Text
            TextBox1.Text = TextBox6.Text
            TextBox3.Text = TextBox6.Text
            TextBox4.Text = TextBox6.Text
        End If
        ' The per-side depths are saved before any file is rewritten, so these keys are already
        ' updated if a Save_* call below throws.
        SaveValue("Rdepth", TextBox4.Text)
        SaveValue("Ldepth", TextBox3.Text)
        SaveValue("Ddepth", TextBox1.Text)
        SaveValue("Udepth", TextBox2.Text)
        ' The comparison is textual, so "18.0" differs from "18" and triggers a rewrite even
        ' though the value is the same. G_up also refreshes up_points and the extremes that
        ' Save_up reads.
        If Not TextBox2.Text = G_up() Then
            ' Save_up reads the file again itself. A non-numeric TextBox2 makes its CDbl throw
            ' after the settings above are saved and the watchers disposed, and the form then
            ' stays open.
            Save_up()
        End If
        If Not TextBox1.Text = G_lower() Then
            Save_lower()
        End If
        If Not TextBox3.Text = G_left() Then
            Save_left()
        End If
        If Not TextBox4.Text = G_right() Then
            Save_right()
        End If
        ' Closing raises Form2_FormClosed, which runs the watcher disposal again and reopens the
        ' custom form through hdstart.
        Me.Close()
    End Sub
    ''' <summary>
    ''' This closes without saving. HdButton14 is also the form's CancelButton, so Esc does the
    ''' same.
    ''' </summary>
    Private Sub HdButton14_Click(sender As Object, e As EventArgs) Handles HdButton14.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The window is hidden while points are picked in the drawing, with focus moved to the drawing
    ''' window, and shown again afterwards.
    ''' </summary>
    Private Sub HdButton6_Click(sender As Object, e As EventArgs) Handles HdButton6.Click
        ' Focus moves to the active drawing's window only when a document exists; the hide, the
        ' call and the show run either way.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.Window.Focus()
        End If
        Me.Hide()
        Try
            ' Only AutoCAD runtime exceptions are caught here. Any other exception skips Me.Show,
            ' and the form stays hidden.
            Dim save1 As New Save
            save1.upperGetPolylinePoints()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Me.Show()
    End Sub
    ''' <summary>
    ''' Holds the one Form9 opened from HdButton1, and is Nothing until the first click.
    ''' </summary>
    Public form9Instance As Form9 = Nothing
    ''' <summary>
    ''' Only one Form9 is kept at a time; a closed, disposed instance is replaced by a new one.
    ''' </summary>
    Private Sub HdButton1_Click(sender As Object, e As EventArgs) Handles HdButton1.Click
        ' OrElse reads IsDisposed only when the field is set. A Form9 that was shown and then
        ' closed reports IsDisposed, so a fresh one is made.
        If form9Instance Is Nothing OrElse form9Instance.IsDisposed Then
            form9Instance = New Form9()
            form9Instance.Show()
        Else
            form9Instance.BringToFront()
            form9Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' A new Save object is made for each click. Any exception type other than AutoCAD's runtime
    ''' exception passes out of the handler.
    ''' </summary>
    Private Sub HdButton2_Click(sender As Object, e As EventArgs) Handles HdButton2.Click
        Try
            Dim save1 As New Save
            save1.SaveupperPointsToFile()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' This follows the same hide, call and show sequence as HdButton6, for the lower profile.
    ''' </summary>
    Private Sub HdButton5_Click(sender As Object, e As EventArgs) Handles HdButton5.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.Window.Focus()
        End If
        Me.Hide()
        Try
            Dim save1 As New Save
            save1.lowerGetPolylinePoints()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Me.Show()
    End Sub
    ''' <summary>
    ''' Holds the one Form10 opened from HdButton4, under the same reuse rule as form9Instance.
    ''' </summary>
    Public form10Instance As Form10 = Nothing
    Private Sub HdButton4_Click(sender As Object, e As EventArgs) Handles HdButton4.Click
        If form10Instance Is Nothing OrElse form10Instance.IsDisposed Then
            form10Instance = New Form10()
            form10Instance.Show()
        Else
            form10Instance.BringToFront()
            form10Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' This uses the same narrow catch as HdButton2, for the lower profile.
    ''' </summary>
    Private Sub HdButton3_Click(sender As Object, e As EventArgs) Handles HdButton3.Click
        Try
            Dim save1 As New Save
            save1.SavelowerPointsToFile()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Private Sub HdButton9_Click(sender As Object, e As EventArgs) Handles HdButton9.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.Window.Focus()
        End If
        Me.Hide()
        ' Save is created outside the Try here, so an exception from its constructor is not
        ' caught, Me.Show is skipped and the form stays hidden.
        Dim save1 As New Save
        Try
            save1.leftGetPolylinePoints()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Me.Show()
    End Sub
    ''' <summary>
    ''' Holds the one Form11 opened from HdButton8, under the same reuse rule as form9Instance.
    ''' </summary>
    Public form11Instance As Form11 = Nothing
    Private Sub HdButton8_Click(sender As Object, e As EventArgs) Handles HdButton8.Click
        If form11Instance Is Nothing OrElse form11Instance.IsDisposed Then
            form11Instance = New Form11()
            form11Instance.Show()
        Else
            form11Instance.BringToFront()
            form11Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' This uses the same narrow catch as HdButton2, for the left profile.
    ''' </summary>
    Private Sub HdButton7_Click(sender As Object, e As EventArgs) Handles HdButton7.Click
        Try
            Dim save1 As New Save
            save1.SaveleftPointsToFile()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' This follows the same hide, call and show sequence as HdButton6, for the right profile.
    ''' </summary>
    Private Sub HdButton12_Click(sender As Object, e As EventArgs) Handles HdButton12.Click
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If doc IsNot Nothing Then
            doc.Window.Focus()
        End If
        Me.Hide()
        Try
            Dim save1 As New Save
            save1.rightGetPolylinePoints()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Me.Show()
    End Sub
    ''' <summary>
    ''' Holds the one Form12 opened from HdButton11, under the same reuse rule as form9Instance.
    ''' </summary>
    Public form12Instance As Form12 = Nothing
    Private Sub HdButton11_Click(sender As Object, e As EventArgs) Handles HdButton11.Click
        If form12Instance Is Nothing OrElse form12Instance.IsDisposed Then
            form12Instance = New Form12()
            form12Instance.Show()
        Else
            form12Instance.BringToFront()
            form12Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' This uses the same narrow catch as HdButton2, for the right profile.
    ''' </summary>
    Private Sub HdButton10_Click(sender As Object, e As EventArgs) Handles HdButton10.Click
        Try
            Dim save1 As New Save
            save1.SaverightPointsToFile()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Holds the one Form14 opened from HdButton15, under the same reuse rule as form9Instance.
    ''' </summary>
    Public form14Instance As Form14 = Nothing
    Private Sub HdButton15_Click(sender As Object, e As EventArgs) Handles HdButton15.Click
        If form14Instance Is Nothing OrElse form14Instance.IsDisposed Then
            form14Instance = New Form14()
            form14Instance.Show()
        Else
            form14Instance.BringToFront()
            form14Instance.Activate()
        End If
    End Sub
    ''' <summary>
    ''' SaveALL runs under the same narrow catch as the single-side saves, so only AutoCAD runtime
    ''' exceptions are swallowed.
    ''' </summary>
    Private Sub HdButton16_Click(sender As Object, e As EventArgs) Handles HdButton16.Click
        Try
            Dim save1 As New Save
            save1.SaveALL()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' While uniform depth is on, the four per-side boxes are locked, and the OK handler copies
    ''' TextBox6 into them.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        ' Disabling stops typing, but code can still set Text on disabled boxes, which the OK
        ' handler does while this box is checked.
        If CheckBox9.Checked = True Then
            TextBox2.Enabled = False
            TextBox1.Enabled = False
            TextBox3.Enabled = False
            TextBox4.Enabled = False
        Else
            TextBox2.Enabled = True
            TextBox1.Enabled = True
            TextBox3.Enabled = True
            TextBox4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rewrites left.HDs so its Y span becomes the value in TextBox3. Only the stretch of points at
    ''' the minimum Y is shifted; every other point and all depth entries are kept.
    ''' </summary>
    Private Sub Save_left()
        ' This local hides the field of the same name; both are taken from the assembly location
        ' and give the same folder.
        Dim dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim pointsList1 As New List(Of Point3d)
        Dim pointsList2 As New List(Of Point3d)
        ' A value of -1 marks a run bound that has not been found yet.
        Dim up_raise As Integer = -1
        Dim down_raise As Integer = -1
        ' zj1 is 1 while the backward walk is inside the minimum-Y run and -1 outside it.
        Dim zj1 As Integer = -1
        ' Calling G_left here re-reads the file and refreshes left_points and the left extremes,
        ' which the index scan below depends on.
        Dim oldDepth As Double = CDbl(G_left())

        ' Walking from the end, up_raise becomes the last index whose Y equals the minimum.
        ' down_raise then follows each earlier index until a point at the maximum Y is met, and
        ' the run stops before that point. The points from down_raise to up_raise are the edge
        ' that gets moved.
        For i As Integer = left_points.Count - 1 To 0 Step -1
            ' Example with Y values [20, 0, 0, 10]. Walking back, index 2 sets up_raise and
            ' down_raise to 2, index 1 sets down_raise to 1, and index 0, at the maximum, ends the
            ' run, so indices 1 to 2 move.
            If left_points(i).Y = left_minY.Y Then
                If up_raise = -1 Then
                    up_raise = i
                End If
                zj1 = 1
            End If
            ' A maximum-Y point ends the run. If a point is both minimum and maximum, as when all
            ' Y values are equal, the flag clears at once and down_raise stays -1.
            If zj1 = 1 And left_points(i).Y = left_maxY.Y Then
                zj1 = -1
            End If
            If zj1 = 1 Then
                down_raise = i
            End If
        Next

        ' Moving the minimum-Y run by oldDepth minus the entered depth sets the span to the
        ' entered value. Example: old span 20, entered 18, so NewY is 2, those points rise by 2
        ' and the span becomes 18. CDbl throws on empty or non-numeric text.
        Dim NewY As Double = oldDepth - CDbl(TextBox3.Text)
        For i As Integer = left_points.Count - 1 To 0 Step -1
            Dim pt As Point3d = left_points(i)
            ' When down_raise is -1, this test covers every index up to up_raise. A profile whose
            ' Y values are all equal therefore moves as a whole and keeps a span of 0.
            If i <= up_raise And i >= down_raise Then
                ' Moved points get a Z of 0; unmoved points keep their Z.
                pt = New Point3d(left_points(i).X, left_points(i).Y + NewY, 0)
            End If
            pointsList2.Add(pt)
        Next


        ' pointsList2 was filled in reverse, so copying it backwards restores the original point
        ' order.
        For i As Integer = pointsList2.Count - 1 To 0 Step -1
            pointsList1.Add(pointsList2(i))
        Next

        ' This is the same file G_left read, since the point indices above refer to that read.
        Dim filePath As String = Path.Combine(dllDirectory, "left\Public")
        Dim fileName As String = "left.HDs"

        Dim fullFilePath As String = Path.Combine(filePath, fileName)
        ' The file is read again only to recover its depth entries; its point lines are replaced
        ' by pointsList1.
        Dim encryptedLines As String = System.IO.File.ReadAllText(fullFilePath)
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        ' Depth entries are read back so the rewrite keeps them; they are written after all point
        ' lines, in their original order.
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As String = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim sb As New System.Text.StringBuilder()
        For Each pt In pointsList1
            ' The read pattern accepts only digits, '.' and '-', so numbers are written with the
            ' invariant culture.
            sb.AppendLine(FormattableString.Invariant($"X: {pt.X:0.############}, Y: {pt.Y:0.############}, Z: {pt.Z:0.############}"))
        Next
        For Each depth In deepValues
            ' Depth entries use invariant formatting too, so the position/value pattern in the
            ' Paint handlers can read them back.
            sb.AppendLine(FormattableString.Invariant($"position: {depth.position}, value: {depth.value}"))
        Next
        ' Stored format: the encrypted text's UTF-8 bytes as uppercase hex, two characters per
        ' byte, which is what the readers decode.
        Dim encryptedData As String = HDkey.EncryptString(sb.ToString())
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(encryptedData)
        Dim hexString As New StringBuilder(bytes.Length * 2)
        For Each b As Byte In bytes
            ' {0:X2} pads each byte to two uppercase digits, so byte 10 becomes "0A" and the hex
            ' text always has an even length, as the readers require.
            hexString.AppendFormat("{0:X2}", b)
        Next
        ' A StreamWriter given only a path replaces the whole file.
        Using writer As New StreamWriter(fullFilePath)
            ' The hex text is pure ASCII, so the StreamWriter's default UTF-8 encoding writes one
            ' byte per character.
            writer.Write(hexString.ToString())
        End Using
    End Sub
    ''' <summary>
    ''' Counterpart of Save_left for right.HDs and TextBox4. The scan runs forward, so the output
    ''' list is built in file order and needs no reversal.
    ''' </summary>
    Private Sub Save_right()
        Dim dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim pointsList As New List(Of Point3d)
        Dim up_raise As Integer = -1
        Dim down_raise As Integer = -1
        Dim zj1 As Integer = -1
        ' G_right here refreshes right_points, right_minY and right_maxY from the file just before
        ' the scan uses them.
        Dim oldDepth As Double = CDbl(G_right())
        ' This is the same scan as in Save_left, but walking forward. up_raise is the first index
        ' at the minimum Y, and down_raise is the last index before a maximum-Y point is reached.
        For i As Integer = 0 To right_points.Count - 1
            If right_points(i).Y = right_minY.Y Then
                If up_raise = -1 Then
                    up_raise = i
                End If
                zj1 = 1
            End If
            ' When all Y values are equal, the first point both starts and ends the run.
            ' down_raise stays -1, and the move test below then matches no index.
            If zj1 = 1 And right_points(i).Y = right_maxY.Y Then
                zj1 = -1
            End If
            If zj1 = 1 Then
                down_raise = i
            End If
        Next
        Dim NewY As Double = oldDepth - CDbl(TextBox4.Text)
        ' Example with Y values [10, 0, 0, 20, 5], old span 20 and 18 entered. Indices 1 and 2
        ' form the run, NewY is 2, they rise to Y 2, and the span becomes 18.
        For i As Integer = 0 To right_points.Count - 1
            Dim pt As Point3d = right_points(i)
            If i >= up_raise And i <= down_raise Then
                ' Moved points get a Z of 0 and keep their X; unmoved points are copied unchanged.
                pt = New Point3d(right_points(i).X, right_points(i).Y + NewY, 0)
            End If
            pointsList.Add(pt)
        Next

        Dim filePath As String = Path.Combine(dllDirectory, "right\Public")
        Dim fileName As String = "right.HDs"

        Dim fullFilePath As String = Path.Combine(filePath, fileName)
        ' As in Save_left, the file is re-read only for its depth entries, which are written after
        ' the point lines.
        Dim encryptedLines As String = System.IO.File.ReadAllText(fullFilePath)
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As String = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim sb As New System.Text.StringBuilder()
        For Each pt In pointsList
            sb.AppendLine(FormattableString.Invariant($"X: {pt.X:0.############}, Y: {pt.Y:0.############}, Z: {pt.Z:0.############}"))
        Next
        For Each depth In deepValues
            sb.AppendLine(FormattableString.Invariant($"position: {depth.position}, value: {depth.value}"))
        Next
        Dim encryptedData As String = HDkey.EncryptString(sb.ToString())
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(encryptedData)
        Dim hexString As New StringBuilder(bytes.Length * 2)
        For Each b As Byte In bytes
            hexString.AppendFormat("{0:X2}", b)
        Next
        Using writer As New StreamWriter(fullFilePath)
            writer.Write(hexString.ToString())
        End Using
    End Sub
    ''' <summary>
    ''' Counterpart of Save_right for upper.HDs and TextBox2, working on X. The scan starts at the
    ''' first minimum-X point, and that run is shifted along X.
    ''' </summary>
    Private Sub Save_up()
        Dim dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim pointsList As New List(Of Point3d)
        Dim up_raise As Integer = -1
        Dim down_raise As Integer = -1
        Dim zj1 As Integer = -1
        ' G_up refreshes up_points, up_minX and up_maxX just before the scan, even though the OK
        ' handler called it a moment earlier.
        Dim oldDepth As Double = CDbl(G_up())

        ' Upper depth is the X span, so the run lies between the minimum-X and maximum-X points
        ' and is moved along X. NewY is applied to X here.
        For i As Integer = 0 To up_points.Count - 1
            If up_points(i).X = up_minX.X Then
                If up_raise = -1 Then
                    up_raise = i
                End If
                zj1 = 1
            End If
            ' The run ends at the first maximum-X point after it starts; points from there on keep
            ' their place.
            If zj1 = 1 And up_points(i).X = up_maxX.X Then
                zj1 = -1
            End If
            If zj1 = 1 Then
                down_raise = i
            End If
        Next
        ' Example: X from 0 to 600 with 580 entered gives NewY 20, so the run starting at X 0
        ' moves to X 20 and the span becomes 580. A larger entry gives a negative shift, moving
        ' the run to lower X.
        Dim NewY As Double = oldDepth - CDbl(TextBox2.Text)
        For i As Integer = 0 To up_points.Count - 1
            Dim pt As Point3d = up_points(i)
            If i >= up_raise And i <= down_raise Then
                ' Only X changes; Y is kept and Z is set to 0 for the moved points.
                pt = New Point3d(up_points(i).X + NewY, up_points(i).Y, 0)
            End If
            pointsList.Add(pt)
        Next

        Dim filePath As String = Path.Combine(dllDirectory, "upper\Public")
        Dim fileName As String = "upper.HDs"

        Dim fullFilePath As String = Path.Combine(filePath, fileName)
        ' The file is re-read here only to carry its depth entries into the rewrite.
        Dim encryptedLines As String = System.IO.File.ReadAllText(fullFilePath)
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As String = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim sb As New System.Text.StringBuilder()
        For Each pt In pointsList
            sb.AppendLine(FormattableString.Invariant($"X: {pt.X:0.############}, Y: {pt.Y:0.############}, Z: {pt.Z:0.############}"))
        Next
        For Each depth In deepValues
            sb.AppendLine(FormattableString.Invariant($"position: {depth.position}, value: {depth.value}"))
        Next
        Dim encryptedData As String = HDkey.EncryptString(sb.ToString())
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(encryptedData)
        Dim hexString As New StringBuilder(bytes.Length * 2)
        For Each b As Byte In bytes
            hexString.AppendFormat("{0:X2}", b)
        Next
        Using writer As New StreamWriter(fullFilePath)
            writer.Write(hexString.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' Counterpart of Save_left for lower.HDs and TextBox1. It uses the same backward scan and
    ''' final reversal, applied on X instead of Y.
    ''' </summary>
    Private Sub Save_lower()
        Dim dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim pointsList1 As New List(Of Point3d)
        Dim pointsList2 As New List(Of Point3d)
        Dim up_raise As Integer = -1
        Dim down_raise As Integer = -1
        Dim zj1 As Integer = -1
        ' G_lower refreshes lower_points, lower_minX and lower_maxX just before the scan uses
        ' them.
        Dim oldDepth As Double = CDbl(G_lower())

        ' This is the same backward scan as in Save_left, done on X instead of Y, followed by the
        ' same reversal to keep the order.
        For i As Integer = lower_points.Count - 1 To 0 Step -1
            If lower_points(i).X = lower_minX.X Then
                If up_raise = -1 Then
                    up_raise = i
                End If
                zj1 = 1
            End If
            ' As in Save_left, a point that is both the minimum and the maximum, as when all X
            ' values are equal, ends the run at once and leaves down_raise at -1.
            If zj1 = 1 And lower_points(i).X = lower_maxX.X Then
                zj1 = -1
            End If
            If zj1 = 1 Then
                down_raise = i
            End If
        Next
        ' Example: X from -300 to 300 with 590 entered gives NewY 10. The minimum-X run moves from
        ' -300 to -290, and the span becomes 590.
        Dim NewY As Double = oldDepth - CDbl(TextBox1.Text)
        For i As Integer = lower_points.Count - 1 To 0 Step -1
            Dim pt As Point3d = lower_points(i)
            If i <= up_raise And i >= down_raise Then
                ' Only X changes for points in the run; their Y is kept and Z is set to 0.
                pt = New Point3d(lower_points(i).X + NewY, lower_points(i).Y, 0)
            End If
            pointsList2.Add(pt)
        Next


        ' Copying backwards undoes the reversed build, so points are written in their original
        ' file order.
        For i As Integer = pointsList2.Count - 1 To 0 Step -1
            pointsList1.Add(pointsList2(i))
        Next
        Dim filePath As String = Path.Combine(dllDirectory, "lower\Public")
        Dim fileName As String = "lower.HDs"

        Dim fullFilePath As String = Path.Combine(filePath, fileName)
        ' The file is re-read here only for its depth entries; its point lines are replaced by
        ' pointsList1.
        Dim encryptedLines As String = System.IO.File.ReadAllText(fullFilePath)
        Dim encryptedBytes As Byte() = New Byte(encryptedLines.Length \ 2 - 1) {}

        For i As Integer = 0 To encryptedLines.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedLines.Substring(i, 2), 16)
        Next
        Dim decryptedLines As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Dim lines As String() = decryptedLines.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim deepValues As New List(Of DEEP)
        For Each line In lines
            Dim pattern As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim found As Match = Regex.Match(line, pattern)

            If found.Success Then
                Dim pos As String = Double.Parse(found.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(found.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                deepValues.Add(New DEEP(pos, val))
            End If
        Next
        Dim sb As New System.Text.StringBuilder()
        For Each pt In pointsList1
            sb.AppendLine(FormattableString.Invariant($"X: {pt.X:0.############}, Y: {pt.Y:0.############}, Z: {pt.Z:0.############}"))
        Next
        For Each depth In deepValues
            sb.AppendLine(FormattableString.Invariant($"position: {depth.position}, value: {depth.value}"))
        Next
        Dim encryptedData As String = HDkey.EncryptString(sb.ToString())
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(encryptedData)
        Dim hexString As New StringBuilder(bytes.Length * 2)
        For Each b As Byte In bytes
            hexString.AppendFormat("{0:X2}", b)
        Next
        ' This rewrite happens after the OK handler has disposed the watchers, so OnFile2Changed
        ' is not raised by it.
        Using writer As New StreamWriter(fullFilePath)
            writer.Write(hexString.ToString())
        End Using
    End Sub

End Class
