' Loads the cabinet generator's drawing settings from Config into the fields of the partial
' Cabinet class before any drawing is built. callacColor first clears every public Boolean flag,
' then reads an ACI colour table from a CSV beside the plugin assembly. Each configured RGB string
' is mapped to its nearest ACI index through LoadAciColorsFromFile and FindAciIndexByRgb. It then
' fills layers, offsets, buckle, hole, label and lengthening values, and turns numbered options
' into individual checkbox flags.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry

Namespace SoftKey

    Partial Public Class Cabinet
        '扣边  

        '   - 将所有 ACI 色号预加载，找到并设置接近的颜色 + 清空所有颜色指令  
        Sub callacColor()
            ' Only public instance fields are reached; private fields and properties keep their
            ' values, so only public Boolean flags are cleared here.
            Dim fields() As FieldInfo = Me.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public)

            ' Clearing every Boolean first means each Select Case below only has to set one flag
            ' True; a value matching no case leaves that whole group False rather than keeping
            ' flags from a previous call.
            For Each field In fields
                If field.FieldType Is GetType(Boolean) Then
                    field.SetValue(Me, False)
                End If
            Next

            ' The CSV and the Buckle files are resolved relative to the folder of the executing
            ' assembly, not the current directory or the drawing's folder.
            Dim pluginDir As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
            Dim aciFilePath As String = Path.Combine(pluginDir, "aci_colors.csv")
            ' The table is read from disk again on each call and feeds every FindAciIndexByRgb
            ' call below, including Label_Color.
            Dim aciColors As Dictionary(Of Integer, Color) = LoadAciColorsFromFile(aciFilePath)

            ' The config keys do not follow field order, e.g. Color4 feeds acColor_PC and Color5
            ' feeds acColor_PC_fan, so check the key when changing a colour mapping.
            acColor_JG = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color1"))
            acColor_PC = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color4"))
            acColor_KKK = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color2"))
            acColor_DB = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color3"))
            acColor_JD = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color6"))
            acColor_BZWZ = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color7"))
            acColor_BZX = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color8"))
            acColor_CCJX = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color9"))
            acColor_BQ = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color10"))
            acColor_PC_fan = FindAciIndexByRgb(aciColors, Config.GETstring("Page6", "Color", "Color5"))

            valueRCha = 0.1
            layerName1 = Config.GETstring("Page6", "Layer", "Layer1")
            layerName2 = Config.GETstring("Page6", "Layer", "Layer2")
            layerName3 = Config.GETstring("Page6", "Layer", "Layer3")
            layerName4 = Config.GETstring("Page6", "Layer", "Layer4")
            ' Reset to zero on each call, so a value from an earlier run does not carry over.
            ALLPClength = 0.0
            BaseOffset = Config.GETdouble("Home", "Module1", "RMthickness")
            ' CurrentOffset starts equal to the configured RMthickness each time settings are
            ' loaded.
            CurrentOffset = BaseOffset
            Thickness = Config.GETdouble("Home", "Module1", "Thickness")

            ' Only the exact string "304" selects Material304; any other value, including empty,
            ' sets Material201, so exactly one of the two ends up True.
            If Config.GETstring("Home", "", "Material") = "304" Then
                Material304 = True
            Else
                Material201 = True
            End If

            ' The config string is compared numerically against 1 to 4, so "2" selects
            ' F2checkbox7; the case numbers and checkbox numbers do not line up.
            Select Case Config.GETstring("Page2", "", "Back")
                Case 1
                    F2checkbox1 = True
                Case 2
                    F2checkbox7 = True
                Case 3
                    F2checkbox3 = True
                Case 4
                    F2checkbox2 = True
            End Select

            Select Case Config.GETstring("Page2", "", "Backsize")
                Case 1
                    F2checkbox4 = True
                Case 2
                    F2checkbox5 = True
                Case 3
                    F2checkbox8 = True
                Case 4
                    F2checkbox15 = True
            End Select
            F2textbox3 = Config.GETdouble("Page2", "", "Back3size")
            F2textbox7 = Config.GETdouble("Page2", "", "Back3sizeCT")

            F2checkbox10 = Config.GETBoolean("Page2", "", "Usebk")
            ' Usebkty is only consulted when Usebk is True; otherwise F2checkbox11 and
            ' F2checkbox12 stay False from the reset.
            If F2checkbox10 Then
                Select Case Config.GETstring("Page2", "", "Usebkty")
                    Case 1
                        F2checkbox11 = True
                    Case 2
                        F2checkbox12 = True
                End Select
            End If

            Config.GETstring("Page2", "", "Splice")
            Select Case Config.GETstring("Page2", "", "Splice")
                Case 1
                    F2checkbox14 = True
                Case 2
                    F2checkbox13 = True
            End Select

            HDPClENGTH = 1

            ' Horizontal (H) and vertical (T) alignment each map 1, 2 and 3 to one of three F3
            ' checkboxes.
            Select Case Config.GETstring("Page3", "H", "Align")
                Case 1
                    F3checkbox2 = True
                Case 2
                    F3checkbox1 = True
                Case 3
                    F3checkbox7 = True
            End Select

            Select Case Config.GETstring("Page3", "T", "Align")
                Case 1
                    F3checkbox4 = True
                Case 2
                    F3checkbox3 = True
                Case 3
                    F3checkbox8 = True
            End Select

            Select Case Config.GETstring("Page3", "", "HL") '离地H
                Case 1
                    F3checkbox9 = True
                Case 2
                    F3checkbox10 = True
            End Select
            Select Case Config.GETstring("Page3", "", "HLO") '离地L
                Case 1
                    F3checkbox11 = True
                Case 2
                    F3checkbox12 = True
                Case 3
                    ' Value 3 of HLO sets Buckle3 instead of an F3 checkbox.
                    Buckle3 = True
            End Select

            Tbias = Config.GETdouble("Page3", "H", "Bias")
            Vbias = Config.GETdouble("Page3", "T", "Bias")

            hole_D = Config.GETdouble("Page5", "Hole", "D")
            hole_spacing = Config.GETdouble("Page5", "Hole", "Spacing")
            hole_spacing_B = Config.GETdouble("Page5", "Hole", "Bspacing")

            F6checkbox1 = Config.GETBoolean("Page6", "", "Dimdottedline")
            Dash = Config.GETBoolean("Page6", "", "Dottedline")
            F6TextBox27 = Config.GETdouble("Page6", "", "M304")

            Dim BuckleB As New GetBK
            Buckle1B = Config.GETdouble("Page4", "Buckle1", "Bspacing")
            Buckle1J = Config.GETdouble("Page4", "Buckle1", "Spacing")
            Buckle1_Width_reserve = Config.GETdouble("Page4", "Buckle1", "Lreserve")
            F4textbox4 = Config.GETdouble("Page4", "", "Hwidth")
            Buckle1_kle_reserve = Config.GETdouble("Page4", "Buckle1", "Vreserve")
            Buckle1_H = Config.GETdouble("Page4", "Buckle1", "V1")
            ' The opening size adds the sheet Thickness to the configured buckle width, so it
            ' changes whenever Thickness changes.
            Buckle1_kong = Thickness + Config.GETdouble("Page4", "Buckle1", "Width")
            ' The width is the value GETBuckle returns for the Buckle1.HDs file under the plugin
            ' folder plus the configured Lreserve; the file path is fixed relative to the
            ' assembly.
            Buckle1_Width = BuckleB.GETBuckle(Path.Combine(pluginDir, "Buckle\Buckle1\Buckle1.HDs")) + Buckle1_Width_reserve
            Buckle2_Width_reserve = Config.GETdouble("Page4", "Buckle2", "Lreserve")
            Buckle2_kle_reserve = Config.GETdouble("Page4", "Buckle2", "Vreserve")
            Buckle2_H = Config.GETdouble("Page4", "Buckle2", "V1")
            Buckle2_kong = Thickness + Config.GETdouble("Page4", "Buckle2", "Width")
            ' Same derivation as Buckle1 but with the Buckle2 file and reserve.
            Buckle2_Width = BuckleB.GETBuckle(Path.Combine(pluginDir, "Buckle\Buckle2\Buckle2.HDs")) + Buckle2_Width_reserve

            Buckle2B = Config.GETdouble("Page4", "Buckle2", "Bspacing")
            Buckle2J = Config.GETdouble("Page4", "Buckle2", "Spacing")

            F4checkbox1 = Config.GETBoolean("Page4", "Buckle1", "V1TH")
            F4checkbox2 = Config.GETBoolean("Page4", "Buckle2", "V1TH")
            Buckle1J_direction = Config.GETBoolean("Page4", "Buckle1", "Direction")
            Buckle2J_direction = Config.GETBoolean("Page4", "Buckle2", "Direction")

            GetLabel_Text = Config.GETBoolean("Page5", "NUM", "ONnum")
            GetLabel1_Text = Config.GETBoolean("Page5", "NUM", "ONnumT")
            Label_Text = Config.GETstring("Page5", "NUM", "Prefix")
            Label_TextH = Config.GETdouble("Page5", "NUM", "Texthight")
            Label_TextH1 = Config.GETdouble("Page5", "NUM", "Ptexthight")
            Label_Text_X = Config.GETdouble("Page5", "NUM", "Px")
            Label_Text_Y = Config.GETdouble("Page5", "NUM", "Py")
            ' The label colour uses the same nearest-ACI matching as the drawing colours above.
            Label_Color = FindAciIndexByRgb(aciColors, Config.GETstring("Page5", "NUM", "Color"))
            TextH = Config.GETdouble("Page6", "Label", "Texthight")
            Text1 = Config.GETstring("Page6", "Label", "Text1")
            Text2 = Config.GETstring("Page6", "Label", "Text2")
            Text3 = Config.GETstring("Page6", "Label", "Text3")
            Text4 = Config.GETstring("Page6", "Label", "Text4")
            Text5 = Config.GETstring("Page6", "Label", "Text5")
            time = Config.GETBoolean("Page6", "Label", "Time")
            GetArea = Config.GETBoolean("Page6", "Label", "Area")
            ShowMaterial = Config.GETBoolean("Page6", "Label", "Material")
            GetLabel = Config.GETBoolean("Page6", "Label", "Count")
            Getthening = Config.GETdouble("Page6", "EXlength", "Value1")
            lengthening = Config.GETdouble("Page6", "EXlength", "Value2")

            ' STEN 1 or 2 picks single or double lengthening; other values leave both flags False.
            Select Case Config.GETstring("Page6", "EXlength", "STEN")
                Case 1
                    Onethening = True
                Case 2
                    Twothening = True
            End Select

            JD_thening = Config.GETBoolean("Page6", "EXlength", "Cut")
            F5Checkbox3 = Config.GETBoolean("Page5", "", "RM")
        End Sub

        ''' <summary>
        ''' Builds a map from ACI index to System.Drawing.Color; a missing file throws
        ''' FileNotFoundException instead of returning an empty map.
        ''' </summary>
        Private Function LoadAciColorsFromFile(filePath As String) As Dictionary(Of Integer, Color)
            Dim aciColors As New Dictionary(Of Integer, Color)

            ' 从文件中加载颜色数据
            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("ACI颜色文件未找到：" & filePath)
            End If

            ' Line one is treated as a header and discarded, so a file without a header loses its
            ' first colour.
            Using reader As New StreamReader(filePath)
                ' 跳过第一行（标题行）
                reader.ReadLine()

                ' 读取每一行颜色数据（ACI序号, R, G, B）
                While Not reader.EndOfStream
                    Dim line As String = reader.ReadLine()
                    ' Each data line must hold at least four comma-separated integers (index, R,
                    ' G, B); extra columns are ignored, and a blank or short line makes the index
                    ' lookup or Convert.ToInt32 throw.
                    Dim parts As String() = line.Split(","c)

                    Dim ACIIndex As Integer = Convert.ToInt32(parts(0))
                    Dim R As Integer = Convert.ToInt32(parts(1))
                    Dim G As Integer = Convert.ToInt32(parts(2))
                    Dim B As Integer = Convert.ToInt32(parts(3))

                    ' Assigning by key means a repeated ACI index keeps the last line read.
                    ' Color.FromArgb rejects components outside 0 to 255.
                    aciColors(ACIIndex) = Color.FromArgb(R, G, B)  ' 将颜色对象存储到字典
                End While
            End Using

            Return aciColors
        End Function

        ' 查找最接近的ACI颜色索引
        Private Function FindAciIndexByRgb(aciColors As Dictionary(Of Integer, Color), targetColor As String) As Integer
            ' 假设 targetColor 格式为 "R,G,B"，例如 "255,0,255"
            Dim rgbParts = targetColor.Split(","c)
            ' The target must be "R,G,B" with integer parts; Integer.Parse throws on anything
            ' else, and a fourth part is ignored.
            Dim targetR = Integer.Parse(rgbParts(0))
            Dim targetG = Integer.Parse(rgbParts(1))
            Dim targetB = Integer.Parse(rgbParts(2))

            ' 定义最小色差（欧几里得距离），寻找最接近的颜色
            Dim minDifference As Double = Double.MaxValue
            ' With an empty table the loop never runs and 0 is returned.
            Dim closestAciIndex As Integer = 0

            ' 遍历所有已知的ACI颜色，比较RGB差异
            For Each entry In aciColors
                Dim aciColor = entry.Value
                ' 如果完全匹配，直接返回该ACI颜色
                If aciColor.R = targetR AndAlso aciColor.G = targetG AndAlso aciColor.B = targetB Then
                    ' An exact RGB match returns at once without scanning the rest of the table.
                    Return entry.Key
                End If

                ' 计算当前颜色与目标颜色的色差（欧几里得距离）
                Dim diffR = CDbl(aciColor.R) - CDbl(targetR)
                Dim diffG = CDbl(aciColor.G) - CDbl(targetG)
                Dim diffB = CDbl(aciColor.B) - CDbl(targetB)
                ' Distance in RGB space, e.g. target 250,0,0 gives 5 against 255,0,0 and about
                ' 357.1 against 0,0,255, so the red entry wins.
                Dim difference = Math.Sqrt(diffR * diffR + diffG * diffG + diffB * diffB)

                ' 找到最接近的颜色
                If difference < minDifference Then
                    minDifference = difference
                    closestAciIndex = entry.Key
                End If
            Next

            ' 如果没有完全匹配，则返回最接近的颜色索引
            Return closestAciIndex
        End Function
    End Class

End Namespace
