' Works out buckle positions for a cabinet's back (transverse), vertical, left, right, upper and
' lower profiles and stores them in shared class lists. Six encrypted profile files beside the
' assembly are read in a fixed order. Each is hex-decoded, decrypted with HDkey and parsed line by
' line into outline points, position/value pairs and, for the first two profiles, wire holes.
' Profile extents give panel lengths, and from those come evenly spaced buckle positions and their
' opening positions. Each position is then tested against the rising and falling segments of the
' outlines, and the surviving indices are intersected across profiles.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports obmelia.PrileNor

Namespace SoftKey
Partial Public Class Cabinet
    ''' <summary>
    ''' 加载背板、顶部、底部的卡扣位置
    ''' </summary>
    Public Sub Share_Buckle2()

        ' Every list cleared here is shared class state, so each call starts from empty. If a
        ' later profile has too few points, the method exits early, and the lists it has not
        ' reached yet stay empty rather than keeping values from an earlier run.
        TBuckle2INList.Clear()
        VBuckle2INList.Clear()
        TBuckle2ONList.Clear()
        VBuckle2ONList.Clear()
        TBuckle2ONList_V.Clear()
        VBuckle2ONList_T.Clear()
        UPBuckle2INList.Clear()
        UPBuckle2ONList.Clear()
        LoBuckle2INList.Clear()
        LoBuckle2ONList.Clear()

        ' The point lists are filled in file order. The segment tests further down treat each pair
        ' of consecutive points as one edge of the profile outline, so that order matters.
        T_points.Clear()    '清空列表
        V_points.Clear()
        right_points.Clear()
        left_points.Clear()
        up_points.Clear()
        lower_points.Clear()


        ' The DEEP lists take the position/value lines of each profile. The WireHole lists are
        ' filled only near the end, after the VBL and HBL offsets are known.
        T_DEEP.Clear()
        V_DEEP.Clear()
        left_DEEP.Clear()
        right_DEEP.Clear()
        up_DEEP.Clear()
        lower_DEEP.Clear()
        left_WireHole.Clear()
        right_WireHole.Clear()
        V_WireHole.Clear()
        up_WireHole.Clear()
        lower_WireHole.Clear()
        T_WireHole.Clear()

        ' Holes read from the transverse file go into WireHole_Temp1 and holes from the vertical
        ' file into WireHole_Temp2. They wait here because their final X depends on VBL and HBL,
        ' and those need the extents of all six profiles.
        Dim WireHole_Temp1 As New List(Of WireHole) '定义临时列表
        Dim WireHole_Temp2 As New List(Of WireHole) '定义临时列表

        ' The editor is used only to print command-line messages when a profile has fewer than two
        ' points.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed__1 As Editor = doc.Editor

        ' All profile files are found relative to the folder holding the running assembly, with
        ' one subfolder per profile and a Public folder inside each.
        Dim dir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Dim HDs_txt As String
        HDs_txt = File.ReadAllText(Path.Combine(dir, "transverse\Public\transverse.HDs"))

        ' The file text is read as pairs of hex digits, one byte per pair. The array is half the
        ' text length, and each two-character slice is parsed in base 16, so "4A" becomes 74. The
        ' text must therefore hold only hex digits, in even count and with no trailing line break,
        ' or Convert.ToByte or Substring throws.
        Dim byteArray As Byte() = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next

        ' The bytes are read as UTF-8 and decrypted, and the plain text is split into lines.
        ' Splitting uses Environment.NewLine, so on Windows only CRLF ends a line, and
        ' RemoveEmptyEntries drops blank lines.
        Dim lines() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines
            ' Regex.Match looks for the first occurrence anywhere in the line, and matching is
            ' case-sensitive. Point lines with upper-case "X:" and hole lines with lower-case "x:"
            ' therefore never match each other's pattern. The character class takes digits, dots
            ' and minus signs only, so exponents and plus signs do not match.
            Dim pattern1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim pattern3 As String = "shape: ([\d\.-]+), x: ([\d\.-]+), y: ([\d\.-]+), w: ([\d\.-]+), h: ([\d\.-]+)"
            Dim match1 As Match = Regex.Match(line, pattern1)
            Dim match2 As Match = Regex.Match(line, pattern2)
            Dim match3 As Match = Regex.Match(line, pattern3)


            If match1.Success Then
                ' InvariantCulture makes the dot the decimal separator whatever the system locale
                ' is. Without it, a machine using a decimal comma would misread "12.5".
                Dim x As Double = Double.Parse(match1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                ' The point is appended in file order, which the extent scan and the segment tests
                ' below rely on.
                T_points.Add(pt)
            End If

            If match2.Success Then
                Dim pos As Double = Double.Parse(match2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                ' Position/value pairs are kept in T_DEEP in the order they appear.
                T_DEEP.Add(New DEEP(pos, val))
            End If
            If match3.Success Then
                Dim shape1 As Double = Double.Parse(match3.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim x1 As Double = Double.Parse(match3.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y1 As Double = Double.Parse(match3.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim w1 As Double = Double.Parse(match3.Groups(4).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim h1 As Double = Double.Parse(match3.Groups(5).Value, System.Globalization.CultureInfo.InvariantCulture)
                ' The hole keeps its raw X here. It is shifted per profile once VBL and HBL are
                ' known.
                WireHole_Temp1.Add(New WireHole(shape1, x1, y1, w1, h1))
            End If
        Next

        '----------------------------------------------------------------------------------------------------
        If T_points.Count < 2 Then
            ' Two points are the minimum needed for at least one segment. Exiting here also skips
            ' every later profile, so those lists stay empty from the clearing at the top.
            ed__1.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If

        ' All four extremes are seeded with the first point and then updated with strict
        ' comparisons, so on a tie the earliest point wins. Whole points are kept because later
        ' code needs one coordinate of them, for example T_minX.X as the base for the vertical
        ' buckle tests.
        T_maxX = T_points(0)
        T_minX = T_points(0)
        T_maxY = T_points(0)
        T_minY = T_points(0)

        For Each point As Point3d In T_points
            If point.X > T_maxX.X Then
                T_maxX = point
            End If

            If point.X < T_minX.X Then
                T_minX = point
            End If

            If point.Y > T_maxY.Y Then
                T_maxY = point
            End If

            If point.Y < T_minY.Y Then
                T_minY = point
            End If

        Next

        '----------------------------------------------------------------------------------------------------
        'vertical
        HDs_txt = File.ReadAllText(Path.Combine(dir, "Vertical\Public\Vertical.HDs"))
        ' The vertical profile is read the same way. HDs_txt and byteArray are reused, and the
        ' array is reallocated to fit the new text length.
        byteArray = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next

        ' Vertical lines feed V_points and V_DEEP, and their holes go to WireHole_Temp2.
        Dim lines1() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines1

            Dim pattern1_1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2_2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim pattern3_3 As String = "shape: ([\d\.-]+), x: ([\d\.-]+), y: ([\d\.-]+), w: ([\d\.-]+), h: ([\d\.-]+)"


            Dim match1_1 As Match = Regex.Match(line, pattern1_1)
            Dim match2_2 As Match = Regex.Match(line, pattern2_2)
            Dim match3_3 As Match = Regex.Match(line, pattern3_3)


            If match1_1.Success Then
                Dim x As Double = Double.Parse(match1_1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1_1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1_1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)

                Dim pt As New Point3d(x, y, z)
                V_points.Add(pt)
            End If


            If match2_2.Success Then
                Dim pos As Double = Double.Parse(match2_2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2_2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)

                V_DEEP.Add(New DEEP(pos, val))
            End If

            If match3_3.Success Then
                Dim shape1 As Double = Double.Parse(match3_3.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim x1 As Double = Double.Parse(match3_3.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y1 As Double = Double.Parse(match3_3.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim w1 As Double = Double.Parse(match3_3.Groups(4).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim h1 As Double = Double.Parse(match3_3.Groups(5).Value, System.Globalization.CultureInfo.InvariantCulture)

                WireHole_Temp2.Add(New WireHole(shape1, x1, y1, w1, h1))
            End If
        Next

        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        If V_points.Count < 2 Then
            ' Without a vertical outline, the side, upper and lower profiles are not read and no
            ' buckles are computed.
            ed__1.WriteMessage("未加载纵截面")
            Exit Sub
        End If

        ' V_minY.Y later serves as the base for the back-panel opening tests. V_minX.X and
        ' V_maxX.X pick out the left and right vertical edges, which are matched by exact equality
        ' further down.
        V_maxY = V_points(0)
        V_minY = V_points(0)
        V_maxX = V_points(0)
        V_minX = V_points(0)
        For Each point As Point3d In V_points

            If point.Y > V_maxY.Y Then
                V_maxY = point
            End If

            If point.Y < V_minY.Y Then
                V_minY = point
            End If

            If point.X > V_maxX.X Then
                V_maxX = point
            End If

            If point.X < V_minX.X Then
                V_minX = point
            End If
        Next

        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        'left
        HDs_txt = File.ReadAllText(Path.Combine(dir, "left\Public\left.HDs"))
        ' The left file is parsed for points and position/value pairs only. Any hole-format lines
        ' in it are ignored.
        byteArray = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next


        Dim lines2() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines2

            Dim pattern1_1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2_2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"

            Dim match1_1 As Match = Regex.Match(line, pattern1_1)
            Dim match2_2 As Match = Regex.Match(line, pattern2_2)

            If match1_1.Success Then
                Dim x As Double = Double.Parse(match1_1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1_1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1_1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                left_points.Add(pt)

            End If

            If match2_2.Success Then
                Dim pos As Double = Double.Parse(match2_2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2_2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                left_DEEP.Add(New DEEP(pos, val))
            End If
        Next

        ' A left profile with fewer than two points stops the method before the right, upper and
        ' lower profiles are read.
        If left_points.Count < 2 Then
            ed__1.WriteMessage("未设置左侧截面")
            Exit Sub
        End If

        ' The Y span of the left profile is the height used in VBL. left_minY.Y is the base for
        ' the left buckle window tests.
        left_maxY = left_points(0)
        left_minY = left_points(0)
        left_maxX = left_points(0)
        left_minX = left_points(0)
        For Each point As Point3d In left_points

            If point.Y > left_maxY.Y Then
                left_maxY = point
            End If

            If point.Y < left_minY.Y Then
                left_minY = point
            End If


            If point.X > left_maxX.X Then
                left_maxX = point
            End If

            If point.X < left_minX.X Then
                left_minX = point
            End If
        Next

        ' Ends the current command-line line so that any later message starts on a new line.
        ed__1.WriteMessage(vbCrLf)
        '--------------------------------------------------------------------------------------------
        'right
        HDs_txt = File.ReadAllText(Path.Combine(dir, "right\Public\right.HDs"))
        ' The right profile is parsed the same way as the left, into right_points and right_DEEP.
        byteArray = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next


        Dim lines3() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines3

            Dim pattern1_1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2_2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"

            Dim match1_1 As Match = Regex.Match(line, pattern1_1)
            Dim match2_2 As Match = Regex.Match(line, pattern2_2)

            If match1_1.Success Then
                Dim x As Double = Double.Parse(match1_1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1_1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1_1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                right_points.Add(pt)
            End If

            If match2_2.Success Then
                Dim pos As Double = Double.Parse(match2_2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2_2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                right_DEEP.Add(New DEEP(pos, val))
            End If


        Next

        If right_points.Count < 2 Then
            ed__1.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If
        ' right_minY.Y becomes the base for the right-side opening windows, and the Y span gives
        ' right_H again further down.
        right_maxY = right_points(0)
        right_minY = right_points(0)
        right_maxX = right_points(0)
        right_minX = right_points(0)
        For Each point As Point3d In right_points
            If point.Y > right_maxY.Y Then
                right_maxY = point
            End If

            If point.Y < right_minY.Y Then
                right_minY = point
            End If


            If point.X > right_maxX.X Then
                right_maxX = point
            End If

            If point.X < right_minX.X Then
                right_minX = point
            End If
        Next
        If left_points.Count < 2 Then
            ed__1.WriteMessage("未设置左侧截面")
            Exit Sub
        End If


        '----------------------------------------------------------------------
        'upper
        HDs_txt = File.ReadAllText(Path.Combine(dir, "upper\Public\upper.HDs"))
        ' The upper profile is parsed into up_points and up_DEEP.
        byteArray = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next
        Dim lines4() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines4
            Dim pattern1_1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2_2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match1_1 As Match = Regex.Match(line, pattern1_1)
            Dim match2_2 As Match = Regex.Match(line, pattern2_2)

            If match1_1.Success Then
                Dim x As Double = Double.Parse(match1_1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1_1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1_1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                up_points.Add(pt)

            End If
            If match2_2.Success Then
                Dim pos As Double = Double.Parse(match2_2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2_2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                up_DEEP.Add(New DEEP(pos, val))
            End If
        Next
        If up_points.Count < 2 Then
            ed__1.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If
        ' The X span of the upper profile is the width used in HBL. up_minX.X is the base for the
        ' upper opening tests.
        up_maxY = up_points(0)
        up_minY = up_points(0)
        up_maxX = up_points(0)
        up_minX = up_points(0)
        For Each point As Point3d In up_points

            If point.Y > up_maxY.Y Then
                up_maxY = point
            End If

            If point.Y < up_minY.Y Then
                up_minY = point
            End If

            If point.X > up_maxX.X Then
                up_maxX = point
            End If

            If point.X < up_minX.X Then
                up_minX = point
            End If
        Next
        '--------------------------------------------------------------------------
        ''lower
        HDs_txt = File.ReadAllText(Path.Combine(dir, "lower\Public\lower.HDs"))
        ' The lower profile is parsed into lower_points and lower_DEEP.
        byteArray = New Byte(HDs_txt.Length \ 2 - 1) {}
        For i As Integer = 0 To HDs_txt.Length - 1 Step 2
            byteArray(i \ 2) = Convert.ToByte(HDs_txt.Substring(i, 2), 16)
        Next

        Dim lines5() As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(byteArray)).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines5
            Dim pattern1_1 As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim pattern2_2 As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match1_1 As Match = Regex.Match(line, pattern1_1)
            Dim match2_2 As Match = Regex.Match(line, pattern2_2)

            If match1_1.Success Then
                Dim x As Double = Double.Parse(match1_1.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match1_1.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim z As Double = Double.Parse(match1_1.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim pt As New Point3d(x, y, z)
                lower_points.Add(pt)

            End If
            If match2_2.Success Then
                Dim pos As Double = Double.Parse(match2_2.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim val As Double = Double.Parse(match2_2.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                lower_DEEP.Add(New DEEP(pos, val))
            End If
        Next
        If lower_points.Count < 2 Then
            ed__1.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If
        ' lower_minX.X is the base for the lower opening tests. The lower extents are also
        ' recomputed into LB and LL further down.
        lower_minY = lower_points(0)
        lower_maxY = lower_points(0)
        lower_minX = lower_points(0)
        lower_maxX = lower_points(0)
        For Each point As Point3d In lower_points

            If point.Y < lower_minY.Y Then
                lower_minY = point
            End If

            If point.Y > lower_maxY.Y Then
                lower_maxY = point
            End If

            If point.X < lower_minX.X Then
                lower_minX = point
            End If


            If point.X > lower_maxX.X Then
                lower_maxX = point
            End If

        Next

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim VBL As Double
        ' VBL is the offset of the back panel against the left profile, chosen by the F3
        ' checkboxes in order, so a later true flag overrides an earlier one. If none is set it
        ' stays 0. Example: left height 600, back width 560, Tbias 10 gives 30 with checkbox1, 10
        ' with checkbox2, and 20 (centred) with checkbox7.
        Dim HBL As Double
        If F3checkbox1 = True Then VBL = (left_maxY.Y - left_minY.Y) - (T_maxX.X - T_minX.X) - Tbias    '立板距地板边
        If F3checkbox2 = True Then VBL = Tbias
        If F3checkbox7 = True Then VBL = ((left_maxY.Y - left_minY.Y) - (T_maxX.X - T_minX.X)) / 2   '立板距地板边居中
        ' HBL works the same way against the upper profile. Example: upper width 800, vertical
        ' height 760, Vbias 10 gives 30 with checkbox3, 10 with checkbox4, and 20 with checkbox8.
        ' Checkbox8 is tested last, so it wins if several flags are set.
        If F3checkbox3 = True Then HBL = (up_maxX.X - up_minX.X) - (V_maxY.Y - V_minY.Y) - Vbias   '横板距围板边
        If F3checkbox4 = True Then HBL = Vbias
        If F3checkbox8 = True Then HBL = ((up_maxX.X - up_minX.X) - (V_maxY.Y - V_minY.Y)) / 2   '横板距围板边居中

        Dim T_L As Double
        Dim V_L As Double
        Dim T_H As Double
        Dim T_XMAX As Double
        Dim T_Len As Double
        Dim V_H As Double
        Dim V_XMAX As Double
        Dim V_Len As Double

        ' T_L and V_L are equal in size and opposite in sign. With VBL 30 and HBL 20, T_L is 10
        ' and V_L is -10.
        T_L = VBL - HBL          '横向偏移量
        V_L = HBL - VBL         '纵向偏移量

        ' Holes from the transverse file are copied into V_WireHole with X shifted by T_L. Only X
        ' changes, while shape, Y, W and H are carried over as they are.
        For Each hole As WireHole In WireHole_Temp1
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + T_L
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            V_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next
        ' The same transverse holes are copied into left_WireHole and then right_WireHole, each
        ' shifted by VBL. Both side lists therefore hold identical coordinates.
        For Each hole As WireHole In WireHole_Temp1
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + VBL
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            left_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next
        For Each hole As WireHole In WireHole_Temp1
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + VBL
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            right_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next

        ' Holes from the vertical file go into T_WireHole shifted by V_L, and into up_WireHole and
        ' lower_WireHole shifted by HBL.
        For Each hole As WireHole In WireHole_Temp2
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + V_L
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            T_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next
        For Each hole As WireHole In WireHole_Temp2
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + HBL
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            up_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next
        For Each hole As WireHole In WireHole_Temp2
            Dim shape_T As Double = hole.shape
            Dim X_T As Double = hole.X + HBL
            Dim Y_T As Double = hole.Y
            Dim W_T As Double = hole.W
            Dim H_T As Double = hole.H
            lower_WireHole.Add(New WireHole(shape_T, X_T, Y_T, W_T, H_T))
        Next



        ' The scan starts at index 1, so the first point is not part of T_H or T_XMAX. Both are
        ' seeded on the first pass, and T_Len is rewritten on every pass, so only its value after
        ' the last point counts. The earlier count check guarantees at least one pass.
        Dim Ts As Integer
        For Ts = 1 To T_points.Count - 1
            '求横向尺寸
            If Ts = 1 Then
                T_H = T_points(Ts).X
                T_XMAX = T_points(Ts).X
            End If
            If T_points(Ts).X < T_H Then
                T_H = T_points(Ts).X
            End If
            If T_points(Ts).X > T_XMAX Then
                T_XMAX = T_points(Ts).X
            End If
            T_Len = T_XMAX - T_H
        Next
        '获取横向卡扣数量

        TBuckle2_number = Math.Floor((T_Len - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        ' The count is how many (J + WH) steps fit after the edge distance B and one buckle width.
        ' Example: T_Len 1000, B 50, WH 10, J 200 gives Floor(940 / 210) = 4. TBuckle2BB is the
        ' leftover at the far end: 1000 - 50 - 800 - 50 = 100.
        TBuckle2BB = T_Len - Buckle2B - Buckle2J * TBuckle2_number - Buckle2WH * (TBuckle2_number + 1)
        Dim T_number As Integer
        Dim TZ As Double
        ' TZ starts at 0, so the first position is B + J + WH. Continuing the example, this gives
        ' 260, then 470 and 680 for the middle indices, and 890 for the last. With a count of 1,
        ' both the first and the last branch run and add the same value, and with a count of 0 or
        ' less nothing is added.
        For T_number = 1 To TBuckle2_number
            '背板卡扣位置
            If T_number = 1 Then
                TZ = Buckle2B + TZ + Buckle2J + Buckle2WH
                TBuckle2INList.Add(TZ)
            End If
            ' The middle positions step by J + WH from the previous one. And evaluates both sides,
            ' which is harmless here.
            If 1 < T_number And T_number < TBuckle2_number Then
                TZ = TZ + Buckle2J + Buckle2WH
                TBuckle2INList.Add(TZ)
            End If

            ' T_Len - BB - WH works out to B + N·(J + WH), the same place a regular step would
            ' reach. In the example, 1000 - 100 - 10 = 890.
            If T_number = TBuckle2_number Then
                TZ = T_Len - TBuckle2BB - Buckle2WH
                TBuckle2INList.Add(TZ)
            End If
        Next
        ' The edge distance B goes in front, so the list normally has count + 1 entries. In the
        ' example that is 50, 260, 470, 680, 890, and the next loop walks exactly indices 0 to
        ' count.
        TBuckle2INList.Insert(0, Buckle2B)   '插入第一个值

        Dim T_index As Integer
        ' Each buckle gets an opening position on the back panel, shifted by VBL, and on the
        ' vertical panel, shifted by T_L. Example with position 260, WH 10, reserve 2, VBL 30 and
        ' T_L 10: with direction False the results are 302 and 282, with direction True they are
        ' 288 and 268.
        For T_index = 0 To TBuckle2_number
            '背板开孔位置
            Dim T_ONpoint_V As Double
            If Buckle2J_direction = False Then
                TZ = TBuckle2INList(T_index) + Buckle2WH + Buckle2_kle_reserve + VBL
                T_ONpoint_V = TBuckle2INList(T_index) + Buckle2WH + Buckle2_kle_reserve + T_L
                TBuckle2ONList.Add(TZ)
                TBuckle2ONList_V.Add(T_ONpoint_V)
            End If
            If Buckle2J_direction = True Then
                TZ = TBuckle2INList(T_index) - Buckle2_kle_reserve + VBL
                T_ONpoint_V = TBuckle2INList(T_index) - Buckle2_kle_reserve + T_L
                TBuckle2ONList.Add(TZ)
                TBuckle2ONList_V.Add(T_ONpoint_V)
            End If
        Next

        ' The vertical length is the Y span from index 1 onward, found the same way as T_Len. V_H
        ' becomes the lowest Y and V_XMAX the highest.
        Dim Vs As Integer
        For Vs = 1 To V_points.Count - 1
            If Vs = 1 Then
                V_H = V_points(Vs).Y
                V_XMAX = V_points(Vs).Y
            End If
            If V_points(Vs).Y < V_H Then
                V_H = V_points(Vs).Y
            End If
            If V_points(Vs).Y > V_XMAX Then
                V_XMAX = V_points(Vs).Y
            End If
            V_Len = V_XMAX - V_H
        Next
        '获取纵向卡扣数量
        VBuckle2_number = Math.Floor((V_Len - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        ' Same formula as the back panel, applied to V_Len, with VBuckle2BB as the far-end
        ' leftover.
        VBuckle2BB = V_Len - Buckle2B - Buckle2J * VBuckle2_number - Buckle2WH * (VBuckle2_number + 1)
        Dim V_number As Integer
        Dim VZ As Double
        ' VZ also starts from 0, so positions run B + J + WH, then one more J + WH each step, with
        ' the last taken from V_Len - VBuckle2BB - WH.
        For V_number = 1 To VBuckle2_number
            If V_number = 1 Then
                VZ = Buckle2B + VZ + Buckle2J + Buckle2WH
                VBuckle2INList.Add(VZ)
            End If
            If 1 < V_number And V_number < VBuckle2_number Then
                VZ = VZ + Buckle2J + Buckle2WH
                VBuckle2INList.Add(VZ)
            End If
            If V_number = VBuckle2_number Then
                VZ = V_Len - VBuckle2BB - Buckle2WH
                VBuckle2INList.Add(VZ)
            End If
        Next
        ' After the insert, VBuckle2INList holds count + 1 positions, the first at distance B.
        VBuckle2INList.Insert(0, Buckle2B)   '插入第一个值
        Dim ii As Integer
        ' The vertical openings are shifted by HBL for the vertical panel itself and by V_L for
        ' VBuckle2ONList_T, which is tested against the back outline further down.
        For ii = 0 To VBuckle2_number
            Dim V_ONpoint_T As Double
            If Buckle2J_direction = False Then
                VZ = VBuckle2INList(ii) + Buckle2WH + Buckle2_kle_reserve + HBL
                V_ONpoint_T = VBuckle2INList(ii) + Buckle2WH + Buckle2_kle_reserve + V_L
                VBuckle2ONList.Add(VZ)
                VBuckle2ONList_T.Add(V_ONpoint_T)
            End If
            If Buckle2J_direction = True Then
                VZ = VBuckle2INList(ii) - Buckle2_kle_reserve + HBL
                V_ONpoint_T = VBuckle2INList(ii) - Buckle2_kle_reserve + V_L
                VBuckle2ONList.Add(VZ)
                VBuckle2ONList_T.Add(V_ONpoint_T)
            End If
        Next


        'UB
        Dim UP As Integer
        Dim UPBH As Double
        Dim UP_XMAX As Double
        Dim UPBL As Double
        ' Unlike the back and vertical scans, this one includes index 0. UPBH becomes the lowest X
        ' of the upper profile, UP_XMAX the highest, and UPBL their difference.
        For UP = 0 To up_points.Count - 1
            If UP = 0 Then
                UPBH = up_points(UP).X
                UP_XMAX = up_points(UP).X
            End If
            If up_points(UP).X < UPBH Then
                UPBH = up_points(UP).X
            End If
            If up_points(UP).X > UP_XMAX Then
                UP_XMAX = up_points(UP).X
            End If
            UPBL = UP_XMAX - UPBH
        Next
        '获取横向卡扣数量
        UPBuckle2_number = Math.Floor((UPBL - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        ' The upper panel uses the same count and leftover formula on UPBL.
        UPBuckle2BB = UPBL - Buckle2B - Buckle2J * UPBuckle2_number - Buckle2WH * (UPBuckle2_number + 1)
        Dim UP_number As Integer
        Dim upz As Double
        ' upz is set directly to B + J + WH on the first pass, so it does not depend on any
        ' earlier value. The middle and last steps follow the same pattern as the back panel.
        For UP_number = 1 To UPBuckle2_number
            If UP_number = 1 Then
                upz = Buckle2B + Buckle2J + Buckle2WH
                UPBuckle2INList.Add(upz)
            End If
            If 1 < UP_number And UP_number < UPBuckle2_number Then
                upz = upz + Buckle2J + Buckle2WH
                UPBuckle2INList.Add(upz)
            End If
            If UP_number = UPBuckle2_number Then
                upz = UPBL - UPBuckle2BB - Buckle2WH
                UPBuckle2INList.Add(upz)
            End If
        Next
        UPBuckle2INList.Insert(0, Buckle2B)   '插入第一个值
        Dim UP_OUT As Integer
        ' Upper openings get no VBL or HBL shift, only WH plus reserve (direction False) or minus
        ' reserve (direction True).
        For UP_OUT = 0 To UPBuckle2_number
            If Buckle2J_direction = False Then
                upz = UPBuckle2INList(UP_OUT) + Buckle2WH + Buckle2_kle_reserve
                UPBuckle2ONList.Add(upz)
            End If
            If Buckle2J_direction = True Then
                upz = UPBuckle2INList(UP_OUT) - Buckle2_kle_reserve
                UPBuckle2ONList.Add(upz)
            End If
        Next

        '-------------------------------
        'lower
        Dim lOO As Integer
        Dim LB As Double
        Dim l_XMAX As Double
        Dim LL As Double
        ' The lower X extents are scanned from index 0. LB is the lowest X, used later as the base
        ' for the lower cut test, and LL is the width.
        For lOO = 0 To lower_points.Count - 1
            If lOO = 0 Then
                LB = lower_points(lOO).X
                l_XMAX = lower_points(lOO).X
            End If
            If lower_points(lOO).X < LB Then
                LB = lower_points(lOO).X
            End If
            If lower_points(lOO).X > l_XMAX Then
                l_XMAX = lower_points(lOO).X
            End If
            LL = l_XMAX - LB
        Next
        '获取横向卡扣数量
        LoBuckle2_number = Math.Floor((LL - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        ' The lower panel uses the same count and leftover formula on LL.
        LoBuckle2BB = LL - Buckle2B - Buckle2J * LoBuckle2_number - Buckle2WH * (LoBuckle2_number + 1)
        Dim lll As Integer
        Dim lz As Double
        ' lz starts at B + J + WH, then steps by J + WH, and the last value comes from LL -
        ' LoBuckle2BB - WH.
        For lll = 1 To LoBuckle2_number
            If lll = 1 Then
                lz = Buckle2B + Buckle2J + Buckle2WH
                LoBuckle2INList.Add(lz)
            End If
            If 1 < lll And lll < LoBuckle2_number Then
                lz = lz + Buckle2J + Buckle2WH
                LoBuckle2INList.Add(lz)
            End If
            If lll = LoBuckle2_number Then
                lz = LL - LoBuckle2BB - Buckle2WH
                LoBuckle2INList.Add(lz)
            End If
        Next
        LoBuckle2INList.Insert(0, Buckle2B)   '插入第一个值
        Dim lll1 As Integer
        ' Lower openings follow the same direction rule as the upper ones, with no panel offset.
        For lll1 = 0 To LoBuckle2_number
            If Buckle2J_direction = False Then
                lz = LoBuckle2INList(lll1) + Buckle2WH + Buckle2_kle_reserve
                LoBuckle2ONList.Add(lz)
            End If
            If Buckle2J_direction = True Then
                lz = LoBuckle2INList(lll1) - Buckle2_kle_reserve
                LoBuckle2ONList.Add(lz)
            End If
        Next
        '----------------------------------------------------------------------------      
        'left背板卡扣
        Dim TBuckle2INList_left As New List(Of Double) '创建位置点集列表
        ' TBuckle2INList_left holds the raw left positions. TBuckle2INList_V receives the left
        ' opening positions, and the left window tests below read from it.
        Dim TBuckle2INList_V As New List(Of Double) '创建位置点集列表

        Dim TBuckle2_number_index As Integer
        Dim left_minY_1 As Double
        Dim left_maxY_1 As Double
        Dim left_H As Double
        ' left_H is the Y span over all left points, including index 0. The result equals
        ' left_maxY.Y - left_minY.Y.
        For TBuckle2_number_index = 0 To left_points.Count - 1
            If TBuckle2_number_index = 0 Then
                left_minY_1 = left_points(TBuckle2_number_index).Y
                left_maxY_1 = left_points(TBuckle2_number_index).Y
            End If
            If left_points(TBuckle2_number_index).Y < left_minY_1 Then
                left_minY_1 = left_points(TBuckle2_number_index).Y
            End If
            If left_points(TBuckle2_number_index).Y > left_maxY_1 Then
                left_maxY_1 = left_points(TBuckle2_number_index).Y
            End If
            left_H = left_maxY_1 - left_minY_1
        Next


        '获取左向卡扣数量
        Dim left_TBuckle2_number As Double
        Dim left_TBuckle2BB As Double
        ' The count is held as a Double here, but the same floor formula applies. A short left
        ' profile gives 0 or a negative count, and the loops below then add nothing beyond the
        ' inserted B.
        left_TBuckle2_number = Math.Floor((left_H - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        left_TBuckle2BB = left_H - Buckle2B - Buckle2J * left_TBuckle2_number - Buckle2WH * (left_TBuckle2_number + 1)
        Dim left_number As Integer
        Dim left_TZ As Double
        ' Positions run B + J + WH, then one more J + WH each step, with the last taken from
        ' left_H - leftover - WH.
        For left_number = 1 To left_TBuckle2_number
            If left_number = 1 Then
                left_TZ = Buckle2B + Buckle2J + Buckle2WH
                TBuckle2INList_left.Add(left_TZ)
            End If
            If 1 < left_number And left_number < left_TBuckle2_number Then
                left_TZ = left_TZ + Buckle2J + Buckle2WH
                TBuckle2INList_left.Add(left_TZ)
            End If
            If left_number = left_TBuckle2_number Then
                left_TZ = left_H - left_TBuckle2BB - Buckle2WH
                TBuckle2INList_left.Add(left_TZ)
            End If
        Next
        TBuckle2INList_left.Insert(0, Buckle2B)   '插入第一个值
        Dim c As Integer
        ' Opening positions for the left profile follow the same direction rule, with no offset.
        For c = 0 To left_TBuckle2_number
            '背板开孔位置
            If Buckle2J_direction = False Then
                left_TZ = TBuckle2INList_left(c) + Buckle2WH + Buckle2_kle_reserve
                TBuckle2INList_V.Add(left_TZ)
            End If
            If Buckle2J_direction = True Then
                left_TZ = TBuckle2INList_left(c) - Buckle2_kle_reserve
                TBuckle2INList_V.Add(left_TZ)
            End If
        Next

        '---------------------------------------------------------------------------------------------------
        'right背板卡扣
        Dim TBuckle2INList_right As New List(Of Double) '创建位置点集列表
        ' TBuckle2ONList_right receives the right opening positions, which the right window test
        ' reads below.
        Dim TBuckle2ONList_right As New List(Of Double) '创建位置点集列表

        Dim right_minY_1 As Double
        Dim right_maxY_1 As Double
        Dim right_H As Double
        ' The loop counter is reused from the left scan, and right_H is the full Y span of the
        ' right points.
        For TBuckle2_number_index = 0 To right_points.Count - 1
            If TBuckle2_number_index = 0 Then
                right_minY_1 = right_points(TBuckle2_number_index).Y
                right_maxY_1 = right_points(TBuckle2_number_index).Y
            End If
            If right_points(TBuckle2_number_index).Y < right_minY_1 Then
                right_minY_1 = right_points(TBuckle2_number_index).Y
            End If
            If right_points(TBuckle2_number_index).Y > right_maxY_1 Then
                right_maxY_1 = right_points(TBuckle2_number_index).Y
            End If
            right_H = right_maxY_1 - right_minY_1
        Next

        '获取右向卡扣数量
        Dim right_TBuckle2_number As Double
        Dim right_TBuckle2BB As Double
        ' The right count and leftover use the same formula on right_H.
        right_TBuckle2_number = Math.Floor((right_H - Buckle2B - Buckle2WH) / (Buckle2J + Buckle2WH))     '对间距取整运算
        right_TBuckle2BB = right_H - Buckle2B - Buckle2J * right_TBuckle2_number - Buckle2WH * (right_TBuckle2_number + 1)

        Dim right_TZ As Double
        Dim right_number As Integer
        ' Positions follow the same first, middle and last pattern as the left side.
        For right_number = 1 To right_TBuckle2_number
            If right_number = 1 Then
                right_TZ = Buckle2B + Buckle2J + Buckle2WH
                TBuckle2INList_right.Add(right_TZ)
            End If
            If 1 < right_number And right_number < right_TBuckle2_number Then
                right_TZ = right_TZ + Buckle2J + Buckle2WH
                TBuckle2INList_right.Add(right_TZ)
            End If
            If right_number = right_TBuckle2_number Then
                right_TZ = right_H - right_TBuckle2BB - Buckle2WH
                TBuckle2INList_right.Add(right_TZ)
            End If
        Next
        TBuckle2INList_right.Insert(0, Buckle2B)   '插入第一个值
        Dim right_TZ1 As Integer
        ' Opening positions for the right side follow the same direction rule, with no offset.
        For right_TZ1 = 0 To right_TBuckle2_number
            If Buckle2J_direction = False Then
                right_TZ = TBuckle2INList_right(right_TZ1) + Buckle2WH + Buckle2_kle_reserve
                TBuckle2ONList_right.Add(right_TZ)
            End If
            If Buckle2J_direction = True Then
                right_TZ = TBuckle2INList_right(right_TZ1) - Buckle2_kle_reserve
                TBuckle2ONList_right.Add(right_TZ)
            End If
        Next

        '----------------------------------------------------------------------------------------------------------------
        Dim V_T_left As New List(Of Double) '创建位置点集列表
        Dim V_T_right As New List(Of Double) '创建位置点集列表
        Dim T_and2_VT As New List(Of Double) '创建位置点集列表
        Dim T_and2_TV As New List(Of Double) '创建位置点集列表
        Dim T_cut_left As New List(Of Double) '创建位置点集列表
        Dim T_cut_right As New List(Of Double) '创建位置点集列表
        Dim V_left As New List(Of Double) '创建位置点集列表
        Dim V_right As New List(Of Double) '创建位置点集列表
        Dim left_TBuckle2Inpoint_List As New List(Of Double) '创建位置点集列表
        Dim right_TBuckle2Inpoint_List As New List(Of Double) '创建位置点集列表
        Dim UP_left As New List(Of Double) '创建位置点集列表
        Dim up_right As New List(Of Double) '创建位置点集列表

        '---------------------------------------------------------------------------------------------
        'left与upper，lower，right相交
        Dim left_top_c1_left As Integer
        Dim left_mean_left As Double
        Dim left_mean_right As Double
        Dim left_mean_right_T As Double
        ' For every segment of the left outline where Y rises, each left opening is tested against
        ' that segment. An index is recorded if its buckle window lies strictly between the
        ' segment's lower and upper Y, and a further middle value also falls inside. An index can
        ' be added once per matching segment.
        For left_top_c1_left = 1 To left_points.Count - 1

            If left_points(left_top_c1_left).Y > left_points(left_top_c1_left - 1).Y Then
                Dim left_number_index As Integer

                For left_number_index = 0 To TBuckle2INList_V.Count - 1
                    If Buckle2J_direction = False Then
                        Dim left_minY_1_up As Double

                        ' With direction False, the window spans from pos - Buckle2_Width up to
                        ' pos, measured from left_minY.Y. Example: base 0, pos 302, width 20 gives
                        ' a window from 282 to 302, which must fit inside the segment's Y range.
                        left_minY_1_up = left_minY.Y + TBuckle2INList_V(left_number_index)
                        left_mean_left = left_minY.Y + TBuckle2INList_V(left_number_index) - Buckle2_Width
                        left_mean_right = left_minY.Y + TBuckle2INList_V(left_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)

                        If left_minY_1_up < left_points(left_top_c1_left).Y And left_mean_left > left_points(left_top_c1_left - 1).Y Then
                            If left_mean_right < left_points(left_top_c1_left).Y And left_mean_right > left_points(left_top_c1_left - 1).Y Then
                                left_TBuckle2Inpoint_List.Add(left_number_index)
                            End If
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim left_minY_1_up_T As Double
                        ' With direction True, the window spans from pos - reserve up to pos +
                        ' Buckle2_Width. The middle check adds WH and reserve and subtracts the
                        ' usable width (Buckle2_Width - Buckle2_Width_reserve).
                        left_minY_1_up_T = left_minY.Y + TBuckle2INList_V(left_number_index) + Buckle2_Width
                        left_mean_left = left_minY.Y + TBuckle2INList_V(left_number_index) - Buckle2_kle_reserve
                        left_mean_right_T = left_minY.Y + TBuckle2INList_V(left_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)

                        If left_minY_1_up_T < left_points(left_top_c1_left).Y And left_mean_left > left_points(left_top_c1_left - 1).Y Then
                            If left_mean_right_T < left_points(left_top_c1_left).Y And left_mean_right_T > left_points(left_top_c1_left - 1).Y Then
                                left_TBuckle2Inpoint_List.Add(left_number_index)
                            End If
                        End If
                    End If
                Next
            End If

        Next


        Dim left_top_c1_right As Integer
        Dim right_minY_1_mean_left As Double
        Dim right_mean_right_down As Double
        Dim right_mean_right_up As Double
        ' The right outline is tested on segments where Y falls. The previous point is the top and
        ' the current point is the bottom, and the window formulas are the same as on the left
        ' side, built from right_minY.Y.
        For left_top_c1_right = 1 To right_points.Count - 1
            If right_points(left_top_c1_right).Y < right_points(left_top_c1_right - 1).Y Then
                Dim right_number_index As Integer

                For right_number_index = 0 To TBuckle2ONList_right.Count - 1
                    If Buckle2J_direction = False Then
                        Dim right_minY_1_mean_right As Double
                        right_minY_1_mean_right = right_minY.Y + TBuckle2ONList_right(right_number_index)
                        right_minY_1_mean_left = right_minY.Y + TBuckle2ONList_right(right_number_index) - Buckle2_Width
                        right_mean_right_down = right_minY.Y + TBuckle2ONList_right(right_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)
                        If right_minY_1_mean_right < right_points(left_top_c1_right - 1).Y And right_minY_1_mean_left > right_points(left_top_c1_right).Y Then
                            If right_mean_right_down < right_points(left_top_c1_right - 1).Y And right_mean_right_down > right_points(left_top_c1_right).Y Then
                                right_TBuckle2Inpoint_List.Add(right_number_index)
                            End If
                        End If
                    End If

                    If Buckle2J_direction = True Then
                        Dim right_minY_1_mean_right_T As Double
                        right_minY_1_mean_right_T = right_minY.Y + TBuckle2ONList_right(right_number_index) + Buckle2_Width
                        right_minY_1_mean_left = right_minY.Y + TBuckle2ONList_right(right_number_index) - Buckle2_kle_reserve
                        right_mean_right_up = right_minY.Y + TBuckle2ONList_right(right_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)
                        If right_minY_1_mean_right_T < right_points(left_top_c1_right - 1).Y And right_minY_1_mean_left > right_points(left_top_c1_right).Y Then
                            If right_mean_right_up < right_points(left_top_c1_right - 1).Y And right_mean_right_up > right_points(left_top_c1_right).Y Then
                                right_TBuckle2Inpoint_List.Add(right_number_index)
                            End If
                        End If
                    End If
                Next
            End If
        Next


        Dim Ts_T As Integer
        Dim T_prev_X As Double
        Dim T_cur_X As Double
        Dim T_number_index As Integer
        Dim T2_number_index As Integer
        Dim T_minY_1_left As Double
        Dim T_minY_1_right As Double
        Dim T2_minY_1_left As Double
        Dim T2_minY_1_right As Double
        ' Back buckles are tested in X against the transverse outline. Falling-X segments feed
        ' T_cut_left and rising-X segments feed T_cut_right. The base is T_H, the minimum X found
        ' from index 1 onward.
        For Ts_T = 1 To T_points.Count - 1

            If T_points(Ts_T).X < T_points(Ts_T - 1).X Then
                T_prev_X = T_points(Ts_T - 1).X

                For T_number_index = 0 To TBuckle2INList.Count - 1
                    If Buckle2J_direction = False Then
                        ' With direction False, the window runs from pos - BaseOffset up to pos +
                        ' usable width. With direction True, it runs from pos + WH - usable width
                        ' up to pos + WH. Here the usable width is Buckle2_Width -
                        ' Buckle2_Width_reserve.
                        T_minY_1_left = T_H + TBuckle2INList(T_number_index) + Buckle2_Width - Buckle2_Width_reserve
                        T_minY_1_right = T_H + TBuckle2INList(T_number_index) - BaseOffset
                    End If
                    If Buckle2J_direction = True Then
                        T_minY_1_left = T_H + TBuckle2INList(T_number_index) + Buckle2WH
                        T_minY_1_right = T_H + TBuckle2INList(T_number_index) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)
                    End If
                    ' The index is kept only if the window lies strictly inside the segment's X
                    ' range, below the previous point's X and above the current point's X.
                    If T_minY_1_left < T_prev_X And T_minY_1_right > T_points(Ts_T).X Then
                        T_cut_left.Add(T_number_index)
                    End If
                Next
            End If

            ' On a rising segment the current point is the high end and the previous point the low
            ' end. The same window must fit between them.
            If T_points(Ts_T).X > T_points(Ts_T - 1).X Then
                T_cur_X = T_points(Ts_T).X

                For T2_number_index = 0 To TBuckle2INList.Count - 1
                    If Buckle2J_direction = False Then
                        T2_minY_1_left = T_H + TBuckle2INList(T2_number_index) + Buckle2_Width - Buckle2_Width_reserve
                        T2_minY_1_right = T_H + TBuckle2INList(T2_number_index) - BaseOffset
                    End If
                    If Buckle2J_direction = True Then
                        T2_minY_1_left = T_H + TBuckle2INList(T2_number_index) + Buckle2WH
                        T2_minY_1_right = T_H + TBuckle2INList(T2_number_index) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)
                    End If
                    If T2_minY_1_left < T_cur_X And T2_minY_1_right > T_points(Ts_T - 1).X Then
                        T_cut_right.Add(T2_number_index)
                    End If
                Next
            End If
        Next


        Dim V_S As Integer
        Dim V_S_minY_1_down As Double
        Dim V_S_mean_right As Double
        Dim left_V_S_mean_right As Double
        Dim V_S_up_down As Double
        Dim V_S_up_left As Double
        Dim V_S_up_right As Double
        ' Back openings mapped onto the vertical panel (TBuckle2ONList_V) are tested in Y from
        ' V_minY.Y. Falling segments fill T_and2_VT and rising segments fill T_and2_TV. Each test
        ' also checks that the middle value lies inside the segment.
        For V_S = 1 To V_points.Count - 1

            If V_points(V_S).Y < V_points(V_S - 1).Y Then

                Dim V_S_number_index As Integer
                For V_S_number_index = 0 To TBuckle2ONList_V.Count - 1

                    If Buckle2J_direction = False Then
                        Dim V_S_minY_1_up As Double
                        V_S_minY_1_up = V_minY.Y + TBuckle2ONList_V(V_S_number_index)
                        V_S_minY_1_down = V_minY.Y + TBuckle2ONList_V(V_S_number_index) - Buckle2_Width - BaseOffset
                        V_S_mean_right = V_minY.Y + TBuckle2ONList_V(V_S_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)
                        If V_S_minY_1_up < V_points(V_S - 1).Y And V_S_minY_1_down > V_points(V_S).Y Then

                            If V_S_mean_right < V_points(V_S - 1).Y And V_S_mean_right > V_points(V_S).Y Then
                                T_and2_VT.Add(V_S_number_index)
                            End If
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim left_V_S_minY_1_up As Double
                        left_V_S_minY_1_up = V_minY.Y + TBuckle2ONList_V(V_S_number_index) + Buckle2_Width
                        V_S_minY_1_down = V_minY.Y + TBuckle2ONList_V(V_S_number_index) - Buckle2_kle_reserve
                        left_V_S_mean_right = V_minY.Y + TBuckle2ONList_V(V_S_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)

                        If left_V_S_minY_1_up < V_points(V_S - 1).Y And V_S_minY_1_down > V_points(V_S).Y Then
                            If left_V_S_mean_right > V_points(V_S).Y And left_V_S_mean_right < V_points(V_S - 1).Y Then

                                T_and2_VT.Add(V_S_number_index)
                            End If
                        End If
                    End If
                Next
            End If
            If V_points(V_S).Y > V_points(V_S - 1).Y Then

                Dim V_S_up_up_number_index As Integer
                For V_S_up_up_number_index = 0 To TBuckle2ONList_V.Count - 1

                    If Buckle2J_direction = False Then
                        Dim V_S_up_minY_1_up As Double
                        V_S_up_minY_1_up = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index)
                        V_S_up_down = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index) - Buckle2_Width - BaseOffset
                        V_S_up_right = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)
                        If V_S_up_minY_1_up < V_points(V_S).Y And V_S_up_down > V_points(V_S - 1).Y Then

                            If V_S_up_right < V_points(V_S).Y And V_S_up_right > V_points(V_S - 1).Y Then

                                T_and2_TV.Add(V_S_up_up_number_index)
                            End If
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim left_V_S_up_minY_1_up As Double
                        left_V_S_up_minY_1_up = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index) + Buckle2_Width
                        V_S_up_left = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index) - Buckle2_kle_reserve
                        V_S_up_right = V_minY.Y + TBuckle2ONList_V(V_S_up_up_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)

                        If left_V_S_up_minY_1_up < V_points(V_S).Y And V_S_up_left > V_points(V_S - 1).Y Then
                            If V_S_up_right < V_points(V_S).Y And V_S_up_right > V_points(V_S - 1).Y Then
                                T_and2_TV.Add(V_S_up_up_number_index)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Enumerable.Intersect keeps the distinct values of the first list that also occur in the
        ' second, in first-list order. A back index therefore survives only if it fit both a
        ' falling and a rising segment, and each of the results below holds it at most once.
        Dim T_cut As List(Of Double) = T_cut_left.Intersect(T_cut_right).ToList()
        Dim T_V_cut As List(Of Double) = T_and2_VT.Intersect(T_and2_TV).ToList()
        ' The final back results compare indices by number across profiles. An index is kept only
        ' if the same ordinal appears in both lists.
        T_and2_left = T_cut.Intersect(left_TBuckle2Inpoint_List).ToList()
        T_and2_right = T_cut.Intersect(right_TBuckle2Inpoint_List).ToList()
        T_and2_V = T_cut.Intersect(T_V_cut).ToList()
        ' T_and2_VT has already been used in T_V_cut, so clearing it here leaves the final
        ' intersections unchanged.
        V_T_left.Clear()
        T_and2_VT.Clear()


        Dim V_left_V_S_number_V0 As Integer
        Dim V_left_top As Double
        Dim V_left_T_minY_1_right As Double
        Dim V_right_top As Double
        Dim V_right_T_minY_1_right As Double
        ' Only segments lying exactly on the vertical profile's minimum X (falling Y) or maximum X
        ' (rising Y) are tested. The comparison is exact floating-point equality, so edge points
        ' must carry identical X values in the file.
        For V_left_V_S_number_V0 = 1 To V_points.Count - 1
            If V_points(V_left_V_S_number_V0).Y < V_points(V_left_V_S_number_V0 - 1).Y And V_points(V_left_V_S_number_V0 - 1).X = V_minX.X And V_points(V_left_V_S_number_V0).X = V_minX.X Then
                V_left_top = V_points(V_left_V_S_number_V0 - 1).Y
                Dim V_left_T_and2_number_index As Integer
                For V_left_T_and2_number_index = 0 To VBuckle2INList.Count - 1

                    If Buckle2J_direction = False Then
                        Dim V_left_T_minY_1_left As Double
                        V_left_T_minY_1_left = V_minY.Y + VBuckle2INList(V_left_T_and2_number_index) + Buckle2_Width - Buckle2_Width_reserve
                        V_left_T_minY_1_right = V_minY.Y + VBuckle2INList(V_left_T_and2_number_index) - BaseOffset
                        ' With direction False, the window from pos - BaseOffset up to pos +
                        ' usable width, measured from V_minY.Y, must lie strictly between the
                        ' segment's bottom Y and V_left_top.
                        If V_left_T_minY_1_left < V_left_top And V_left_T_minY_1_right > V_points(V_left_V_S_number_V0).Y Then
                            V_left.Add(V_left_T_and2_number_index)
                        End If

                    End If
                    If Buckle2J_direction = True Then
                        Dim V_left_left_T_minY_1_left As Double
                        V_left_left_T_minY_1_left = V_minY.Y + VBuckle2INList(V_left_T_and2_number_index) + Buckle2WH
                        V_left_T_minY_1_right = V_minY.Y + VBuckle2INList(V_left_T_and2_number_index) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)

                        If V_left_left_T_minY_1_left < V_left_top And V_left_T_minY_1_right > V_points(V_left_V_S_number_V0).Y Then
                            V_left.Add(V_left_T_and2_number_index)
                        End If
                    End If

                Next
            End If

            ' On the right edge, Y rises, so the current point is the top. The same two window
            ' formulas are tested against the previous point's Y as the bottom.
            If V_points(V_left_V_S_number_V0).Y > V_points(V_left_V_S_number_V0 - 1).Y And V_points(V_left_V_S_number_V0 - 1).X = V_maxX.X And V_points(V_left_V_S_number_V0).X = V_maxX.X Then
                V_right_top = V_points(V_left_V_S_number_V0).Y
                Dim V_right_T_and2_number_index As Integer
                For V_right_T_and2_number_index = 0 To VBuckle2INList.Count - 1

                    If Buckle2J_direction = False Then
                        Dim V_right_T_minY_1_left As Double
                        V_right_T_minY_1_left = V_minY.Y + VBuckle2INList(V_right_T_and2_number_index) + Buckle2_Width - Buckle2_Width_reserve
                        V_right_T_minY_1_right = V_minY.Y + VBuckle2INList(V_right_T_and2_number_index) - BaseOffset

                        If V_right_T_minY_1_left < V_right_top And V_right_T_minY_1_right > V_points(V_left_V_S_number_V0 - 1).Y Then
                            V_right.Add(V_right_T_and2_number_index)
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim V_right_left_T_minY_1_left As Double
                        V_right_left_T_minY_1_left = V_minY.Y + VBuckle2INList(V_right_T_and2_number_index) + Buckle2WH
                        V_right_T_minY_1_right = V_minY.Y + VBuckle2INList(V_right_T_and2_number_index) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)

                        If V_right_left_T_minY_1_left < V_right_top And V_right_T_minY_1_right > V_points(V_left_V_S_number_V0 - 1).Y Then
                            V_right.Add(V_right_T_and2_number_index)
                        End If
                    End If
                Next

            End If
        Next

        '''''''''''''''''''''''''''''背板与纵截面''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim V_T_S As Integer
        Dim V_T_down As Double
        Dim V_T_mean_right As Double
        Dim V_T_mean_right_T As Double
        Dim V_T2_down As Double
        Dim V_T2_mean_right_T As Double
        ' Vertical openings mapped onto the back panel (VBuckle2ONList_T) are tested in X from
        ' T_minX.X. Falling-X segments feed V_T_left and rising-X segments feed V_T_right.
        For V_T_S = 1 To T_points.Count - 1
            If T_points(V_T_S).X < T_points(V_T_S - 1).X Then
                Dim V_T_index As Integer
                For V_T_index = 0 To VBuckle2ONList_T.Count - 1
                    If Buckle2J_direction = False Then
                        Dim V_T_up As Double
                        V_T_up = T_minX.X + VBuckle2ONList_T(V_T_index)
                        V_T_down = T_minX.X + VBuckle2ONList_T(V_T_index) - Buckle2_Width - BaseOffset
                        V_T_mean_right = T_minX.X + VBuckle2ONList_T(V_T_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)
                        If V_T_up < T_points(V_T_S - 1).X And V_T_down > T_points(V_T_S).X Then
                            If V_T_mean_right < T_points(V_T_S - 1).X And V_T_mean_right > T_points(V_T_S).X Then
                                V_T_left.Add(V_T_index)
                            End If
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim V_T_up_T As Double
                        V_T_up_T = T_minX.X + VBuckle2ONList_T(V_T_index) + Buckle2_Width
                        V_T_down = T_minX.X + VBuckle2ONList_T(V_T_index) - Buckle2_kle_reserve
                        V_T_mean_right_T = T_minX.X + VBuckle2ONList_T(V_T_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)
                        If V_T_up_T < T_points(V_T_S - 1).X And V_T_down > T_points(V_T_S).X Then
                            If V_T_mean_right_T > T_points(V_T_S).X And V_T_mean_right_T < T_points(V_T_S - 1).X Then
                                V_T_left.Add(V_T_index)
                            End If
                        End If
                    End If
                Next
            End If
            If T_points(V_T_S).X > T_points(V_T_S - 1).X Then
                Dim V_T2_index As Integer
                For V_T2_index = 0 To VBuckle2ONList_T.Count - 1
                    If Buckle2J_direction = False Then
                        Dim V_T2_up As Double
                        V_T2_up = T_minX.X + VBuckle2ONList_T(V_T2_index)
                        V_T2_down = T_minX.X + VBuckle2ONList_T(V_T2_index) - Buckle2_Width - BaseOffset
                        ' On rising segments with direction False, only the outer window is
                        ' checked. With direction True, the middle value must also fall inside.
                        If V_T2_up < T_points(V_T_S).X And V_T2_down > T_points(V_T_S - 1).X Then
                            V_T_right.Add(V_T2_index)
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim V_T2_up_T As Double
                        V_T2_up_T = T_minX.X + VBuckle2ONList_T(V_T2_index) + Buckle2_Width
                        V_T2_down = T_minX.X + VBuckle2ONList_T(V_T2_index) - Buckle2_kle_reserve
                        V_T2_mean_right_T = T_minX.X + VBuckle2ONList_T(V_T2_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)
                        If V_T2_up_T < T_points(V_T_S).X And V_T2_down > T_points(V_T_S - 1).X Then
                            If V_T2_mean_right_T < T_points(V_T_S).X And V_T2_mean_right_T > T_points(V_T_S - 1).X Then
                                V_T_right.Add(V_T2_index)
                            End If
                        End If
                    End If
                Next
            End If
        Next


        Dim UP_I As Integer
        Dim UP_UP_minY_1_down As Double
        Dim UP_mean_right_down As Double
        Dim left_UP_mean_right_down As Double
        ' Upper openings are tested against segments of the upper outline where X falls, using
        ' up_minX.X as the base. With direction False the window is pos - Buckle2_Width to pos,
        ' and with direction True it is pos - reserve to pos + Buckle2_Width.
        For UP_I = 1 To up_points.Count - 1
            If up_points(UP_I).X < up_points(UP_I - 1).X Then
                Dim UP_I_number_index As Integer
                For UP_I_number_index = 0 To UPBuckle2ONList.Count - 1

                    If Buckle2J_direction = False Then
                        Dim UP_UP_minY_1_up As Double
                        UP_UP_minY_1_up = up_minX.X + UPBuckle2ONList(UP_I_number_index)
                        UP_UP_minY_1_down = up_minX.X + UPBuckle2ONList(UP_I_number_index) - Buckle2_Width
                        UP_mean_right_down = up_minX.X + UPBuckle2ONList(UP_I_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)
                        If UP_UP_minY_1_up < up_points(UP_I - 1).X And UP_UP_minY_1_down > up_points(UP_I).X Then
                            If UP_mean_right_down < up_points(UP_I - 1).X And UP_mean_right_down > up_points(UP_I).X Then
                                UP_left.Add(UP_I_number_index)  '创建数量点集列表
                            End If
                        End If

                    End If

                    If Buckle2J_direction = True Then
                        Dim left_UP_UP_minY_1_up As Double
                        left_UP_UP_minY_1_up = up_minX.X + UPBuckle2ONList(UP_I_number_index) + Buckle2_Width
                        UP_UP_minY_1_down = up_minX.X + UPBuckle2ONList(UP_I_number_index) - Buckle2_kle_reserve
                        left_UP_mean_right_down = up_minX.X + UPBuckle2ONList(UP_I_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)
                        If left_UP_UP_minY_1_up < up_points(UP_I - 1).X And UP_UP_minY_1_down > up_points(UP_I).X Then
                            If left_UP_mean_right_down < up_points(UP_I - 1).X And left_UP_mean_right_down > up_points(UP_I).X Then
                                UP_left.Add(UP_I_number_index)  '创建数量点集列表
                            End If
                        End If

                    End If
                Next
            End If
        Next


        '---------------------------------------------------------------------------------------------------
        Dim up_I_TBuckle2_number As Integer
        Dim lower_cut_down As Double
        Dim lower_cut_mean_right As Double
        Dim lower_cut_mean_right_T As Double
        ' The up_right list is filled from the lower profile. It takes lower openings on rising-X
        ' segments, measured from lower_minX.X, with the same window and middle checks as the
        ' upper test.
        For up_I_TBuckle2_number = 1 To lower_points.Count - 1
            If lower_points(up_I_TBuckle2_number).X > lower_points(up_I_TBuckle2_number - 1).X Then
                Dim up_I_TBuckle2_number_index As Integer
                For up_I_TBuckle2_number_index = 0 To LoBuckle2ONList.Count - 1
                    If Buckle2J_direction = False Then
                        Dim up_I_TBuckle2_number_bottom_L As Double
                        up_I_TBuckle2_number_bottom_L = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index)
                        lower_cut_down = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index) - Buckle2_Width
                        lower_cut_mean_right = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index) - Buckle2_kle_reserve - Buckle2WH + (Buckle2_Width - Buckle2_Width_reserve)

                        If up_I_TBuckle2_number_bottom_L < lower_points(up_I_TBuckle2_number).X And lower_cut_down > lower_points(up_I_TBuckle2_number - 1).X Then
                            If lower_cut_mean_right < lower_points(up_I_TBuckle2_number).X And lower_cut_mean_right > lower_points(up_I_TBuckle2_number - 1).X Then
                                up_right.Add(up_I_TBuckle2_number_index)
                            End If
                        End If
                    End If
                    If Buckle2J_direction = True Then
                        Dim lup_I_TBuckle2_number_bottom_L As Double
                        lup_I_TBuckle2_number_bottom_L = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index) + Buckle2_Width
                        lower_cut_down = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index) - Buckle2_kle_reserve
                        lower_cut_mean_right_T = lower_minX.X + LoBuckle2ONList(up_I_TBuckle2_number_index) + Buckle2WH + Buckle2_kle_reserve - (Buckle2_Width - Buckle2_Width_reserve)

                        If lup_I_TBuckle2_number_bottom_L < lower_points(up_I_TBuckle2_number).X And lower_cut_down > lower_points(up_I_TBuckle2_number - 1).X Then
                            If lower_cut_mean_right_T < lower_points(up_I_TBuckle2_number).X And lower_cut_mean_right_T > lower_points(up_I_TBuckle2_number - 1).X Then
                                up_right.Add(up_I_TBuckle2_number_index)
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' V_and2_UP, V_and2_LOWER and V_and2_T need an index on both side edges of the vertical
        ' profile, V_and2_T also on both directions of the back profile.
        Dim V_T_cut As List(Of Double) = V_T_left.Intersect(V_T_right).ToList()
        ' Each index in these results is distinct because Intersect removes repeats, even when a
        ' buckle fit several segments of one outline.
        Dim V_side_cut As List(Of Double) = V_left.Intersect(V_right).ToList()
        V_and2_UP = V_side_cut.Intersect(UP_left).ToList()
        V_and2_LOWER = V_side_cut.Intersect(up_right).ToList()
        V_and2_T = V_side_cut.Intersect(V_T_cut).ToList()
        Dim UP_in_cut As New List(Of Double) '创建位置点集列表
        Dim lower_in_cut As New List(Of Double) '创建位置点集列表

        ''上板缺口位置判定
        Dim up_cut_index As Integer
        Dim up_cut_top As Double
        Dim up_cut_left As Double
        Dim up_cut_right As Double
        ' Raw upper positions are tested from UPBH on falling-X segments, with the same cut window
        ' as the back panel. The previous point's X is the top limit.
        For up_cut_index = 1 To up_points.Count - 1
            If up_points(up_cut_index).X < up_points(up_cut_index - 1).X Then
                up_cut_top = up_points(up_cut_index - 1).X
                Dim up_cut_number As Integer
                For up_cut_number = 0 To UPBuckle2INList.Count - 1
                    If Buckle2J_direction = False Then
                        up_cut_left = UPBH + UPBuckle2INList(up_cut_number) + Buckle2_Width - Buckle2_Width_reserve
                        up_cut_right = UPBH + UPBuckle2INList(up_cut_number) - BaseOffset
                    End If
                    If Buckle2J_direction = True Then
                        up_cut_left = UPBH + UPBuckle2INList(up_cut_number) + Buckle2WH
                        up_cut_right = UPBH + UPBuckle2INList(up_cut_number) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)
                    End If
                    If up_cut_left < up_cut_top And up_cut_right > up_points(up_cut_index).X Then
                        UP_in_cut.Add(up_cut_number)
                    End If
                Next
            End If
        Next

        '下缺口
        Dim lower_cut_index As Integer
        Dim lower_cut_top As Double
        Dim lower_cut_left As Double
        Dim lower_cut_right As Double
        ' Raw lower positions are tested from LB on rising-X segments. The current point's X is
        ' the top limit and the previous point's X the bottom.
        For lower_cut_index = 1 To lower_points.Count - 1
            If lower_points(lower_cut_index).X > lower_points(lower_cut_index - 1).X Then
                lower_cut_top = lower_points(lower_cut_index).X
                Dim lower_cut_number As Integer
                For lower_cut_number = 0 To LoBuckle2INList.Count - 1
                    If Buckle2J_direction = False Then
                        lower_cut_left = LB + LoBuckle2INList(lower_cut_number) + Buckle2_Width - Buckle2_Width_reserve
                        lower_cut_right = LB + LoBuckle2INList(lower_cut_number) - BaseOffset
                    End If
                    If Buckle2J_direction = True Then
                        lower_cut_left = LB + LoBuckle2INList(lower_cut_number) + Buckle2WH
                        lower_cut_right = LB + LoBuckle2INList(lower_cut_number) + Buckle2WH - (Buckle2_Width - Buckle2_Width_reserve)
                    End If
                    If lower_cut_left < lower_cut_top And lower_cut_right > lower_points(lower_cut_index - 1).X Then
                        lower_in_cut.Add(lower_cut_number)
                    End If
                Next
            End If
        Next

        ' Upper and lower cut indices are intersected by number with the left and right side
        ' indices. These are the last four shared results the method produces.
        UP_and2_Left = UP_in_cut.Intersect(left_TBuckle2Inpoint_List).ToList()
        UP_and2_right = UP_in_cut.Intersect(right_TBuckle2Inpoint_List).ToList()
        Lower_and2_Left = lower_in_cut.Intersect(left_TBuckle2Inpoint_List).ToList()
        Lower_and2_right = lower_in_cut.Intersect(right_TBuckle2Inpoint_List).ToList()
    End Sub
End Class
End Namespace
