' Loads six section outlines (transverse, vertical, left, right, upper and lower) from hex-encoded
' data files stored beside the assembly. It spaces slots and pin holes evenly along each outline
' and records which slots fit on the outline's edges. Share_Buckle1 works entirely through fields
' of the partial Cabinet class. It clears every shared list, fills the point, DEEP and wire-hole
' lists from the files, finds each outline's extreme points and takes the edge offsets AA1 and AA2
' from the checkbox options. It then builds slot start (IN) and end (ON) position lists, tests
' each slot against consecutive point pairs, and combines the per-outline index lists with LINQ
' Intersect into the T_and1_*, V_and1_*, UP_and1_* and Lower_and1_* results.
Imports System.Text.RegularExpressions

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Data
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Text

Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports obmelia


Namespace SoftKey
Partial Public Class Cabinet
    '共用的
    Public Sub Share_Buckle1()
        ' Every shared output list is emptied before anything is read, so results from an earlier
        ' call never mix with this one; when the method exits early, the lists for sections not
        ' yet reached stay empty.
        TBuckle1INList.Clear()
        VBuckle1INList.Clear()
        TBuckle1ONList.Clear()
        VBuckle1ONList.Clear()
        TBuckle1ONList_V.Clear()
        VBuckle1ONList_T.Clear()
        UPBuckle1INList.Clear()
        UPBuckle1ONList.Clear()

        LoBuckle1INList.Clear()
        LoBuckle1ONList.Clear()
        '=================
        T_points.Clear()
        V_points.Clear()
        right_points.Clear()
        left_points.Clear()
        up_points.Clear()
        lower_points.Clear()


        ' The DEEP lists receive the position/value pairs found in each section file; this method
        ' fills them but reads nothing back from them.
        T_DEEP.Clear()
        V_DEEP.Clear()
        left_DEEP.Clear()
        right_DEEP.Clear()
        up_DEEP.Clear()
        lower_DEEP.Clear()

        ' The eight hole lists are rebuilt further down: the six WireHole lists from TWire and
        ' Vwire shifted by the edge offsets, and T_Hole and V_Hole from the pin spacing.
        left_WireHole.Clear()
        right_WireHole.Clear()
        V_WireHole.Clear()
        up_WireHole.Clear()
        lower_WireHole.Clear()
        T_WireHole.Clear()
        T_Hole.Clear()
        V_Hole.Clear()
        ' Wire holes are parsed only from the transverse and vertical files; these two local lists
        ' hold them unshifted until the offsets AA1 and AA2 are known.
        Dim TWire As New List(Of PrileNor.WireHole)
        Dim Vwire As New List(Of PrileNor.WireHole)
        ' The active document's editor reports the too-few-points messages that end the method
        ' early.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ' Every section file is looked up in a subfolder of the folder that holds the loaded
        ' assembly, so the data folders must sit beside the assembly file.
        Dim dirName As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        ' The file holds a text of hex digit pairs, two characters per byte; its length must be
        ' even, because for an odd length the last Substring(i, 2) reaches past the end and
        ' throws.
        Dim hexString As String = File.ReadAllText(Path.Combine(dirName, "transverse\Public\transverse.HDs"))
        Dim bytes As Byte() = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            ' Convert.ToByte with base 16 throws FormatException on any pair that is not two hex
            ' digits, and that aborts the whole load.
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str2 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines() As String = HDkey.DecryptString(str2).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Lines are split on Environment.NewLine only, and empty lines are dropped. A file whose
        ' lines are separated differently arrives as one long line, and then only the first point,
        ' DEEP and wire match in it is kept. Each line is tried against all three patterns
        ' independently, and the patterns are unanchored, so one line may feed more than one list.
        For Each line As String In lines
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim regexWire = "shape: ([\d\.-]+), x: ([\d\.-]+), y: ([\d\.-]+), w: ([\d\.-]+), h: ([\d\.-]+)"
            ' Regex.Match returns only the first match in the line, so at most one point, one DEEP
            ' pair and one wire hole come from any line.
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)
            Dim match_reX1Q As Match = Regex.Match(line, regexWire)



            If match_reX1P.Success Then
                ' Double.Parse reads these values in the invariant number format. A captured token such
                ' as "1-2" fits the pattern but throws FormatException, and that aborts the whole
                ' load.
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                ' Points are kept in file order; the segment tests further down treat each
                ' consecutive pair as one edge of the outline, so reordering the file changes
                ' which slots fit.
                T_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                ' This pass fills T_DEEP with the pair as read; nothing in this method uses it
                ' afterwards.
                T_DEEP.Add(New DEEP(position, value))


            End If

            If match_reX1Q.Success Then
                Dim shape As Double = Double.Parse(match_reX1Q.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim x As Double = Double.Parse(match_reX1Q.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match_reX1Q.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim w As Double = Double.Parse(match_reX1Q.Groups(4).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim h As Double = Double.Parse(match_reX1Q.Groups(5).Value, System.Globalization.CultureInfo.InvariantCulture)
                ' The five captured numbers go into WireHole in the order shape, x, y, w, h; only
                ' x is changed when the holes are later copied to the section lists.
                TWire.Add(New PrileNor.WireHole(shape, x, y, w, h))
            End If


        Next

        ' Two points are the minimum for one edge; with fewer the method stops here, before any
        ' other section file is opened.
        If T_points.Count < 2 Then
            ed.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If

        '找到中横截面的最大和最小点 2d

        T_maxX = T_points(0)
        T_minX = T_points(0)
        T_maxY = T_points(0)
        T_minY = T_points(0)

        ' One pass records the whole Point3d that holds each extreme coordinate. Strict
        ' comparisons mean ties keep the earliest point: for (0,0), (100,50), (100,-20), T_maxX is
        ' (100,50) and T_minY is (100,-20).
        For Each p As Point3d In T_points
            If p.X > T_maxX.X Then
                T_maxX = p
            End If

            If p.X < T_minX.X Then
                T_minX = p
            End If


            If p.Y > T_maxY.Y Then
                T_maxY = p
            End If

            If p.Y < T_minY.Y Then
                T_minY = p
            End If
        Next
        'Vertical
        hexString = File.ReadAllText(Path.Combine(dirName, "Vertical\Public\Vertical.HDs"))

        ' The vertical file is decoded the same way and must meet the same even-length hex rule.
        bytes = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str3 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines2() As String = HDkey.DecryptString(str3).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Same three patterns as the transverse pass; points go to V_points, pairs to V_DEEP and
        ' wire holes to Vwire.
        For Each line As String In lines2
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim regexWire = "shape: ([\d\.-]+), x: ([\d\.-]+), y: ([\d\.-]+), w: ([\d\.-]+), h: ([\d\.-]+)"
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)
            Dim match_reX1Q As Match = Regex.Match(line, regexWire)



            If match_reX1P.Success Then
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                V_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                V_DEEP.Add(New DEEP(position, value))


            End If

            If match_reX1Q.Success Then
                Dim shape As Double = Double.Parse(match_reX1Q.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim x As Double = Double.Parse(match_reX1Q.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim y As Double = Double.Parse(match_reX1Q.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim w As Double = Double.Parse(match_reX1Q.Groups(4).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim h As Double = Double.Parse(match_reX1Q.Groups(5).Value, System.Globalization.CultureInfo.InvariantCulture)
                Vwire.Add(New PrileNor.WireHole(shape, x, y, w, h))
            End If


        Next

        ' Stopping here leaves the transverse lists filled and the left, right, upper and lower
        ' lists empty.
        If V_points.Count < 2 Then
            ed.WriteMessage("未加载纵截面")
            Exit Sub
        End If
        '找到纵截面的最大和最小点 2d
        V_maxY = V_points(0)
        V_minY = V_points(0)
        V_maxX = V_points(0)
        V_minX = V_points(0)

        ' V_minY later serves as the origin of the vertical slot tests, and the vertical Y span
        ' also feeds AA2.
        For Each p As Point3d In V_points

            If p.Y > V_maxY.Y Then
                V_maxY = p
            End If

            If p.Y < V_minY.Y Then
                V_minY = p
            End If

            If p.X > V_maxX.X Then
                V_maxX = p
            End If

            If p.X < V_minX.X Then
                V_minX = p
            End If


        Next

        'left
        hexString = File.ReadAllText(Path.Combine(dirName, "left\Public\left.HDs"))

        bytes = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str4 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines3() As String = HDkey.DecryptString(str4).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' The left file is scanned only for points and DEEP pairs, so a wire-hole line there is
        ' ignored.
        For Each line As String In lines3
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)

            If match_reX1P.Success Then
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                left_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                left_DEEP.Add(New DEEP(position, value))


            End If
        Next
        If left_points.Count < 2 Then
            ed.WriteMessage("未设置左侧截面")
            Exit Sub
        End If
        '找到Y轴的最大和最小点 2d
        left_maxY = left_points(0)
        left_minY = left_points(0)
        left_maxX = left_points(0)
        left_minX = left_points(0)


        ' left_maxY and left_minY give the left section's height, which the checkbox1 and
        ' checkbox7 options compare with the transverse width; left_minY is also the origin of the
        ' left slot test.
        For Each p As Point3d In left_points

            If p.Y > left_maxY.Y Then
                left_maxY = p
            End If

            If p.Y < left_minY.Y Then
                left_minY = p
            End If


            If p.X > left_maxX.X Then
                left_maxX = p
            End If

            If p.X < left_minX.X Then
                left_minX = p
            End If


        Next
        ed.WriteMessage(vbCrLf)

        'Right
        hexString = File.ReadAllText(Path.Combine(dirName, "right\Public\right.HDs"))

        bytes = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str5 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines4() As String = HDkey.DecryptString(str5).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Right section parsing mirrors the left one; right_minY becomes the origin of the right
        ' slot test.
        For Each line As String In lines4
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)

            If match_reX1P.Success Then
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                right_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                right_DEEP.Add(New DEEP(position, value))


            End If
        Next

        ' Stopping here leaves the upper and lower lists empty.
        If right_points.Count < 2 Then
            ed.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If

        right_maxY = right_points(0)
        right_minY = right_points(0)

        right_maxX = right_points(0)
        right_minX = right_points(0)


        For Each p As Point3d In right_points

            If p.Y > right_maxY.Y Then
                right_maxY = p
            End If

            If p.Y < right_minY.Y Then
                right_minY = p
            End If

            If p.X > right_maxX.X Then
                right_maxX = p
            End If

            If p.X < right_minX.X Then
                right_minX = p
            End If
        Next
        If left_points.Count < 2 Then
            ed.WriteMessage("未设置左侧截面")
            Exit Sub
        End If


        'upper
        hexString = File.ReadAllText(Path.Combine(dirName, "upper\Public\upper.HDs"))

        bytes = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str6 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines5() As String = HDkey.DecryptString(str6).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Upper section: its X span feeds AA2, and its points are tested against the upper slot
        ' lists.
        For Each line As String In lines5
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)

            If match_reX1P.Success Then
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                up_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                up_DEEP.Add(New DEEP(position, value))


            End If
        Next

        ' From here on only the lower file is still unread.
        If up_points.Count < 2 Then
            ed.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If


        up_maxY = up_points(0)
        up_minY = up_points(0)

        up_maxX = up_points(0)
        up_minX = up_points(0)

        For Each p As Point3d In up_points

            If p.Y > up_maxY.Y Then
                up_maxY = p
            End If

            If p.Y < up_minY.Y Then
                up_minY = p
            End If

            If p.X > up_maxX.X Then
                up_maxX = p
            End If

            If p.X < up_minX.X Then
                up_minX = p
            End If
        Next
        '下
        hexString = File.ReadAllText(Path.Combine(dirName, "lower\Public\lower.HDs"))

        bytes = New Byte(hexString.Length \ 2 - 1) {}
        For i As Integer = 0 To hexString.Length - 1 Step 2
            bytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
        Next
        ' 将hex字符串转换为原始文本
        Dim str7 As String = System.Text.Encoding.UTF8.GetString(bytes)

        ' 按行拆分字符串并存储到数组中
        Dim lines6() As String = HDkey.DecryptString(str7).Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

        ' Lower section parsing is identical; lower_minX becomes the origin of the lower slot
        ' test.
        For Each line As String In lines6
            Dim regexlengthPOINT As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
            Dim regexlengthDEEP As String = "position: ([\d\.-]+), value: ([\d\.-]+)"
            Dim match_reX1P As Match = Regex.Match(line, regexlengthPOINT)
            Dim match_reX1D As Match = Regex.Match(line, regexlengthDEEP)

            If match_reX1P.Success Then
                Dim SX1 As Double = Double.Parse(match_reX1P.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SY1 As Double = Double.Parse(match_reX1P.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim SZ1 As Double = Double.Parse(match_reX1P.Groups(3).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim startPoint As New Point3d(SX1, SY1, SZ1)
                lower_points.Add(startPoint)
            End If
            If match_reX1D.Success Then
                Dim position As Double = Double.Parse(match_reX1D.Groups(1).Value, System.Globalization.CultureInfo.InvariantCulture)
                Dim value As Double = Double.Parse(match_reX1D.Groups(2).Value, System.Globalization.CultureInfo.InvariantCulture)


                lower_DEEP.Add(New DEEP(position, value))


            End If
        Next
        ' Past this check all six outlines have at least two points, so every span loop and edge
        ' loop below runs at least once.
        If lower_points.Count < 2 Then
            ed.WriteMessage("点数据不足，无法绘制线段。")
            Exit Sub
        End If


        lower_minY = lower_points(0)
        lower_maxY = lower_points(0)

        lower_minX = lower_points(0)
        lower_maxX = lower_points(0)

        For Each p As Point3d In lower_points
            If p.Y < lower_minY.Y Then
                lower_minY = p
            End If
            If p.Y > lower_maxY.Y Then
                lower_maxY = p
            End If

            If p.X < lower_minX.X Then
                lower_minX = p
            End If

            If p.X > lower_maxX.X Then
                lower_maxX = p
            End If
        Next

        '开始换算
        Dim AA1, AA2, A2, A3, A4, AA1_V As Double
        '判断距离

        '优先级第一 =============锁扣边部偏移============
        '1使用绘制线AB推距离
        If F3checkbox1 = True Then
            ' Option 1 takes the gap left when the transverse X width is set into the left
            ' section's Y height, less Tbias: a height of 1200, a width of 1000 and Tbias 30 give
            ' AA1 = 200 - 30 = 170. The three options are separate Ifs, so if several are true the
            ' last one wins (7 over 2 over 1), and with none set AA1 stays 0.
            AA1 = left_maxY.Y - left_minY.Y - (T_maxX.X - T_minX.X) - Tbias
        End If
        '2直接推距离
        If F3checkbox2 = True Then
            ' Option 2 takes Tbias itself as the offset, 30 in the example above.
            AA1 = Tbias
        End If
        '3默认值中部
        If F3checkbox7 = True Then
            ' Option 3 centres the transverse section in the left height: half the gap, 100 for
            ' the example's 1200 and 1000.
            AA1 = (left_maxY.Y - left_minY.Y - (T_maxX.X - T_minX.X)) / 2
        End If
        '第二部分V型
        '1使用绘制线AB推距离
        If F3checkbox3 = True Then
            ' The same three options apply to the vertical section, measured against the upper
            ' section's X width and using Vbias; with no checkbox set AA2 stays 0.
            AA2 = up_maxX.X - up_minX.X - (V_maxY.Y - V_minY.Y) - Vbias
        End If
        '2直接推距离
        If F3checkbox4 = True Then
            AA2 = Vbias
        End If
        '3默认值中部
        If F3checkbox8 = True Then
            ' Centred: an upper width of 900 and a vertical height of 700 give AA2 = 100.
            AA2 = (up_maxX.X - up_minX.X - (V_maxY.Y - V_minY.Y)) / 2
        End If


        ' MD1 moves positions from the transverse frame into the vertical one and MD2 moves them
        ' the other way; with AA1 = 170 and AA2 = 100, MD1 = 70 and MD2 = -70.
        Dim MD1 As Double = AA1 - AA2
        Dim MD2 As Double = AA2 - AA1
        ' Transverse wire holes are copied into the vertical frame: x gains MD1, while shape, y, w
        ' and h are kept.
        For Each XItem In TWire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + MD1
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            V_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))
        Next

        ' The left and right sections share the transverse offset AA1, so both lists get the same
        ' x values.
        For Each XItem In TWire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + AA1
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            left_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))
        Next
        For Each XItem In TWire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + AA1
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            right_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))
        Next
        ' Vertical wire holes go to the transverse list shifted by MD2, the reverse of the move
        ' applied above.
        For Each XItem In Vwire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + MD2
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            T_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))
        Next


        ' The upper and lower sections share the vertical offset AA2.
        For Each XItem In Vwire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + AA2
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            up_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))
        Next

        For Each XItem In Vwire
            Dim shape As Double = XItem.shape
            Dim V_x As Double = XItem.X + AA2
            Dim V_y As Double = XItem.Y
            Dim V_w As Double = XItem.W
            Dim v_h As Double = XItem.H
            lower_WireHole.Add(New PrileNor.WireHole(shape, V_x, V_y, V_w, v_h))

        Next

        ' T_startX and T_endX hold the smallest and largest X the span loop sees; T_startX is also
        ' the origin of the transverse start test further down.
        Dim T_startX As Double
        Dim T_endX As Double
        Dim lengthT As Double
        ' lengthT is recalculated on every pass, so after the loop it is the width from T_startX
        ' to T_endX; the earlier point check makes the loop run at least once.
        For i As Integer = 1 To T_points.Count - 1
            Dim left As Point3d = T_points(0)
            Dim right As Point3d = T_points(0)
            If i = 1 Then
                T_startX = T_points(i).X
                T_endX = T_points(i).X
            End If
            If T_points(i).X < T_startX Then
                T_startX = T_points(i).X
            End If
            If T_points(i).X > T_endX Then
                T_endX = T_points(i).X
            End If
            lengthT = T_endX - T_startX

        Next
        '获取中横的锁扣数量

        TBuckle1_number = Math.Floor((lengthT - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        ' The count is how many slot-plus-gap steps of (Buckle1J + Buckle1WH) fit after the first
        ' slot at Buckle1B, and TBuckle1BB is the length left over after the last slot. For
        ' lengthT 1000, Buckle1B 50, Buckle1WH 20 and Buckle1J 200: count = Floor(930 / 220) = 4
        ' and TBuckle1BB = 1000 - 50 - 800 - 100 = 50. Buckle1J + Buckle1WH must be positive for a
        ' finite count.
        TBuckle1BB = lengthT - Buckle1B - Buckle1J * TBuckle1_number - Buckle1WH * (TBuckle1_number + 1)

        ' A2 is still 0 when this loop starts, so entry i equals Buckle1B + i × (Buckle1J +
        ' Buckle1WH), and the last entry, derived from TBuckle1BB, lands on that same value; the
        ' example gives 270, 490, 710 and 930. With a count of 1 the first and last branches both
        ' run and add the same value twice, and with a count below 1 nothing is added.
        For i As Integer = 1 To TBuckle1_number
            If i = 1 Then
                A2 = Buckle1B + A2 + Buckle1J + Buckle1WH
                TBuckle1INList.Add(A2)
            End If

            If 1 < i And i < TBuckle1_number Then
                A2 = A2 + Buckle1J + Buckle1WH
                TBuckle1INList.Add(A2)
            End If

            If i = TBuckle1_number Then
                A2 = lengthT - TBuckle1BB - Buckle1WH
                TBuckle1INList.Add(A2)
            End If

        Next

        ' Putting Buckle1B at index 0 makes the list the start of every slot (50, 270, 490, 710,
        ' 930 in the example); the loops below read indices 0 to the count.
        TBuckle1INList.Insert(0, Buckle1B)
        ' End positions: forward adds the slot width Buckle1WH and Buckle1_kle_reserve to the
        ' start, reverse subtracts the reserve, and both then shift by AA1. With start 270, width
        ' 20, reserve 5 and AA1 170, forward gives 465 and reverse 435. A count below 0 makes this
        ' loop run zero times, leaving the ON lists empty.
        For i As Integer = 0 To TBuckle1_number
            If Buckle1J_direction = False Then
                '正向
                A2 = TBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve + AA1
                ' The same slot in the vertical section's frame: plus MD1, as the wire holes and
                ' buckle 2 (T_L) are moved.
                A3 = TBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve + MD1
                TBuckle1ONList.Add(A2)
                TBuckle1ONList_V.Add(A3)

            End If
            If Buckle1J_direction = True Then
                '反向
                A2 = TBuckle1INList(i) - Buckle1_kle_reserve + AA1
                A3 = TBuckle1INList(i) - Buckle1_kle_reserve + MD1
                TBuckle1ONList.Add(A2)
                TBuckle1ONList_V.Add(A3)
            End If

        Next


        '==============================================销孔
        Dim SPEN As Double = Math.Floor((lengthT - Me.hole_spacing_B * 2) / Me.hole_spacing)
        ' The first pin hole sits hole_spacing_B in from the start, the last sits hole_spacing_B
        ' in from the end, and SPEN holes at hole_spacing steps lie between, all shifted by AA1.
        ' For lengthT 1000, hole_spacing_B 100 and hole_spacing 300: SPEN = Floor(800 / 300) = 2,
        ' and T_Hole gets 100, 400, 700 and 900, each plus AA1.
        Dim hola As Double = Me.hole_spacing_B + AA1
        ' The counter runs from 0 to SPEN + 1, so for SPEN of 0 or more the list gets SPEN + 2
        ' entries; hole_spacing must be nonzero for SPEN to be finite.
        For j As Double = 0 To SPEN + 1
            If j = 0 Then
                T_Hole.Add(hola)
            End If
            If j > 0 And j < SPEN + 1 Then
                T_Hole.Add(hola + Me.hole_spacing)
                hola += Me.hole_spacing
            End If
            If j = SPEN + 1 Then
                T_Hole.Add(lengthT - Me.hole_spacing_B + AA1)
            End If
        Next
        '=============================================
        '第二部分V型
        '==========================================求值
        Dim V_startY As Double
        Dim V_endY As Double
        Dim lengthV As Double
        ' lengthV is the Y span found by this loop, recalculated on each pass like lengthT.
        For i As Integer = 1 To V_points.Count - 1
            Dim left As Point3d = V_points(0)
            Dim right As Point3d = V_points(0)
            If i = 1 Then
                V_startY = V_points(i).Y
                V_endY = V_points(i).Y
            End If
            If V_points(i).Y < V_startY Then
                V_startY = V_points(i).Y
            End If
            If V_points(i).Y > V_endY Then
                V_endY = V_points(i).Y
            End If
            lengthV = V_endY - V_startY

        Next

        ' The count and leftover use the same formula as the transverse section, applied to
        ' lengthV.
        VBuckle1_number = Math.Floor((lengthV - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        VBuckle1BB = lengthV - Buckle1B - Buckle1J * VBuckle1_number - Buckle1WH * (VBuckle1_number + 1)

        ' A4 is 0 here, so the vertical starts also follow Buckle1B + i × (Buckle1J + Buckle1WH).
        For i As Integer = 1 To VBuckle1_number
            If i = 1 Then
                A4 = Buckle1B + A4 + Buckle1J + Buckle1WH
                VBuckle1INList.Add(A4)
            End If

            If 1 < i And i < VBuckle1_number Then
                A4 = A4 + Buckle1J + Buckle1WH
                VBuckle1INList.Add(A4)
            End If

            If i = VBuckle1_number Then
                A4 = lengthV - VBuckle1BB - Buckle1WH
                VBuckle1INList.Add(A4)
            End If

        Next

        ' As with the transverse list, Buckle1B at index 0 turns this into the list of vertical
        ' slot starts.
        VBuckle1INList.Insert(0, Buckle1B)
        ' Forward and reverse ends are built as for the transverse slots, shifted by AA2 for the
        ' vertical frame.
        For i As Integer = 0 To VBuckle1_number
            If Buckle1J_direction = False Then
                '正向
                A4 = VBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve + AA2
                ' Vertical slots are moved into the transverse frame by adding MD2.
                AA1_V = VBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve + MD2
                VBuckle1ONList.Add(A4)
                VBuckle1ONList_T.Add(AA1_V)

            End If
            If Buckle1J_direction = True Then
                '反向
                A4 = VBuckle1INList(i) - Buckle1_kle_reserve + AA2
                AA1_V = VBuckle1INList(i) - Buckle1_kle_reserve + MD2
                VBuckle1ONList.Add(A4)
                VBuckle1ONList_T.Add(AA1_V)
            End If

        Next


        '==============================================销孔
        Dim SPEN_V As Double = Math.Floor((lengthV - Me.hole_spacing_B * 2) / Me.hole_spacing)
        ' Vertical pin holes follow the transverse rule on lengthV, shifted by AA2.
        Dim hola_V As Double = Me.hole_spacing_B + AA2
        For j As Double = 0 To SPEN_V + 1
            If j = 0 Then
                V_Hole.Add(hola_V)
            End If
            If j > 0 And j < SPEN_V + 1 Then
                V_Hole.Add(hola_V + Me.hole_spacing)
                hola_V += Me.hole_spacing
            End If
            If j = SPEN_V + 1 Then
                V_Hole.Add(lengthV - Me.hole_spacing_B + AA2)
            End If
        Next

        '上
        Dim up_startX As Double
        Dim up_endX As Double
        Dim lengthUp As Double
        ' The upper section's length is its X span; this loop covers every point, so up_startX
        ' ends equal to up_minX.X.
        For i As Integer = 0 To up_points.Count - 1
            If i = 0 Then
                up_startX = up_points(i).X
                up_endX = up_points(i).X
            End If
            If up_points(i).X < up_startX Then
                up_startX = up_points(i).X
            End If
            If up_points(i).X > up_endX Then
                up_endX = up_points(i).X
            End If

            lengthUp = up_endX - up_startX

        Next

        ' The count and leftover use the same formula, applied to lengthUp.
        UPBuckle1_number = Math.Floor((lengthUp - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        UPBuckle1BB = lengthUp - Buckle1B - Buckle1J * UPBuckle1_number - Buckle1WH * (UPBuckle1_number + 1)

        ' A2 still holds a value from the earlier loops, so the first branch sets it straight from
        ' Buckle1B instead of adding to it; the starts again follow Buckle1B + i × (Buckle1J +
        ' Buckle1WH).
        For i As Integer = 1 To UPBuckle1_number
            If i = 1 Then
                A2 = Buckle1B + Buckle1J + Buckle1WH
                UPBuckle1INList.Add(A2)
            End If

            If 1 < i And i < UPBuckle1_number Then
                A2 = A2 + Buckle1J + Buckle1WH
                UPBuckle1INList.Add(A2)
            End If

            If i = UPBuckle1_number Then
                A2 = lengthUp - UPBuckle1BB - Buckle1WH
                UPBuckle1INList.Add(A2)
            End If

        Next

        UPBuckle1INList.Insert(0, Buckle1B)
        ' Upper end positions take no AA offset, because the upper slot test measures them from
        ' up_minX.
        For i As Integer = 0 To UPBuckle1_number
            If Buckle1J_direction = False Then
                '正向
                A2 = UPBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve
                UPBuckle1ONList.Add(A2)

            End If
            If Buckle1J_direction = True Then
                '反向
                A2 = UPBuckle1INList(i) - Buckle1_kle_reserve
                UPBuckle1ONList.Add(A2)
            End If

        Next

        '下
        '===========
        Dim lower_startX As Double
        Dim lower_endX As Double
        Dim lengthLower As Double
        ' The lower length is the full X span, so lower_startX ends equal to lower_minX.X.
        For i As Integer = 0 To lower_points.Count - 1
            If i = 0 Then
                lower_startX = lower_points(i).X
                lower_endX = lower_points(i).X
            End If
            If lower_points(i).X < lower_startX Then
                lower_startX = lower_points(i).X
            End If
            If lower_points(i).X > lower_endX Then
                lower_endX = lower_points(i).X
            End If
            lengthLower = lower_endX - lower_startX

        Next

        ' The count and leftover use the same formula, applied to lengthLower.
        LoBuckle1_number = Math.Floor((lengthLower - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        LoBuckle1BB = lengthLower - Buckle1B - Buckle1J * LoBuckle1_number - Buckle1WH * (LoBuckle1_number + 1)

        ' Lower starts are built exactly like the upper ones.
        For i As Integer = 1 To LoBuckle1_number
            If i = 1 Then
                A2 = Buckle1B + Buckle1J + Buckle1WH
                LoBuckle1INList.Add(A2)
            End If

            If 1 < i And i < LoBuckle1_number Then
                A2 = A2 + Buckle1J + Buckle1WH
                LoBuckle1INList.Add(A2)
            End If

            If i = LoBuckle1_number Then
                A2 = lengthLower - LoBuckle1BB - Buckle1WH
                LoBuckle1INList.Add(A2)
            End If

        Next

        ' Buckle1B at index 0 again turns this into the list of slot starts.
        LoBuckle1INList.Insert(0, Buckle1B)
        ' Like the upper ends, the lower ends carry no offset.
        For i As Integer = 0 To LoBuckle1_number
            If Buckle1J_direction = False Then
                '正向
                A2 = LoBuckle1INList(i) + Buckle1WH + Buckle1_kle_reserve
                LoBuckle1ONList.Add(A2)

            End If
            If Buckle1J_direction = True Then
                '反向
                A2 = LoBuckle1INList(i) - Buckle1_kle_reserve
                LoBuckle1ONList.Add(A2)
            End If
        Next


        ' Local lists for the left section: the _y list holds slot starts along its height, and
        ' the _x list holds the forward or reverse end positions.
        Dim Left_Buc1_List_y As New List(Of Double)
        Dim Left_Buc1_List_x As New List(Of Double)
        '左1
        Dim left_startY As Double
        Dim left_endY As Double
        Dim lengthLeft As Double
        ' The left length is the full Y span, so left_startY ends equal to left_minY.Y.
        For i As Integer = 0 To left_points.Count - 1
            If i = 0 Then
                left_startY = left_points(i).Y
                left_endY = left_points(i).Y
            End If
            If left_points(i).Y < left_startY Then
                left_startY = left_points(i).Y
            End If
            If left_points(i).Y > left_endY Then
                left_endY = left_points(i).Y
            End If
            lengthLeft = left_endY - left_startY

        Next
        ' The count and leftover use the same formula, applied to the left height.
        Dim Lleft_number As Double = Math.Floor((lengthLeft - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        Dim LLeft_BB As Double = lengthLeft - Buckle1B - Buckle1J * Lleft_number - Buckle1WH * (Lleft_number + 1)

        ' Left starts follow the same arithmetic series, with Buckle1B inserted at index 0
        ' afterwards.
        For i As Integer = 1 To Lleft_number
            If i = 1 Then
                A2 = Buckle1B + Buckle1J + Buckle1WH
                Left_Buc1_List_y.Add(A2)
            End If

            If 1 < i And i < Lleft_number Then
                A2 = A2 + Buckle1J + Buckle1WH
                Left_Buc1_List_y.Add(A2)
            End If

            If i = Lleft_number Then
                A2 = lengthLeft - LLeft_BB - Buckle1WH
                Left_Buc1_List_y.Add(A2)
            End If

        Next

        Left_Buc1_List_y.Insert(0, Buckle1B)
        ' Left end positions carry no offset; the left test measures them from left_minY.
        For i As Integer = 0 To Lleft_number
            If Buckle1J_direction = False Then
                '正向
                A2 = Left_Buc1_List_y(i) + Buckle1WH + Buckle1_kle_reserve
                Left_Buc1_List_x.Add(A2)

            End If
            If Buckle1J_direction = True Then
                '反向
                A2 = Left_Buc1_List_y(i) - Buckle1_kle_reserve
                Left_Buc1_List_x.Add(A2)
            End If
        Next

        ' The right section gets its own start and end lists, built by the same steps as the left
        ' one.
        Dim Right_Buc1_List_y As New List(Of Double)
        Dim Right_Buc1_List_x As New List(Of Double)
        '右1
        Dim right_startY As Double
        Dim right_endY As Double
        Dim lengthRight As Double
        For i As Integer = 0 To right_points.Count - 1
            If i = 0 Then
                right_startY = right_points(i).Y
                right_endY = right_points(i).Y
            End If
            If right_points(i).Y < right_startY Then
                right_startY = right_points(i).Y
            End If
            If right_points(i).Y > right_endY Then
                right_endY = right_points(i).Y
            End If
            lengthRight = right_endY - right_startY

        Next
        ' The count and leftover use the same formula, applied to the right height.
        Dim Rright_number As Double = Math.Floor((lengthRight - Buckle1B - Buckle1WH) / (Buckle1J + Buckle1WH))
        Dim RRight_BB As Double = lengthRight - Buckle1B - Buckle1J * Rright_number - Buckle1WH * (Rright_number + 1)

        For i As Integer = 1 To Rright_number
            If i = 1 Then
                A2 = Buckle1B + Buckle1J + Buckle1WH
                Right_Buc1_List_y.Add(A2)
            End If

            If 1 < i And i < Rright_number Then
                A2 = A2 + Buckle1J + Buckle1WH
                Right_Buc1_List_y.Add(A2)
            End If

            If i = Rright_number Then
                A2 = lengthRight - RRight_BB - Buckle1WH
                Right_Buc1_List_y.Add(A2)
            End If

        Next

        Right_Buc1_List_y.Insert(0, Buckle1B)
        ' Right end positions are measured from right_minY in the right slot test.
        For i As Integer = 0 To Rright_number
            If Buckle1J_direction = False Then
                '正向
                A2 = Right_Buc1_List_y(i) + Buckle1WH + Buckle1_kle_reserve
                Right_Buc1_List_x.Add(A2)

            End If
            If Buckle1J_direction = True Then
                '反向
                A2 = Right_Buc1_List_y(i) - Buckle1_kle_reserve
                Right_Buc1_List_x.Add(A2)
            End If
        Next
        '============================

        '===========开始判断每个点需要设置几个部件

        Dim TBuckle1_List_x1 As New List(Of Double)
        ' Each list collects slot indices, stored as Double, for the slots that fit on one kind of
        ' edge. An index is added once for each fitting edge, so duplicates are possible until
        ' Intersect removes them.
        Dim TBuckle1_List_x2 As New List(Of Double)
        Dim VBuckle1_List_x1 As New List(Of Double)
        Dim VBuckle1_List_x2 As New List(Of Double)
        Dim TBuckle1_List_y1 As New List(Of Double)
        Dim TBuckle1_List_y2 As New List(Of Double)
        Dim VBuckle1_List_y1 As New List(Of Double)
        Dim VBuckle1_List_y2 As New List(Of Double)
        Dim LeftBuckle1_List As New List(Of Double)
        Dim RightBuckle1_List As New List(Of Double)
        Dim UpBuckle1_List_x1 As New List(Of Double)
        Dim lowerBuckle1_List_x1 As New List(Of Double)

        ' Each consecutive point pair is one edge of the left outline, and only edges whose Y
        ' rises are tested.
        For i As Integer = 1 To left_points.Count - 1
            Dim JABP1 As Double = left_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - left_points(i).X, 2)
            Dim JABP3 = left_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - left_points(i).Y, 2))

            If left_points(i).Y > left_points(i - 1).Y Then
                For iL = 0 To Left_Buc1_List_x.Count - 1
                    If Buckle1J_direction = False Then
                        ' Forward: L11 is the slot end measured from left_minY, L12 lies
                        ' Buckle1_Width below it, and L13 reduces to left_minY + start +
                        ' Buckle1_Width - Buckle1_Width_reserve. With left_minY 0, start 270,
                        ' Buckle1WH 20, reserve 5, Buckle1_Width 40 and Buckle1_Width_reserve 10:
                        ' L11 = 295, L12 = 255 and L13 = 300.
                        Dim L11 = left_minY.Y + Left_Buc1_List_x(iL)
                        Dim L12 = left_minY.Y + Left_Buc1_List_x(iL) - Buckle1_Width
                        Dim L13 = left_minY.Y + Left_Buc1_List_x(iL) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        ' The slot fits when the edge reaches strictly past both L12 and L11 and
                        ' also contains L13. With the numbers above, an edge from Y 200 to Y 310
                        ' passes both tests, while one ending at Y 300 fails the L13 test.
                        If L11 < left_points(i).Y And L12 > left_points(i - 1).Y Then
                            If L13 < left_points(i).Y And L13 > left_points(i - 1).Y Then
                                LeftBuckle1_List.Add(iL)
                            End If
                        End If
                    End If

                    If Buckle1J_direction = True Then
                        ' Reverse: the window runs from start - 2 × reserve up to start - reserve
                        ' + Buckle1_Width, and L13 reduces to start + Buckle1WH - (Buckle1_Width -
                        ' Buckle1_Width_reserve), all measured above left_minY.
                        Dim L11 = left_minY.Y + Left_Buc1_List_x(iL) + Buckle1_Width
                        Dim L12 = left_minY.Y + Left_Buc1_List_x(iL) - Buckle1_kle_reserve
                        Dim L13 = left_minY.Y + Left_Buc1_List_x(iL) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If L11 < left_points(i).Y And L12 > left_points(i - 1).Y Then
                            If L13 < left_points(i).Y And L13 > left_points(i - 1).Y Then
                                LeftBuckle1_List.Add(iL)
                            End If
                        End If
                    End If


                Next
            End If
        Next
        '-----------------------------------------------------


        For i As Integer = 1 To right_points.Count - 1
            Dim JABP1 As Double = right_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - right_points(i).X, 2)
            Dim JABP3 = right_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - right_points(i).Y, 2))

            ' The right outline is tested on edges whose Y falls, so point i - 1 is the upper end
            ' of each edge.
            If right_points(i).Y < right_points(i - 1).Y Then
                For iL = 0 To Right_Buc1_List_x.Count - 1
                    If Buckle1J_direction = False Then
                        Dim L11 = right_minY.Y + Right_Buc1_List_x(iL)
                        Dim L12 = right_minY.Y + Right_Buc1_List_x(iL) - Buckle1_Width
                        Dim L13 = right_minY.Y + Right_Buc1_List_x(iL) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        ' Same window as the left test, checked against the falling edge's upper
                        ' and lower Y.
                        If L11 < right_points(i - 1).Y And L12 > right_points(i).Y Then
                            If L13 < right_points(i - 1).Y And L13 > right_points(i).Y Then
                                RightBuckle1_List.Add(iL)
                            End If
                        End If
                    End If

                    If Buckle1J_direction = True Then
                        Dim L11 = right_minY.Y + Right_Buc1_List_x(iL) + Buckle1_Width
                        Dim L12 = right_minY.Y + Right_Buc1_List_x(iL) - Buckle1_kle_reserve
                        Dim L13 = right_minY.Y + Right_Buc1_List_x(iL) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If L11 < right_points(i - 1).Y And L12 > right_points(i).Y Then
                            If L13 < right_points(i - 1).Y And L13 > right_points(i).Y Then
                                RightBuckle1_List.Add(iL)
                            End If
                        End If
                    End If
                Next
            End If
        Next


        ' Transverse edges are tested with the start list and T_startX; an edge with equal X at
        ' both ends falls into neither branch.
        For i As Integer = 1 To T_points.Count - 1
            Dim JABP1 As Double = T_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - T_points(i).X, 2)
            Dim JABP3 = T_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - T_points(i).Y, 2))

            Dim T30 As Double
            Dim T31 As Double
            Dim T32 As Double
            Dim T33 As Double

            ' On the transverse outline, segments where X falls go into y1 and segments where X
            ' rises go into y2. The test uses the start positions (IN list) measured from
            ' T_startX, with no AA offset.
            'up
            If T_points(i).X < T_points(i - 1).X Then
                ' T30 is the higher X of a falling edge, the bound the slot window must stay
                ' below.
                T30 = T_points(i - 1).X
                For it1 As Integer = 0 To TBuckle1INList.Count - 1
                    '正向,原点在左面，所以把Y加上去
                    If Buckle1J_direction = False Then
                        ' Forward window: it reaches from BaseOffset before the slot start to
                        ' Buckle1_Width - Buckle1_Width_reserve past it.
                        T31 = T_startX + TBuckle1INList(it1) + Buckle1_Width - Buckle1_Width_reserve
                        T32 = T_startX + TBuckle1INList(it1) - BaseOffset
                    End If
                    '反向,原点在左面，所以把Y加上去
                    If Buckle1J_direction = True Then
                        ' Reverse window: it ends at the slot's far side (start + Buckle1WH) and
                        ' reaches back Buckle1_Width - Buckle1_Width_reserve from there.
                        T31 = T_startX + TBuckle1INList(it1) + Buckle1WH
                        T32 = T_startX + TBuckle1INList(it1) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                    End If
                    ' The comparisons are strict, so a window that exactly touches an edge end
                    ' does not count as fitting.
                    If T31 < T30 And T32 > T_points(i).X Then
                        TBuckle1_List_y1.Add(it1)
                    End If
                Next

            End If
            ' Rising edges use the same windows, with T33 as their higher X.
            If T_points(i).X > T_points(i - 1).X Then
                T33 = T_points(i).X
                'down
                For it1 As Integer = 0 To TBuckle1INList.Count - 1
                    '正向,原点在左面，所以把Y加上去
                    If Buckle1J_direction = False Then
                        T31 = T_startX + TBuckle1INList(it1) + Buckle1_Width - Buckle1_Width_reserve
                        T32 = T_startX + TBuckle1INList(it1) - BaseOffset
                    End If
                    '反向,原点在左面，所以把Y加上去
                    If Buckle1J_direction = True Then
                        T31 = T_startX + TBuckle1INList(it1) + Buckle1WH
                        T32 = T_startX + TBuckle1INList(it1) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                    End If
                    If T31 < T33 And T32 > T_points(i - 1).X Then
                        TBuckle1_List_y2.Add(it1)
                    End If


                Next

            End If


        Next
        '============================================对比V
        For i As Integer = 1 To V_points.Count - 1
            Dim JABP1 As Double = V_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - V_points(i).X, 2)
            Dim JABP3 = V_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - V_points(i).Y, 2))

            Dim V11 As Double
            Dim V12 As Double
            Dim V13 As Double


            '1
            If V_points(i).Y < V_points(i - 1).Y Then
                ' Transverse slot ends shifted by MD1 are tested on the vertical outline's falling
                ' edges, measured from V_minY, so each transverse slot is checked where it lands
                ' in the vertical section.
                For iV1 = 0 To TBuckle1ONList_V.Count - 1
                    '正向

                    If Buckle1J_direction = False Then
                        ' Forward: the window reaches down from V11 by Buckle1_Width plus
                        ' BaseOffset, and the point V13 must also lie on the edge.
                        V11 = V_minY.Y + TBuckle1ONList_V(iV1)
                        V12 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_Width - BaseOffset
                        V13 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        If V11 < V_points(i - 1).Y And V12 > V_points(i).Y Then
                            If V13 < V_points(i - 1).Y And V13 > V_points(i).Y Then
                                VBuckle1_List_x1.Add(iV1)
                            End If
                        End If

                    End If
                    '反向

                    If Buckle1J_direction = True Then
                        ' Reverse: V11, V12 and V13 are the same as in the left reverse test,
                        ' measured from V_minY.
                        V11 = V_minY.Y + TBuckle1ONList_V(iV1) + Buckle1_Width
                        V12 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_kle_reserve
                        V13 = V_minY.Y + TBuckle1ONList_V(iV1) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If V11 < V_points(i - 1).Y And V12 > V_points(i).Y Then
                            If V13 > V_points(i).Y And V13 < V_points(i - 1).Y Then
                                VBuckle1_List_x1.Add(iV1)
                            End If
                        End If
                    End If

                Next
            End If

            '2
            If V_points(i).Y > V_points(i - 1).Y Then

                ' Rising vertical edges fill VBuckle1_List_x2 using the same windows.
                For iV1 = 0 To TBuckle1ONList_V.Count - 1
                    '正向

                    If Buckle1J_direction = False Then
                        V11 = V_minY.Y + TBuckle1ONList_V(iV1)
                        V12 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_Width - BaseOffset
                        V13 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        If V11 < V_points(i).Y And V12 > V_points(i - 1).Y Then
                            If V13 < V_points(i).Y And V13 > V_points(i - 1).Y Then
                                VBuckle1_List_x2.Add(iV1)
                            End If
                        End If

                    End If

                    '反向
                    If Buckle1J_direction = True Then
                        V11 = V_minY.Y + TBuckle1ONList_V(iV1) + Buckle1_Width
                        V12 = V_minY.Y + TBuckle1ONList_V(iV1) - Buckle1_kle_reserve
                        V13 = V_minY.Y + TBuckle1ONList_V(iV1) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If V11 < V_points(i).Y And V12 > V_points(i - 1).Y Then
                            If V13 < V_points(i).Y And V13 > V_points(i - 1).Y Then
                                VBuckle1_List_x2.Add(iV1)
                            End If
                        End If
                    End If

                Next
            End If


        Next

        '11与21求相同值
        Dim CList_and3 As List(Of Double) = TBuckle1_List_y1.Intersect(TBuckle1_List_y2).ToList()


        ' Intersect returns each common index once, in the order of the first list. CList_and3
        ' holds transverse slots that fit on both a falling and a rising transverse edge;
        ' CList_and3_V holds those whose shifted position fits on both kinds of vertical edge.
        Dim CList_and3_V As List(Of Double) = VBuckle1_List_x1.Intersect(VBuckle1_List_x2).ToList()
        ' The left and right lists are indexed by their own slot series, so index k here pairs
        ' transverse slot k with left or right slot k by position alone.
        T_and1_left = CList_and3.Intersect(LeftBuckle1_List).ToList()
        T_and1_right = CList_and3.Intersect(RightBuckle1_List).ToList()

        ' T_and1_V keeps transverse slots that fit on both sides of the transverse outline and
        ' also in the vertical section.
        T_and1_V = CList_and3.Intersect(CList_and3_V).ToList()


        ' CList_and3_V was already copied out by ToList, so clearing VBuckle1_List_x1 does not
        ' change it; TBuckle1_List_x1 is filled by the transverse-edge pass below.
        TBuckle1_List_x1.Clear()
        VBuckle1_List_x1.Clear()

        ' Vertical slots are now tested on their own outline: starts are measured from V_minY,
        ' falling edges go into VBuckle1_List_y1 and rising ones into VBuckle1_List_y2.
        For i As Integer = 1 To V_points.Count - 1
            Dim JABP1 As Double = V_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - V_points(i).X, 2)
            Dim JABP3 = V_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - V_points(i).Y, 2))

            Dim T31 As Double
            Dim T33 As Double

            '正向
            If V_points(i).Y < V_points(i - 1).Y Then
                T31 = V_points(i - 1).Y
                For it1 As Integer = 0 To VBuckle1INList.Count - 1
                    If Buckle1J_direction = False Then
                        ' Forward window as in the transverse start test, measured along Y.
                        Dim BC1 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1_Width - Buckle1_Width_reserve
                        Dim BC2 As Double = V_minY.Y + VBuckle1INList(it1) - BaseOffset

                        If BC1 < T31 And BC2 > V_points(i).Y Then
                            VBuckle1_List_y1.Add(it1)
                        End If


                    End If
                    If Buckle1J_direction = True Then
                        ' Reverse window from the slot's far side, as in the transverse start
                        ' test.
                        Dim BC1 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1WH
                        Dim BC2 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < T31 And BC2 > V_points(i).Y Then
                            VBuckle1_List_y1.Add(it1)
                        End If
                    End If
                Next
            End If
            '反向
            If V_points(i).Y > V_points(i - 1).Y Then
                ' T33 is the higher Y of a rising edge.
                T33 = V_points(i).Y
                For it1 As Integer = 0 To VBuckle1INList.Count - 1
                    If Buckle1J_direction = False Then
                        Dim BC1 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1_Width - Buckle1_Width_reserve
                        Dim BC2 As Double = V_minY.Y + VBuckle1INList(it1) - BaseOffset
                        If BC1 < T33 And BC2 > V_points(i - 1).Y Then
                            VBuckle1_List_y2.Add(it1)
                        End If


                    End If
                    If Buckle1J_direction = True Then
                        Dim BC1 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1WH
                        Dim BC2 As Double = V_minY.Y + VBuckle1INList(it1) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < T33 And BC2 > V_points(i - 1).Y Then
                            VBuckle1_List_y2.Add(it1)
                        End If

                    End If
                Next
            End If

        Next

        ' Vertical slot ends shifted by MD2 are tested on transverse edges measured from T_minX,
        ' so each vertical slot is checked where it lands in the transverse section.
        For i As Integer = 1 To T_points.Count - 1
            Dim JABP1 As Double = T_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - T_points(i).X, 2)
            Dim JABP3 = T_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - T_points(i).Y, 2))

            If T_points(i).X < T_points(i - 1).X Then
                For iV1 = 0 To VBuckle1ONList_T.Count - 1
                    '正向

                    If Buckle1J_direction = False Then
                        ' Forward: X31 is the shifted end, M1 lies Buckle1_Width plus BaseOffset
                        ' below it, and BC1 must also fall on the edge.
                        Dim X31 As Double = T_minX.X + VBuckle1ONList_T(iV1)
                        Dim M1 As Double = T_minX.X + VBuckle1ONList_T(iV1) - Buckle1_Width - BaseOffset
                        Dim BC1 As Double = T_minX.X + VBuckle1ONList_T(iV1) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)

                        If X31 < T_points(i - 1).X And M1 > T_points(i).X Then
                            If BC1 < T_points(i - 1).X And BC1 > T_points(i).X Then
                                TBuckle1_List_x1.Add(iV1)
                            End If
                        End If

                    End If
                    '反向

                    If Buckle1J_direction = True Then
                        ' Reverse: the window and the point W1 mirror the left reverse test,
                        ' measured from T_minX.
                        Dim X31 As Double = T_minX.X + VBuckle1ONList_T(iV1) + Buckle1_Width
                        Dim M1 As Double = T_minX.X + VBuckle1ONList_T(iV1) - Buckle1_kle_reserve
                        Dim W1 As Double = T_minX.X + VBuckle1ONList_T(iV1) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If X31 < T_points(i - 1).X And M1 > T_points(i).X Then
                            If W1 > T_points(i).X And W1 < T_points(i - 1).X Then
                                TBuckle1_List_x1.Add(iV1)
                            End If
                        End If

                    End If
                Next
            End If

            '判断是上部分绕过线

            If T_points(i).X > T_points(i - 1).X Then
                ' Rising transverse edges fill TBuckle1_List_x2.
                For iV1 = 0 To VBuckle1ONList_T.Count - 1
                    If Buckle1J_direction = False Then
                        Dim X31 As Double = T_minX.X + VBuckle1ONList_T(iV1)
                        Dim M1 As Double = T_minX.X + VBuckle1ONList_T(iV1) - Buckle1_Width - BaseOffset
                        Dim Y1 As Double = T_minY.Y
                        Dim O1 As Double = VBuckle1ONList_T(iV1)
                        Dim Q1 As Double = Buckle1_kle_reserve
                        Dim W1 As Double = Buckle1WH
                        Dim Z1 As Double = Buckle1_Width
                        Dim Z2 As Double = Buckle1_Width_reserve

                        If X31 < T_points(i).X And M1 > T_points(i - 1).X Then
                            TBuckle1_List_x2.Add(iV1)
                        End If

                    End If

                    If Buckle1J_direction = True Then
                        Dim X31 As Double = T_minX.X + VBuckle1ONList_T(iV1) + Buckle1_Width
                        Dim M1 As Double = T_minX.X + VBuckle1ONList_T(iV1) - Buckle1_kle_reserve
                        Dim W1 As Double = T_minX.X + VBuckle1ONList_T(iV1) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If X31 < T_points(i).X And M1 > T_points(i - 1).X Then
                            If W1 < T_points(i).X And W1 > T_points(i - 1).X Then


                                TBuckle1_List_x2.Add(iV1)

                            End If

                        End If

                    End If
                Next

            End If

        Next

        'up
        For i As Integer = 1 To up_points.Count - 1
            Dim JABP1 As Double = up_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - up_points(i).X, 2)
            Dim JABP3 = up_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - up_points(i).Y, 2))

            ' Upper outline: only edges whose X falls are tested, with end positions measured from
            ' up_minX.
            If up_points(i).X < up_points(i - 1).X Then
                For iUP = 0 To UPBuckle1ONList.Count - 1

                    If Buckle1J_direction = False Then
                        ' Same forward window and third point as the left test, taken along X.
                        Dim BC1 As Double = up_minX.X + UPBuckle1ONList(iUP)
                        Dim BC2 As Double = up_minX.X + UPBuckle1ONList(iUP) - Buckle1_Width
                        Dim BC4 As Double = up_minX.X + UPBuckle1ONList(iUP) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < up_points(i - 1).X And BC2 > up_points(i).X Then
                            If BC4 < up_points(i - 1).X And BC4 > up_points(i).X Then
                                UpBuckle1_List_x1.Add(iUP)
                            End If
                        End If

                    End If
                    If Buckle1J_direction = True Then
                        ' Same reverse window as the left test, taken along X.
                        Dim BC1 As Double = up_minX.X + UPBuckle1ONList(iUP) + Buckle1_Width
                        Dim BC2 As Double = up_minX.X + UPBuckle1ONList(iUP) - Buckle1_kle_reserve
                        Dim BC4 As Double = up_minX.X + UPBuckle1ONList(iUP) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < up_points(i - 1).X And BC2 > up_points(i).X Then
                            If BC4 < up_points(i - 1).X And BC4 > up_points(i).X Then
                                UpBuckle1_List_x1.Add(iUP)
                            End If
                        End If
                    End If

                Next
            End If
        Next

        '下部分
        For i As Integer = 1 To lower_points.Count - 1
            Dim JABP1 As Double = lower_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - lower_points(i).X, 2)
            Dim JABP3 = lower_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - lower_points(i).Y, 2))

            ' Lower outline: only edges whose X rises are tested, with end positions measured from
            ' lower_minX.
            If lower_points(i).X > lower_points(i - 1).X Then

                For iXDOWN = 0 To LoBuckle1ONList.Count - 1


                    If Buckle1J_direction = False Then
                        ' The forward and reverse windows match the upper test, checked against
                        ' rising edges.
                        Dim BC1 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN)
                        Dim BC2 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN) - Buckle1_Width
                        Dim BC4 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN) - Buckle1_kle_reserve - Buckle1WH + (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < lower_points(i).X And BC2 > lower_points(i - 1).X Then
                            If BC4 < lower_points(i).X And BC4 > lower_points(i - 1).X Then
                                lowerBuckle1_List_x1.Add(iXDOWN)
                            End If
                        End If

                    End If
                    If Buckle1J_direction = True Then
                        Dim BC1 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN) + Buckle1_Width
                        Dim BC2 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN) - Buckle1_kle_reserve
                        Dim BC4 As Double = lower_minX.X + LoBuckle1ONList(iXDOWN) + Buckle1WH + Buckle1_kle_reserve - (Buckle1_Width - Buckle1_Width_reserve)
                        If BC1 < lower_points(i).X And BC2 > lower_points(i - 1).X Then
                            If BC4 < lower_points(i).X And BC4 > lower_points(i - 1).X Then
                                lowerBuckle1_List_x1.Add(iXDOWN)
                            End If

                        End If


                    End If
                Next
            End If
        Next

        '11与21求相同值
        Dim CList_T_and1_down As List(Of Double) = TBuckle1_List_x1.Intersect(TBuckle1_List_x2).ToList()
        ' CList_T_and1_down holds vertical slots that fit on both kinds of transverse edge; the
        ' list built here holds those that fit on both kinds of vertical edge.
        Dim CList_T_and1_up_and1down_V As List(Of Double) = VBuckle1_List_y1.Intersect(VBuckle1_List_y2).ToList()

        ' These keep vertical slots that fit on both sides of the vertical outline and also on the
        ' upper or the lower outline, paired by index.
        V_and1_UP = CList_T_and1_up_and1down_V.Intersect(UpBuckle1_List_x1).ToList()
        V_and1_LOWER = CList_T_and1_up_and1down_V.Intersect(lowerBuckle1_List_x1).ToList()
        ' V_and1_T keeps vertical slots that fit in both the vertical and the transverse section.
        V_and1_T = CList_T_and1_up_and1down_V.Intersect(CList_T_and1_down).ToList()

        ' These two lists test the upper and lower slot starts, not the end positions, so they can
        ' be paired with the left and right results.
        Dim UP_and1_up2 As New List(Of Double)
        Dim Lower_and1_up2 As New List(Of Double)


        '上
        For i As Integer = 1 To up_points.Count - 1
            Dim JABP1 As Double = up_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - up_points(i).X, 2)
            Dim JABP3 = up_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - up_points(i).Y, 2))

            Dim Up31 As Double
            Dim BC1 As Double
            Dim BC2 As Double


            ' Only falling upper edges are tested; Up31 is the higher X of the edge.
            If up_points(i).X < up_points(i - 1).X Then
                Up31 = up_points(i - 1).X
                For iAP1 = 0 To UPBuckle1INList.Count - 1
                    '正向

                    If Buckle1J_direction = False Then
                        ' The forward and reverse windows match the transverse start test,
                        ' measured from up_startX.
                        BC1 = up_startX + UPBuckle1INList(iAP1) + Buckle1_Width - Buckle1_Width_reserve
                        BC2 = up_startX + UPBuckle1INList(iAP1) - BaseOffset
                    End If
                    '反向
                    If Buckle1J_direction = True Then
                        BC1 = up_startX + UPBuckle1INList(iAP1) + Buckle1WH
                        BC2 = up_startX + UPBuckle1INList(iAP1) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                    End If
                    If BC1 < Up31 And BC2 > up_points(i).X Then
                        UP_and1_up2.Add(iAP1)
                    End If

                Next
            End If
        Next


        '下部分
        For i As Integer = 1 To lower_points.Count - 1
            Dim JABP1 As Double = lower_points(i - 1).X
            Dim JABP2 = Math.Pow(JABP1 - lower_points(i).X, 2)
            Dim JABP3 = lower_points(i - 1).Y
            Dim JABP4 = Math.Sqrt(JABP2 + Math.Pow(JABP3 - lower_points(i).Y, 2))

            Dim LD32 As Double
            Dim BC1 As Double
            Dim BC2 As Double


            ' Only rising lower edges are tested; LD32 is their higher X.
            If lower_points(i).X > lower_points(i - 1).X Then
                LD32 = lower_points(i).X

                For iXDOWN = 0 To LoBuckle1INList.Count - 1
                    '正向

                    If Buckle1J_direction = False Then
                        ' Same windows, measured from lower_startX.
                        BC1 = lower_startX + LoBuckle1INList(iXDOWN) + Buckle1_Width - Buckle1_Width_reserve
                        BC2 = lower_startX + LoBuckle1INList(iXDOWN) - BaseOffset
                    End If
                    '反向
                    If Buckle1J_direction = True Then
                        BC1 = lower_startX + LoBuckle1INList(iXDOWN) + Buckle1WH
                        BC2 = lower_startX + LoBuckle1INList(iXDOWN) + Buckle1WH - (Buckle1_Width - Buckle1_Width_reserve)
                    End If
                    If BC1 < LD32 And BC2 > lower_points(i - 1).X Then
                        Lower_and1_up2.Add(iXDOWN)
                    End If
                Next
            End If
        Next

        ' Upper slot results are paired by index with the left and right results; together with
        ' the lower pair below, these are the method's last outputs.
        UP_and1_Left = UP_and1_up2.Intersect(LeftBuckle1_List).ToList()
        UP_and1_right = UP_and1_up2.Intersect(RightBuckle1_List).ToList()
        ' Lower slot results are paired by index with the left and right results in the same way.
        Lower_and1_Left = Lower_and1_up2.Intersect(LeftBuckle1_List).ToList()
        Lower_and1_right = Lower_and1_up2.Intersect(RightBuckle1_List).ToList()


    End Sub
End Class
End Namespace
