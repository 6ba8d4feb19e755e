' Builds PolyPT records for pairs of polylines and supplies the geometry helpers used to flatten
' their bends. GETopenPOLY checks each pair through TWO. It then takes cut direction, angles, the
' 刨余 value, length, K and quantity from the nearest MText label or, when there are no labels, from
' class flags and optional editor prompts. The Extract functions are small regex readers that
' return an empty string when a keyword is absent. The remaining functions sample arc points, turn
' angles into central angles and arc lengths, choose per-end thickness and offsets, and shift line
' ends, mostly through ByRef arguments. They share class fields such as segmentation, NOpc, M201,
' M304, angle1, angle2 and value_K, some of which GETopenPOLY writes.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.Drawing
Imports obmelia
Imports obmelia.PrileNor
Partial Public Class Sheet_Metal
    Public Function GETopenPOLY(ByVal textlist As List(Of MText), ByVal TwoPolylist As List(Of twoPoly), ed As Editor, hh As Integer) As List(Of PrileNor.PolyPT)
        Dim Polylist As New List(Of PrileNor.PolyPT)
        Dim lenght0 As Double
        ' paoyuOK is seeded once from the class field and is not reset per pair, so a value set
        ' for one pair by a label, NOpc or Half stays the default for the pairs after it.
        Dim paoyuOK As Double = paoyu
        ' Any label at all selects per-pair parsing from the nearest text; with an empty list,
        ' direction comes from class flags and values may come from prompts.
        If textlist.Count > 0 Then
            Dim PTlist As New List(Of PolylinePairWithText)
            For Each pair As twoPoly In TwoPolylist
                Dim minDistanceP1 As Double = Double.MaxValue
                Dim ClosestTextP1 As MText = Nothing
                Dim lenght As Double

                Dim redpoly As New Polyline
                Dim whitepoly As New Polyline
                ' lenght0 and the two fresh polylines are handed to TWO; a pair is recorded only
                ' when TWO's result, cast to Polyline, is not Nothing, otherwise it adds nothing
                ' to the result.
                If CType(TWO(pair.Poly1, pair.Poly2, lenght0, ed, redpoly, whitepoly), Polyline) = Nothing Then
                Else
                    ' 为 poly1 找到最近的文本
                    For Each text As MText In textlist
                        ' Both polylines are measured against one shared minimum, so the chosen
                        ' label is the one nearest either polyline; strict comparison keeps the
                        ' earlier text on ties.
                        Dim distanceP1 As Double = FindMinDistanceBetweenPolylineAndText(pair.Poly1, text)
                        Dim distanceP2 As Double = FindMinDistanceBetweenPolylineAndText(pair.Poly2, text)
                        If distanceP1 < minDistanceP1 Then
                            minDistanceP1 = distanceP1
                            ClosestTextP1 = text
                        End If
                        If distanceP2 < minDistanceP1 Then
                            minDistanceP1 = distanceP2
                            ClosestTextP1 = text
                        End If

                    Next

                    ' ClosestTextP1 stays Nothing only when every distance is Double.MaxValue, for
                    ' example when both polylines have no vertices; such a pair is skipped.
                    If ClosestTextP1 IsNot Nothing Then
                        Dim content As String = ClosestTextP1.Contents

                        Dim Keyword As String = "L"
                        ' The L value needs digits with at most one decimal part, so "L=1200.5"
                        ' gives 1200.5; without a match lenght keeps its earlier value.
                        If ExtractKeywordValue(content, Keyword) <> "" Then
                            lenght = CDbl(ExtractKeywordValue(content, Keyword))
                        End If
                        ' The direction is the single non-space character directly in front of 切,
                        ' so "左切=30,45" yields "左".
                        Dim value As String = ExtractPreKeywordText(content, "切")
                        Dim values As Tuple(Of String, String) = ExtractKeywordValues(content, "切")
                        ' The retry puts a closing brace right after the keyword, so formatted
                        ' MText contents such as "切}=30,45" also match.
                        If values.Item1 = "" And values.Item2 = "" Then
                            values = ExtractKeywordValues(content, "切}")
                        End If
                        Dim values0 As String = ExtractSingleKeywordValue(content, "刨余")
                        ' Same brace retry as for 切; each keyword is read from its first match in
                        ' the contents.
                        If values0 = "" Then
                            values0 = ExtractSingleKeywordValue(content, "刨余}")
                        End If
                        Dim value0 As String = ExtractSingleKeywordValue(content, "K")
                        If value0 = "" Then
                            value0 = ExtractSingleKeywordValue(content, "K}")
                        End If
                        Dim quan As String = ExtractSingleKeywordValue(content, "数量")
                        If quan = "" Then
                            quan = ExtractSingleKeywordValue(content, "数量}")
                        End If


                        ' GN stays 0 when the character before 切 is none of the four listed; the
                        ' codes match the flag mapping in the no-label branch (left_K 3, right_k
                        ' 4, up_K 1, lower_K 2).
                        Dim GN As Integer
                        If value = "左" Then GN = 3
                        If value = "右" Then GN = 4
                        If value = "上" Then GN = 1
                        If value = "下" Then GN = 2

                        ' The capture allows any run of digits and dots, so a value like "1.2.3"
                        ' passes the pattern but makes CDbl throw.
                        If values0 <> "" Then paoyuOK = CDbl(values0)

                        ' angle1 and angle2 are class fields, so angles parsed for one pair carry
                        ' over to later pairs whose labels lack 切.
                        If values.Item1 <> "" Then angle1 = CDbl(values.Item1)
                        If values.Item2 <> "" Then angle2 = CDbl(values.Item2)

                        ' NOpc forces M201 on and M304 off and replaces any label 刨余: K mode gives
                        ' lenght0 × (1 − value_K), e.g. 10 and 0.4 give 6; if both mode flags are
                        ' set, the TH result wins because it runs second.
                        If NOpc Then
                            M201 = True : M304 = False
                            If KorTH_K Then
                                paoyuOK = lenght0 - lenght0 * value_K
                            End If
                            If KorTH_TH Then
                                paoyuOK = lenght0 * NOpc_TH
                            End If
                        End If

                        ' Half only applies without NOpc and overrides the label value with half
                        ' of lenght0.
                        If Half And Not NOpc Then paoyuOK = lenght0 / 2
                        ' Quantity defaults to 1 when 数量 is absent; value_K × lenght0 is passed
                        ' alongside the 刨余 value.
                        Polylist.Add(New PolyPT(redpoly, whitepoly, lenght0, paoyuOK, lenght, angle1, angle2, GN, value_K * lenght0, If(quan = "", 1, CDbl(quan)), "", Nothing))
                    End If
                End If

            Next
        Else
            ' No labels: every valid pair gets the same flag-based direction and the class-level
            ' angles.
            For Each pair As twoPoly In TwoPolylist
                Dim redpoly As New Polyline
                Dim whitepoly As New Polyline
                If CType(TWO(pair.Poly1, pair.Poly2, lenght0, ed, redpoly, whitepoly), Polyline) = Nothing Then
                Else
                    Dim GN As Integer
                    ' When several direction flags are set, the last true test wins, so lower_K
                    ' overrides the others.
                    If left_K Then GN = 3
                    If right_k Then GN = 4
                    If up_K Then GN = 1
                    If lower_K Then GN = 2

                    If NOpc Then
                        M201 = True : M304 = False
                        If KorTH_K Then
                            paoyuOK = lenght0 - lenght0 * value_K
                        End If
                        If KorTH_TH Then
                            paoyuOK = lenght0 * NOpc_TH
                        End If
                    End If

                    ' Prompts are offered only when hh is 1 and exactly one pair is processed;
                    ' each prompt has its own flag.
                    If hh = 1 Then
                        If TwoPolylist.Count = 1 And DYpy And Not NOpc Then
                            ' The prompt rejects zero and negative input and offers 0.5; the
                            ' result's Value goes through a string and back into the Double.
                            Dim promptOptions As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions("请输入刨余: ")
                            promptOptions.AllowNegative = False
                            promptOptions.AllowZero = False
                            promptOptions.DefaultValue = 0.5
                            paoyuOK = ed.GetDouble(promptOptions).Value.ToString
                        End If

                        ' The length prompt follows the same rules with a default of 500.
                        If TwoPolylist.Count = 1 And DYlength Then
                            Dim promptOptions As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions("请输入料长: ")
                            promptOptions.AllowNegative = False
                            promptOptions.AllowZero = False
                            promptOptions.DefaultValue = 500.0
                            lenght = ed.GetDouble(promptOptions).Value.ToString
                        End If

                        If TwoPolylist.Count = 1 And DYlength_line Then

                            ' Every selected Line overwrites lenght, so with several lines the
                            ' last one in selection order decides; other entity types are ignored.
                            Dim optSel As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions()
                            optSel.MessageForAdding = "请选择直线"
                            Dim selRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection(optSel)

                            Dim LineGET As Boolean = False
                            If selRes.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                ed.WriteMessage("未选择直线" & vbCrLf)
                            Else
                                ' Entities are opened ForRead only, and the transaction is
                                ' disposed without Commit.
                                Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
                                    For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In selRes.Value.GetObjectIds()
                                        Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(objId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)

                                        If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.Line Then
                                            lenght = CType(ent, Line).Length
                                            LineGET = True
                                        End If
                                    Next
                                End Using
                            End If
                            ' When no Line was found, lenght keeps whatever value it had before,
                            ' and the message reports that.
                            If LineGET = False Then
                                ed.WriteMessage("因未识别到直线，已使用预设长度。" & vbCrLf)
                            End If
                        End If
                    End If


                    If Half And Not NOpc Then paoyuOK = lenght0 / 2
                    ' This branch always records a quantity of 1.
                    Polylist.Add(New PolyPT(redpoly, whitepoly, lenght0, paoyuOK, lenght, angle1, angle2, GN, value_K * lenght0, 1, "", Nothing))
                End If
            Next

        End If

        Return Polylist
    End Function
    ''' <summary>
    ''' Reads two comma-separated numbers after keyword and "=", e.g. "切 = 30,45" gives ("30","45");
    ''' no space is allowed around the comma. The keyword is inserted unescaped, so the "}" retry
    ''' depends on the brace being read literally. With no match both items are empty strings.
    ''' </summary>
    Public Function ExtractKeywordValues(ByVal text As String, ByVal keyword As String) As Tuple(Of String, String)


        ' 使用正则表达式匹配关键词后的两个数字
        ' 注意：我们需要确保正则表达式中的数字匹配是精确的浮点数或整数
        Dim pattern As String = keyword & "\s*=\s*([\d\.]+),([\d\.]+)"
        Dim rgx As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.IgnorePatternWhitespace Or RegexOptions.CultureInvariant)
        Dim regexMatch As Match = rgx.Match(text)

        ' 检查是否找到了匹配项并且包含两个捕获组
        If regexMatch.Success Then
            ' 返回两个捕获组的值作为一个元组
            Return Tuple.Create(regexMatch.Groups(1).Value, regexMatch.Groups(2).Value)
        Else
            ' 假如没有找到匹配项或者没有找到两个数字，你可以选择返回空字符串或者一个特殊值
            Return Tuple.Create(String.Empty, String.Empty)
        End If
    End Function
    ''' <summary>
    ''' Only the first occurrence counts, and the character must sit directly before the keyword: "左
    ''' 切" gives an empty string.
    ''' </summary>
    Public Function ExtractPreKeywordText(ByVal text As String, ByVal keyword As String) As String
        ' 使用正则表达式匹配关键词前面的一个文本
        ' 这里假设文本是一个单一的非空白字符，它前面可以有空白字符
        Dim pattern As String = "(\S)" & keyword
        Dim rgx As New Regex(pattern)
        Dim regexMatch As Match = rgx.Match(text)

        ' 如果找到了匹配项，则返回第一个捕获组的值
        If regexMatch.Success Then
            Return regexMatch.Groups(1).Value
        Else
            ' 如果没有找到匹配项，则返回空字符串
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Case-sensitive; "L=12." captures "12" and "L=.5" does not match; the first "L" followed by
    ''' "=" anywhere in the text wins, including inside a longer word such as "BL=3".
    ''' </summary>
    Public Function ExtractKeywordValue(ByVal text As String, ByVal keyword As String) As String
        ' 使用正则表达式匹配关键词后面接着的数字
        ' 数字可以是整数或浮点数
        Dim pattern As String = keyword & "\s*=\s*(\d+(\.\d+)?)"
        Dim rgx As New Regex(pattern)
        Dim regexMatch As Match = rgx.Match(text)

        ' 如果找到了匹配项，则返回第一个捕获组的值
        If regexMatch.Success Then
            Return regexMatch.Groups(1).Value
        Else
            ' 如果没有找到匹配项，则返回空字符串
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Unlike ExtractKeywordValue this accepts any run of digits and dots, so "." or "1.2.3" is
    ''' returned as is.
    ''' </summary>
    Public Function ExtractSingleKeywordValue(ByVal text As String, ByVal keyword As String) As String
        ' 使用正则表达式匹配关键词后面接着的数字
        ' 数字可以是整数或浮点数，返回第一个捕获组的值
        Dim pattern As String = keyword & "\s*=\s*([\d\.]+)"
        Dim rgx As New Regex(pattern)
        Dim regexMatch As Match = rgx.Match(text)

        ' 如果找到了匹配项，则返回第一个捕获组的值
        If regexMatch.Success Then
            Return regexMatch.Groups(1).Value
        Else
            ' 如果没有找到匹配项，则返回空字符串
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Uses vertices only, not segment interiors, measured in 3D to the MText Location; a polyline
    ''' with no vertices returns Double.MaxValue, so a label near the middle of a long segment can
    ''' lose to another polyline's vertex.
    ''' </summary>
    Public Function FindMinDistanceBetweenPolylineAndText(ByVal poly As Polyline, ByVal text As MText) As Double
        ' 假设轮廓线是由多条线段组成, 且文本是一个点
        Dim minDistance As Double = Double.MaxValue
        Dim textLocation As Point3d = text.Location

        ' 遍历轮廓线的所有顶点
        For i As Integer = 0 To poly.NumberOfVertices - 1
            ' 计算当前顶点到文本的距离
            Dim vertexLocation As Point3d = poly.GetPoint3dAt(i)
            Dim distance As Double = vertexLocation.DistanceTo(textLocation)

            ' 更新最小距离
            If distance < minDistance Then
                minDistance = distance
            End If
        Next

        Return minDistance
    End Function
    ''' <summary>
    ''' The pair with the larger Y drop (start pair versus end pair) becomes the high pair; ties
    ''' send the end points there. The running extremes are then widened: the low pair replaces
    ''' SlowST/SlowEN when its drop is smaller, the high pair replaces ShightST/ShightEN when
    ''' larger, so callers must seed those ByRef points first. E.g. start drop 5 and end drop 2 make
    ''' the starts the high pair.
    ''' </summary>
    Public Function GETANhightandlow(ByVal lineStart1 As Point3d, ByVal lineStart2 As Point3d, ByVal lineEnd1 As Point3d, ByVal lineEnd2 As Point3d, ByRef ShightST As Point3d, ByRef ShightEN As Point3d, ByRef SlowST As Point3d, ByRef SlowEN As Point3d)
        Dim lineSH1, lineSH2, lineEH1, lineEH2 As Point3d
        If lineStart1.Y - lineStart2.Y > lineEnd1.Y - lineEnd2.Y Then
            lineSH1 = lineStart1
            lineSH2 = lineStart2
            lineEH1 = lineEnd1
            lineEH2 = lineEnd2
        Else
            lineEH1 = lineStart1
            lineEH2 = lineStart2
            lineSH1 = lineEnd1
            lineSH2 = lineEnd2
        End If

        If lineEH1.Y - lineEH2.Y < SlowST.Y - SlowEN.Y Then
            SlowST = lineEH1
            SlowEN = lineEH2
        End If
        If lineSH1.Y - lineSH2.Y > ShightST.Y - ShightEN.Y Then
            ShightST = lineSH1
            ShightEN = lineSH2
        End If

    End Function
    Public Function GETAN(ByVal poly As PolyPT, ByVal firstH As Double) As Double
        Dim ANを As Double
        Dim XLen, YLen As Double
        Dim Ynum As Integer = poly.Poly_red.NumberOfVertices


        XLen = firstH / 30
        ' Precedence gives ((firstH / Ynum) − 1) / 3; with firstH 600 and 4 vertices YLen is 49.67
        ' and XLen 20, so the result is 20.
        YLen = (firstH / Ynum - 1) / 3
        If XLen > 10 Then
            ' If YLen equals XLen neither branch assigns, and ANを stays 0.
            If YLen > XLen Then ANを = XLen
            If YLen < XLen Then ANを = YLen
        Else
            ANを = YLen
        End If
        If ANを < 0 Then ANを = 1
        Return ANを
    End Function
    ''' <summary>
    ''' anglePOS is the angle spanned by one segmentation length on this radius, and lenghtN the
    ''' number of whole steps. The loop emits lenghtN+1 stepped points plus one exact EndAngle
    ''' point, so lenghtN+2 in all. E.g. arc length 25, segmentation 10, radius 20: steps of 0.5 rad
    ''' give points at start, start±0.5, start±1.0 and EndAngle.
    ''' </summary>
    Public Function GETarcPTposition(ByVal ARC As CircularArc2d, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ARClenght As Double) As List(Of Point3d)
        ' 计算所需的点数、间隔的角度和包含的半径


        Dim lenghtN As Integer
        Dim anglePOS As Double = Me.segmentation / ARC.Radius
        lenghtN = Math.Floor(ARClenght / segmentation)


        ' 添加起点


        ' 初始化当前点角度
        Dim currentAngle As Double = StartAngle

        ' 生成等分位置列表
        Dim pointList As New List(Of Point3d) ' 初始化列表用于存储点坐标
        For i As Integer = 0 To lenghtN
            ' 计算点的坐标
            Dim pointX As Double = ARC.Center.X + ARC.Radius * Math.Cos(currentAngle)
            Dim pointY As Double = ARC.Center.Y + ARC.Radius * Math.Sin(currentAngle)
            pointList.Add(New Point3d(pointX, pointY, 0)) ' 存储点坐标

            ' 更新当前点角度，准备下一个点

            If i < lenghtN Then
                ' Clockwise arcs step by subtracting the angle, others by adding it, matching the
                ' arc's own direction of travel.
                If ARC.IsClockWise Then
                    currentAngle = currentAngle - anglePOS
                End If
                If Not ARC.IsClockWise Then
                    currentAngle = currentAngle + anglePOS
                End If
            End If

            ' The final point is recomputed from EndAngle so the list ends exactly on the arc end,
            ' whatever the remainder after the whole steps.
            If (i = lenghtN) Then
                currentAngle = EndAngle
                pointX = ARC.Center.X + ARC.Radius * Math.Cos(currentAngle)
                pointY = ARC.Center.Y + ARC.Radius * Math.Sin(currentAngle)
                pointList.Add(New Point3d(pointX, pointY, 0)) ' 存储点坐标
            End If

        Next

        ' 返回生成的点列表

        Return pointList
    End Function

    Public Function GETarcPT(ByVal arc2d As CircularArc2d, ByVal ARCpoint As List(Of Point3d), ByVal ARClenght As Double, ByVal Lenghtcc As Double, ByVal poly As PolyPT, ByRef ARCpoint_CC1 As List(Of Point3d), ByRef ARCpoint_CC2 As List(Of Point3d))
        ' ld rescales one segmentation step so that the arc's points spread over Lenghtcc: with
        ' segmentation 10, arc length 25 and Lenghtcc 30, the four points from the example above
        ' land at X = 0, 12, 24 and, forced, 30.
        Dim ld As Double = (Me.segmentation) * (Lenghtcc / ARClenght)
        Dim STnt As Double
        Dim ENnt As Double
        Dim STPt As Point3d = New Point3d(arc2d.StartPoint.X, arc2d.StartPoint.Y, 0)
        For i As Integer = 0 To ARCpoint.Count - 1
            Dim R As Double = i * ld
            ' STnt and ENnt are read after GETYlenght for each point; CC1 takes the negated start
            ' value and CC2 the end value, appended to lists the caller provides.
            GETYlenght(STPt, ARCpoint(i), poly, STnt, ENnt)
            If i < ARCpoint.Count - 1 Then
                ARCpoint_CC1.Add(New Point3d(R, -STnt, 0))
                ARCpoint_CC2.Add(New Point3d(R, ENnt, 0))

            End If
            If i = ARCpoint.Count - 1 Then
                ARCpoint_CC1.Add(New Point3d(Lenghtcc, -STnt, 0))
                ARCpoint_CC2.Add(New Point3d(Lenghtcc, ENnt, 0))
            End If
        Next
    End Function
    Public Function GETARCcc(ByVal poly As PolyPT, ByVal angle As Double, ByVal NextAngle As Double, ByRef STntl As Double, ByRef ENntl As Double, ByVal red As Point3d, ByVal white As Point3d, ByVal center As Point3d, ByVal ARCUU As Boolean)
        Dim redlenght As Double = Math.Sqrt((Math.Abs(red.X - center.X) ^ 2) + (Math.Abs(red.Y - center.Y) ^ 2))
        Dim whitelenght As Double = Math.Sqrt((Math.Abs(white.X - center.X) ^ 2) + (Math.Abs(white.Y - center.Y) ^ 2))
        ' Bend angles under 90 (180 − angle > 90) take Thickness − RMthickness, angles over 90
        ' take RMthickness; exactly 90 picks Thickness − K or K by whether red or white lies
        ' farther from the center. E.g. Thickness 2, RMthickness 0.6, angle 60 gives 1.4.
        If (180 - angle > 90) Then STntl = poly.Thickness - poly.RMthickness
        If (180 - angle < 90) Then STntl = poly.RMthickness
        ' At exactly 90 with equal distances, or for angles between the exact tests, the ByRef
        ' value keeps what the caller passed.
        If (180 - angle = 90) Then
            If redlenght > whitelenght Then STntl = (poly.Thickness - poly.K)
            If redlenght < whitelenght Then STntl = (poly.K)
        End If

        If (180 - NextAngle > 90) Then ENntl = poly.Thickness - poly.RMthickness
        If (180 - NextAngle < 90) Then ENntl = poly.RMthickness
        If (180 - NextAngle = 90) Then
            If redlenght > whitelenght Then ENntl = (poly.Thickness - poly.K)
            If redlenght < whitelenght Then ENntl = (poly.K)
        End If
        ' ARCUU swaps each value to the opposite face: 1.4 becomes 0.6 in the example.
        If ARCUU = True Then
            STntl = poly.Thickness - STntl
            ENntl = poly.Thickness - ENntl
        End If
    End Function
    Public Function GETEXlen(ByVal poly As Polyline, ByRef EXlenST As Boolean, ByRef EXlenEN As Boolean)
        Dim EXlen1, EXlen2, LENGHTall As Double
        ' Segment lengths are straight chords between consecutive vertices, so arc bulges are
        ' ignored; with a single segment the first and last lengths are the same segment.
        For I As Integer = 0 To poly.NumberOfVertices - 2
            Dim segLength = (New Line(poly.GetPoint3dAt(I), poly.GetPoint3dAt(I + 1))).Length
            If I = 0 Then EXlen1 = segLength
            If I = poly.NumberOfVertices - 2 Then EXlen2 = segLength
            LENGHTall += segLength
        Next
        ' The EXoneORtwo mode, when the chord total exceeds EXvalue3, flags each end on its own;
        ' otherwise flags are set only when both end segments are shorter than EXvalue1, EXone
        ' flagging the end and EXtwo both. Flags are only ever set True, so callers reset them.
        If EXoneORtwo = True And LENGHTall > EXvalue3 Then
            If EXlen1 < EXvalue1 Then EXlenST = True
            If EXlen2 < EXvalue1 Then EXlenEN = True
        Else
            If EXlen1 < EXvalue1 And EXlen2 < EXvalue1 Then
                If EXone = True Then
                    EXlenEN = True
                End If
                If EXtwo = True Then
                    EXlenST = True
                    EXlenEN = True
                End If
            End If
        End If

    End Function
    Public Function GETLenghtCC(ByVal poly As PolyPT, ByVal ST As Point3d, ByVal EN As Point3d, ByVal center As Point3d, ByVal I As Integer, ByVal STntl As Double, ByVal ENntl As Double, ByRef STcc As Double, ByVal arc2d As CircularArc2d, ByVal ARCUU As Boolean, ByVal turn As String) As Double
        Dim arc2dred As CircularArc2d = poly.Poly_red.GetArcSegment2dAt(I)
        Dim Rst1 As Point3d = poly.Poly_red.GetPoint3dAt(I)
        Dim Ren1 As Point3d = poly.Poly_red.GetPoint3dAt(I + 1)
        Dim Rcenter As New Point3d(arc2dred.Center.X, arc2dred.Center.Y, 0)
        Dim thickness As Double
        thickness = poly.RMthickness

        Dim K_left As Boolean = True
        Dim K_right As Boolean = True
        Dim angle_R3 As Double
        Dim LR_R3 As String
        If I > 1 Then
            direction(poly.Poly_red.GetPoint3dAt(I - 1), ST, Rcenter, angle_R3, LR_R3)
        End If
        If angle_R3 <> 90 Then K_left = False
        ' angle_R3 is cleared so the left result cannot leak into the right-side test when that
        ' call is skipped at the last segment.
        angle_R3 = 0

        If I < poly.Poly_red.NumberOfVertices - 2 Then
            direction(poly.Poly_red.GetPoint3dAt(I + 2), EN, Rcenter, angle_R3, LR_R3)
        End If
        If angle_R3 <> 90 Then K_right = False

        ' Outside NOpc, an exact 90° neighbour on either side switches the offset thickness from
        ' RMthickness to Thickness − K.
        If NOpc = False Then
            If K_left = True Or K_right = True Then
                thickness = poly.Thickness - poly.K
            End If
        End If

        Dim COR_40 As DBObjectCollection
        ' Offset distance depends on NOpc, ARCUU and M201/M304; outside NOpc at least one of M201
        ' or M304 must be set, or COR_40 is never assigned before Count is read.
        If NOpc = False Then
            If ARCUU Then
                If M201 Then COR_40 = poly.Poly_red.GetOffsetCurves(-thickness)
                If M304 Then COR_40 = poly.Poly_red.GetOffsetCurves(-thickness)
            Else
                If M201 Then COR_40 = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - thickness))
                If M304 Then COR_40 = poly.Poly_red.GetOffsetCurves(-thickness)
            End If
        Else
            If ARCUU Then
                COR_40 = poly.Poly_red.GetOffsetCurves(-(poly.Thickness - thickness))
            Else
                COR_40 = poly.Poly_red.GetOffsetCurves(-thickness)
            End If
        End If

        Dim poly_40 As Polyline
        If COR_40.Count > 0 Then
            poly_40 = TryCast(COR_40(0), Polyline)
        End If


        ' The offset arc and its end points are read before DisposeCurves, so only the copied
        ' values are used afterwards.
        Dim arc2dwhite As CircularArc2d = poly_40.GetArcSegment2dAt(I)
        Dim Wst1 As Point3d = poly_40.GetPoint3dAt(I)
        Dim Wen1 As Point3d = poly_40.GetPoint3dAt(I + 1)
        DisposeCurves(COR_40)
        ' Both point pairs are measured from the offset arc's center; Ld1 is the offset arc length
        ' and becomes the result.
        Dim anglestred As Double = Math.Atan2(Wst1.Y - arc2dwhite.Center.Y, Wst1.X - arc2dwhite.Center.X)
        Dim anglestwhite As Double = Math.Atan2(Wen1.Y - arc2dwhite.Center.Y, Wen1.X - arc2dwhite.Center.X)

        Dim anglestred1 As Double = Math.Atan2(Rst1.Y - arc2dwhite.Center.Y, Rst1.X - arc2dwhite.Center.X)
        Dim anglestwhite1 As Double = Math.Atan2(Ren1.Y - arc2dwhite.Center.Y, Ren1.X - arc2dwhite.Center.X)
        Dim Ld1 As Double
        GETARC1(arc2dwhite, anglestred, anglestwhite, arc2dwhite.Radius, 0, Ld1)
        Dim Ld2 As Double
        GETARC1(arc2dred, anglestred1, anglestwhite1, arc2dred.Radius, 0, Ld2)

        Dim stp As New Point3d(arc2dwhite.StartPoint.X, arc2dwhite.StartPoint.Y, 0)
        Dim cp As New Point3d(arc2dred.Center.X, arc2dred.Center.Y, 0)
        Dim fp As New Point3d(arc2dred.StartPoint.X, arc2dred.StartPoint.Y, 0)
        Dim angle_1 As Double
        Dim LR_1 As String
        direction(stp, cp, fp, angle_1, LR_1)
        ' 计算弧长
        Dim arclength As Double = Abs(arc2dwhite.Radius) * (180 - angle_1) * PI / 180
        ' For every segment except the last, STcc is the distance between red and offset end
        ' points projected by the angle at that vertex: Rlong 2 at 60° gives 2 × sin 30° = 1,
        ' angles over 90 give a negative value, and exactly 90 leaves STcc unchanged.
        If I < poly.Poly_red.NumberOfVertices - 2 Then
            Dim Rlong As Double = (New Line(Ren1, Wen1)).Length
            direction(poly.Poly_red.GetPoint3dAt(I + 1), Ren1, Wen1, angle_1, LR_1)
            If angle_1 < 90 Then
                STcc = Rlong * Sin((90 - angle_1) * PI / 180)
            End If
            If angle_1 > 90 Then
                STcc = -(Rlong * Sin((angle_1 - 90) * PI / 180))
            End If
        End If
        Return Ld1
    End Function

    ''' <summary>
    ''' Point at ACdistance from A toward B, computed in Single precision, so large coordinates lose
    ''' digits; a negative distance goes away from B. A(0,0), B(3,4), distance 10 gives (6,8). Z is
    ''' always 0.
    ''' </summary>
    Function GETpointC(ByVal pointA As Point3d, ByVal pointB As Point3d, ByVal ACdistance As Single) As Point3d
        ' 计算向量 AB
        Dim vectorAB = New Point3d(pointB.X - pointA.X, pointB.Y - pointA.Y, 0)

        ' 计算向量 AB 的模（长度）
        Dim magnitudeAB As Single = CSng(Math.Sqrt(vectorAB.X * vectorAB.X + vectorAB.Y * vectorAB.Y))
        ' With A and B coincident there is no direction: a near-zero distance returns A, anything
        ' else throws ArgumentException.
        If magnitudeAB < 0.0001 Then ' 如果A和B点非常接近，则无法确定方向                       
            If Math.Abs(ACdistance) < 0.0001 Then ' 如果AC距离非常小，可能是由于浮点数精度问题                           
                Return pointA ' 返回点A
            Else ' 如果AC距离不为0，抛出异常
                Throw New ArgumentException("点A和点B重合，但AC距离不为0，无法确定点C位置")
            End If
        Else
            ' 计算单位向量
            Dim unitVectorAB = New PointF(CSng(vectorAB.X / magnitudeAB), CSng(vectorAB.Y / magnitudeAB))

            ' 计算点 C 的坐标
            Dim pointCX = CSng(pointA.X + ACdistance * unitVectorAB.X)
            Dim pointCY = CSng(pointA.Y + ACdistance * unitVectorAB.Y)
            Return New Point3d(pointCX, pointCY, 0)
        End If

    End Function
    ''' <summary>
    ''' Turns Atan2-style start and end angles into a positive central angle in the arc's direction,
    ''' adding 2π when it wraps. E.g. counter-clockwise from 3.0 to −3.0 gives −3 − (3 − 2π) ≈ 0.283
    ''' rad. Equal angles leave CentralAngle as passed in. The length uses the given radius, not
    ''' arc2d's.
    ''' </summary>
    Public Function GETARC1(ByVal arc2d As CircularArc2d, ByVal stAngle As Double, ByVal enAngle As Double, ByVal radius As Double, ByRef CentralAngle As Double, ByRef ARClenght As Double)
        '判断圆弧的角度是否为顺时针
        If arc2d.IsClockWise Then

            If stAngle > enAngle Then 'Clockwise顺时针
                CentralAngle = stAngle - enAngle
            End If

            If stAngle < enAngle Then 'Clockwise顺时针
                CentralAngle = stAngle - (enAngle - 2 * Math.PI)
            End If

        Else
            If stAngle > enAngle Then
                CentralAngle = enAngle - (stAngle - 2 * Math.PI)
            End If

            If stAngle < enAngle Then
                CentralAngle = enAngle - stAngle
            End If
        End If

        ARClenght = Abs(radius) * CentralAngle

    End Function

    Public Function GETlineEN1(ByVal poly As PolyPT, ByVal Ylenght1 As Double, ByVal NEXTYlenght1 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd1 As Point3d, ByRef lineEn1 As Point3d, ByRef Pend1 As Point3d, ByRef KKK1 As Boolean)
        ' Applies only when both Y lengths exceed 0.1 and Angle1 is not 90. Pend1 and KKK1 are set
        ' even when ENcc ≥ 0, in which case lineEn1 keeps the caller's value.
        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) > 0.1 And poly.Angle1 <> 90 Then
            If ENcc < 0 Then
                ' The shift is twice ENcc along X with the matching slope in Y: ENcc −1, Y length
                ' 5, length 10 moves the end by −2 in X and +1 in Y.
                Dim anglE1 As Double = Math.Atan(Ylenght1 / length)
                Dim LENt1 As Double = ENcc * 2 * Math.Tan(anglE1)
                lineEn1 = New Point3d(lineEnd1.X + ENcc * 2, lineEnd1.Y - LENt1, 0)
            End If
            Pend1 = lineEn1
            KKK1 = True
        End If
    End Function
    Public Function GETlineEN2(ByVal poly As PolyPT, ByVal Ylenght2 As Double, ByVal NEXTYlenght2 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd2 As Point3d, ByRef lineEn2 As Point3d, ByRef Pend2 As Point3d, ByRef KKK2 As Boolean)
        ' Mirror of GETlineEN1 using Angle2; the Y shift is added, so the same numbers move the
        ' end by −2 in X and −1 in Y.
        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) > 0.1 And poly.Angle2 <> 90 Then
            If ENcc < 0 Then
                Dim anglE1 As Double = Math.Atan(Ylenght2 / length)
                Dim LENt1 As Double = ENcc * 2 * Math.Tan(anglE1)
                lineEn2 = New Point3d(lineEnd2.X + ENcc * 2, lineEnd2.Y + LENt1, 0)

            End If
            Pend2 = lineEn2
            KKK2 = True
        End If
    End Function
    Public Function GETlineEN1_ARC(ByVal poly As PolyPT, ByVal Ylenght1 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd1 As Point3d, ByRef lineEn1 As Point3d)
        ' Arc variant: single ENcc shift, no Y-length or angle guard and no flags; ENcc −1, Y
        ' length 5, length 10 gives −1 in X and +0.5 in Y.
        If ENcc < 0 Then
            Dim anglE1 As Double = Math.Atan(Ylenght1 / length)
            Dim LENt1 As Double = ENcc * Math.Tan(anglE1)
            lineEn1 = New Point3d(lineEnd1.X + ENcc, lineEnd1.Y - LENt1, 0)
        End If

    End Function
    Public Function GETlineEN2_ARC(ByVal poly As PolyPT, ByVal Ylenght2 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd2 As Point3d, ByRef lineEn2 As Point3d)
        ' Same as GETlineEN1_ARC with the Y shift added, so the example moves Y by −0.5.
        If ENcc < 0 Then
            Dim anglE1 As Double = Math.Atan(Ylenght2 / length)
            Dim LENt1 As Double = ENcc * Math.Tan(anglE1)
            lineEn2 = New Point3d(lineEnd2.X + ENcc, lineEnd2.Y + LENt1, 0)

        End If

    End Function


End Class
