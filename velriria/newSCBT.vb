' Draws flattened board outlines in AutoCAD model space from a selection of rectangular polylines.
' The command SDC first checks FindD8, then runScbt calls public_value to load colours, layer and
' dimensions. It takes the two largest boxes as outer and inner frames, splits the rest into wide
' (polyT) and tall (polyV) strips, and asks for a placement point. openW draws the side strips,
' the optional back panel and, through getT and getV, one piece per strip, all in one transaction.
' hole builds rectangles, getHole threads them along an edge, and GETdim builds dimensions; all
' read the fields public_value fills, so it must run first.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
''' <summary>
''' Instance fields hold the settings loaded by public_value. The drawing methods read them directly
''' instead of taking them as parameters, so the values from one SDC run stay on the instance until
''' the next public_value call.
''' </summary>
Public Class newSCBT
    ''' <summary>
    ''' Passed to FindD8 in starScbt and handed on, together with mD8, to one.Calculate after openW
    ''' commits; no other code in this class assigns it.
    ''' </summary>
    Dim KeyPath As String
    ''' <summary>
    ''' The same instance serves the lookup in starScbt and is passed to one.Calculate at the end of
    ''' openW.
    ''' </summary>
    Dim mD8 As New SoftKey.D8
    '颜色
    Public acColor_BZWZ As Integer
    ''' <summary>
    ''' ACI colour indexes that public_value derives from RGB settings. GETdim uses BZX for
    ''' dimension lines, BZWZ for dimension text and CCJX for extension lines, while JG colours the
    ''' lines and rectangles that are drawn.
    ''' </summary>
    Public acColor_BZX As Integer
    Public acColor_CCJX As Integer
    Public acColor_JG As Integer
    ''' <summary>
    ''' Settings reader; public_value queries it with a page, a group and a key name, for example
    ''' page Home, group Module3, key Fdepth.
    ''' </summary>
    Public GT As New GETvalue

    '图层
    Public layerName1 As String


    ''' <summary>
    ''' Read from the Fdepth setting. It is the width of each side strip that openW draws and the
    ''' length over which jianju spreads the slots; through T_width and V_width it is also the width
    ''' of each strip piece in getT and getV.
    ''' </summary>
    Public depth As Double '.1底的宽度
    Public back_tss As Double '.2侧板厚度

    ''' <summary>
    ''' Nominal slot width; Buk_w adds K_K to it for the cut-outs drawn at the widened size.
    ''' </summary>
    Public Cha_width As Double '槽口宽
    Public T_width As Double
    Public V_width As Double
    Public T_MB As Double    '侧槽宽
    Public V_MB As Double
    ''' <summary>
    ''' Margin from a strip's end to its first slot; together with Hcount and Cha_width it fixes
    ''' jianju.
    ''' </summary>
    Public Kong_BJ As Double '槽口宽直
    ''' <summary>
    ''' Held as a Double but passed to Integer count parameters, where Visual Basic converts it by
    ''' rounding to the nearest integer, with halves going to the even value.
    ''' </summary>
    Public Hcount As Double '槽口数
    ''' <summary>
    ''' Gap between consecutive back-panel slots; openW, getT and getV derive the slot counts
    ''' TcountY and TcountX from it together with Cha_width.
    ''' </summary>
    Public back_Spacing As Double '槽口间宽
    Public numCopies As Integer '列数

    ''' <summary>
    ''' HK adds to the height of the crossing notches in getT and getV and lowers them by half of
    ''' itself, so the extra is split above and below; HK_HK adds to their width.
    ''' </summary>
    Public HK As Double
    Public HK_HK As Double
    ''' <summary>
    ''' Widening allowance. It is added to Cha_width to form Buk_w and subtracted from the gaps
    ''' between slots, and the first slot is shifted by K_K/2, so widened slots keep the same
    ''' centres and pitch as the nominal ones.
    ''' </summary>
    Public K_K As Double '背板宽
    ''' <summary>
    ''' Added to the depth of notches and holes; where a hole is placed on a strip it is offset by
    ''' J_J/2, which splits the allowance across both sides.
    ''' </summary>
    Public J_J As Double '背板直
    ''' <summary>
    ''' When True, openW, getT and getV replace each row of back-panel slots with a plain edge line,
    ''' and openW skips the back panel.
    ''' </summary>
    Public Nob As Boolean


    ''' <summary>
    ''' Set in public_value as Cha_width + K_K; with Cha_width 5 and K_K 1, for example, a widened
    ''' cut-out is 6 wide.
    ''' </summary>
    Public Buk_w As Double

    ''' <summary>
    ''' Gap left between nominal slots so that Hcount slots and two Kong_BJ margins exactly fill
    ''' depth.
    ''' </summary>
    Public jianju As Double '槽间宽

    ''' <summary>
    ''' Refreshes every settings field from GT, maps the configured RGB colours to ACI indexes and
    ''' makes sure the drawing layer exists. runScbt calls it before any prompting, so the drawing
    ''' methods see current values.
    ''' </summary>
    Public Sub public_value()
        ' The colour table is read from aci_colors.csv beside the plug-in assembly.
        ' LoadAciColorsFromFile throws when the file is absent, and nothing here catches that, so
        ' the command stops before any prompt.
        Dim aciColorFilePath As String = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "aci_colors.csv")

        ' Reflection resets each public Boolean instance field of this class to False; in this
        ' class that field is Nob, which is reloaded further down.
        For Each f As FieldInfo In Me.GetType().GetFields(BindingFlags.Instance Or BindingFlags.Public)
            If f.FieldType Is GetType(Boolean) Then f.SetValue(Me, False)
        Next


        ' 加载完整的AutoCAD颜色库
        Dim aciColors As Dictionary(Of Integer, System.Drawing.Color) = LoadAciColorsFromFile(aciColorFilePath)

        ' Each colour setting is an "R,G,B" string. The exact ACI match is used when the table
        ' contains one; otherwise the nearest entry by RGB distance is used.
        acColor_BZWZ = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color7"))
        acColor_BZX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color8"))
        acColor_CCJX = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color9"))
        acColor_JG = FindAciIndexByRgb(aciColors, GT.GETstring("Page6", "Color", "Color1"))

        ' The one layer that drawn entities are put on. It has to exist in the layer table before
        ' entities are assigned to it, which is why the creation step follows.
        layerName1 = GT.GETstring("Page6", "Layer", "Layer1")

        ' Back thickness: the width of the back-panel slot rectangles drawn along a strip's inner
        ' edge.
        back_tss = GT.GETdouble("Home", "Module3", "Bthickness")
        depth = GT.GETdouble("Home", "Module3", "Fdepth")
        ' Both piece widths follow depth, so getT and getV draw their pieces as wide as the side
        ' strips.
        T_width = depth
        V_width = depth

        T_MB = GT.GETdouble("Home", "Module3", "Hea")
        V_MB = GT.GETdouble("Home", "Module3", "Tea")
        Cha_width = GT.GETdouble("Page16", "", "Value1")

        Kong_BJ = GT.GETdouble("Page16", "", "Value2")
        Hcount = GT.GETdouble("Page16", "", "Value3")
        back_Spacing = GT.GETdouble("Page16", "", "Value4")
        K_K = GT.GETdouble("Page16", "", "Value5")
        J_J = GT.GETdouble("Page16", "", "Value8")


        HK = GT.GETdouble("Page16", "", "Value6")
        HK_HK = GT.GETdouble("Page16", "", "Value7")

        Nob = GT.GETBoolean("Home", "Module3", "Nob")
        ' Widened cut-out width, used wherever a slot has to be K_K larger than the nominal
        ' Cha_width.
        Buk_w = Cha_width + K_K
        ' Spreads the remaining length evenly between the slots. Example: depth 100, Kong_BJ 10,
        ' Cha_width 5 and Hcount 3 give (100 - 20 - 15) / 2 = 32.5, so the slots sit at 10-15,
        ' 47.5-52.5 and 85-90, leaving 10 at the far end.
        jianju = (depth - Kong_BJ * 2 - Cha_width * Hcount) / (Hcount - 1)

        '测试确定是否有错
        '创建图层
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        ' Layer creation has its own transaction and commits here, so the layer is in the table
        ' before openW assigns it to entities. An AutoCAD runtime error is written to the command
        ' line and the transaction is aborted; other exception types are not caught here.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)

                ' 检查是否存在指定名称的图层
                If Not lt.Has(layerName1) Then
                    ' 如果图层不存在，则创建并添加至图层表
                    Dim layer As New LayerTableRecord()
                    layer.Name = layerName1
                    ' The table was opened for read; UpgradeOpen switches it to write before Add,
                    ' because AutoCAD refuses changes to an object opened for read.
                    lt.UpgradeOpen()
                    lt.Add(layer)
                    ' Registers the new record with the transaction so that it is committed along
                    ' with it.
                    tr.AddNewlyCreatedDBObject(layer, True)
                End If
                tr.Commit()
            Catch aa As Autodesk.AutoCAD.Runtime.Exception
                doc.Editor.WriteMessage(("ErrorBZ: " & aa.Message + vbCrLf))
                tr.Abort()
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Parses targetColor as comma-separated R, G and B integers and scans the table. An exact
    ''' match returns its index at once; otherwise the index with the smallest Euclidean RGB
    ''' distance is kept. Example: target 250,0,0 against an entry 255,0,0 gives a distance of 5. A
    ''' string with fewer than three numeric parts throws.
    ''' </summary>
    Private Function FindAciIndexByRgb(aciColors As Dictionary(Of Integer, System.Drawing.Color), targetColor As String) As Integer
        ' The string is split again for each component; Integer.Parse accepts spaces around a
        ' part, so "255, 0, 0" also parses.
        Dim r As Integer = Integer.Parse(targetColor.Split(",")(0))
        Dim g As Integer = Integer.Parse(targetColor.Split(",")(1))
        Dim b As Integer = Integer.Parse(targetColor.Split(",")(2))
        ' Stays 0 when the table is empty, and 0 is then the returned index.
        Dim closestIndex As Integer = 0
        Dim closestDistance As Double = Double.MaxValue

        For Each kvp As KeyValuePair(Of Integer, System.Drawing.Color) In aciColors
            ' 完全匹配
            If kvp.Value.R = r AndAlso kvp.Value.G = g AndAlso kvp.Value.B = b Then
                Return kvp.Key
            End If

            ' 计算颜色距离（用于最接近颜色查找）
            Dim dr As Double = kvp.Value.R - r
            Dim dg As Double = kvp.Value.G - g
            Dim db As Double = kvp.Value.B - b
            Dim distance As Double = Math.Sqrt(dr * dr + dg * dg + db * db)

            ' Strict less-than keeps the earliest of equally near entries in the dictionary's
            ' enumeration order.
            If distance < closestDistance Then
                closestDistance = distance
                closestIndex = kvp.Key
            End If
        Next

        Return closestIndex
    End Function

    ' 补充一个比较稳妥的完整ACI颜色加载函数
    Private Function LoadAciColorsFromFile(filePath As String) As Dictionary(Of Integer, System.Drawing.Color)
        Dim aciColors As New Dictionary(Of Integer, System.Drawing.Color)

        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("ACI颜色文件未找到：" & filePath)
        End If

        Using reader As New StreamReader(filePath)
            ' Discarding the header line keeps Convert.ToInt32 from failing on column names.
            reader.ReadLine() ' 假设第一行为标题
            While Not reader.EndOfStream
                Dim values As String() = reader.ReadLine().Split(",")
                Dim index As Integer = Convert.ToInt32(values(0))
                Dim r As Integer = Convert.ToInt32(values(1))
                Dim g As Integer = Convert.ToInt32(values(2))
                Dim b As Integer = Convert.ToInt32(values(3))

                ' Uses indexer assignment rather than Add, so a repeated index replaces the
                ' earlier colour instead of throwing.
                aciColors(index) = System.Drawing.Color.FromArgb(r, g, b)
            End While
        End Using

        Return aciColors
    End Function

    ''' <summary>
    ''' Command entry. A non-zero FindD8 result shows a message box and ends the command before any
    ''' settings are read; a zero result hands over to runScbt.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("SDC")>
    Public Sub starScbt()
        If mD8.FindD8(0, "YOUR_D8_FIND_KEY", KeyPath) <> 0 Then
            '未找到加密锁。
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            ' Leaves the command, so runScbt is not reached on a failed lookup.
            Exit Sub
        End If
        Call runScbt()
    End Sub

    ''' <summary>SDC behind the key check: settings, selection, placement point, then openW.</summary>
    Public Sub runScbt()
        ' Must run first, because the selection handling and every drawing call read the fields it
        ' sets.
        Call public_value()
        '选择图形
        '选择图形
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        Dim currentDrawingPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)


        '选择
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "请选择图形 "
        Dim rs As PromptSelectionResult = ed.GetSelection(pso)
        ' A cancelled or failed selection prompt ends the command without drawing anything.
        If rs.Status <> PromptStatus.OK Then
            ed.WriteMessage(vbLf & "无法找到图形")
            Exit Sub
        End If
        Dim ss As SelectionSet = rs.Value

        ' 创建存储矩形的列表
        Dim selectedPolylines As New List(Of Polyline)()


        ' Entities are opened read-only, and only polylines are kept, as clones. The clones are
        ' not in the database, so they stay usable after this transaction ends; nothing is
        ' written, so there is nothing to commit.
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim oid() As ObjectId = ss.GetObjectIds()

            For Each id As ObjectId In oid

                Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                If TypeOf ent Is Polyline Then
                    selectedPolylines.Add(TryCast(ent.Clone(), Polyline))
                End If
            Next
        End Using

        ' No polylines in the selection means there is nothing to lay out.
        If selectedPolylines.Count = 0 Then
            ed.WriteMessage("图形有误")
            Exit Sub
        End If

        ' Picks the two largest polylines by bounding-box area: polyline1 becomes the outer frame
        ' and polyline2 the inner one. Example: areas 600, 2000 and 1500 in that order end with
        ' polyline1 = 2000 and polyline2 = 1500. A box whose area equals the current largest can
        ' only take the second place.
        Dim polyline1 As Polyline = Nothing
        Dim polyline2 As Polyline = Nothing
        Dim maxArea As Double = 0.0
        Dim maxArea2 As Double = 0.0
        For Each poly As Polyline In selectedPolylines
            Dim width As Double = poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
            Dim height As Double = poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y
            Dim area As Double = width * height
            If polyline1 Is Nothing OrElse area > maxArea Then
                polyline2 = polyline1
                maxArea2 = maxArea
                polyline1 = poly
                maxArea = area
            ElseIf polyline2 Is Nothing OrElse area > maxArea2 Then
                polyline2 = poly
                maxArea2 = area
            End If
        Next
        ' Removing both frames leaves only the strips. With one or two polylines selected the list
        ' ends up empty and the check below exits, so at least three are needed.
        selectedPolylines.Remove(polyline1)
        selectedPolylines.Remove(polyline2)

        If selectedPolylines.Count = 0 Then
            ed.WriteMessage("图形有误")
            Exit Sub
        End If


        Dim polyT As New List(Of Polyline)
        Dim polyV As New List(Of Polyline)
        ' Strips wider than tall go to polyT and strips taller than wide go to polyV; a square box
        ' goes into neither list.
        For Each poly As Polyline In selectedPolylines

            '宽
            If poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X > poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y Then
                polyT.Add(poly)
            End If
            '长
            If poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X < poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y Then
                polyV.Add(poly)
            End If
        Next

        '选择放置图形
        Dim ppo1 As New PromptPointOptions(vbLf & "请选择放置位置: " + vbLf)
        ' The picked point becomes the lower-left corner of the first side strip that openW draws.
        Dim ppr1 As PromptPointResult = ed.GetPoint(ppo1)
        If ppr1.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Dim Startpoint As Point3d = ppr1.Value

        '去除重复的图形
        For i As Integer = polyT.Count - 1 To 0 Step -1
            Dim minA As Point3d = polyT(i).GeometricExtents.MinPoint
            Dim maxA As Point3d = polyT(i).GeometricExtents.MaxPoint
            For j As Integer = i - 1 To 0 Step -1
                Dim minB As Point3d = polyT(j).GeometricExtents.MinPoint
                Dim maxB As Point3d = polyT(j).GeometricExtents.MaxPoint
                If minA = minB And maxA = maxB Then
                    polyT.Remove(polyT(i))
                    Exit For
                End If
            Next
        Next
        ' Same duplicate removal for the tall strips.
        For i As Integer = polyV.Count - 1 To 0 Step -1
            Dim minA As Point3d = polyV(i).GeometricExtents.MinPoint
            Dim maxA As Point3d = polyV(i).GeometricExtents.MaxPoint
            For j As Integer = i - 1 To 0 Step -1
                Dim minB As Point3d = polyV(j).GeometricExtents.MinPoint
                Dim maxB As Point3d = polyV(j).GeometricExtents.MaxPoint
                If minA = minB And maxA = maxB Then
                    polyV.Remove(polyV(i))
                    Exit For
                End If
            Next
        Next

        ' polyline1 is the outer frame and polyline2 the inner one; the de-duplicated strip lists
        ' go along for matching.
        Call openW(polyline1, polyline2, Startpoint, polyT, polyV)

    End Sub

    ''' <summary>
    ''' Draws everything in one model-space transaction, laid out left to right from Startpoint. The
    ''' order is two side strips for the frame height, two for the inner width, the back panel when
    ''' Nob is False, then the pieces for polyT and polyV. Nothing is committed until every entity
    ''' has been appended.
    ''' </summary>
    Public Sub openW(ByVal poly1 As Polyline, ByVal poly2 As Polyline, ByVal Startpoint As Point3d, polyT As List(Of Polyline), polyV As List(Of Polyline))

        Dim Apt As Point3d = poly1.GeometricExtents.MinPoint
        Dim Bpt As Point3d = poly1.GeometricExtents.MaxPoint
        Dim Cpt As Point3d = poly2.GeometricExtents.MinPoint
        Dim Dpt As Point3d = poly2.GeometricExtents.MaxPoint

        ' Gaps between the frames, taking poly2 to lie inside poly1: Xspac_up on the left,
        ' Xspac_dn on the right, Yspac_r at the top and Yspac_l at the bottom. Example: poly1
        ' (0,0)-(600,400) and poly2 (20,15)-(580,390) give 20, 20, 10 and 15, with Crossx 600 and
        ' Crossy 400.
        Dim Xspac_up As Double = Cpt.X - Apt.X
        Dim Xspac_dn As Double = Bpt.X - Dpt.X
        Dim Yspac_r As Double = Bpt.Y - Dpt.Y
        Dim Yspac_l As Double = Cpt.Y - Apt.Y

        Dim Crossx As Double = Bpt.X - Apt.X
        Dim Crossy As Double = Bpt.Y - Apt.Y

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            '模型空间
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Model space is opened for write because every entity below is appended to it.
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            '放置位置标识
            Dim tLine As New Line(Startpoint, New Point3d(Startpoint.X, Startpoint.Y + Crossy, 0))
            tLine.ColorIndex = acColor_JG
            tLine.Layer = layerName1
            btr.AppendEntity(tLine)
            tr.AddNewlyCreatedDBObject(tLine, True)

            ' Slots along the frame height number one more than the full pitches that fit, and the
            ' leftover length, halved, becomes the margin HXspac. Example: Crossy 400,
            ' back_Spacing 50 and Cha_width 10 give 7 slots using 370 and a margin of 15.
            Dim TcountY As Integer = Math.Floor(Crossy / (back_Spacing + Cha_width)) + 1
            Dim HXspac As Double = (Crossy - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2 '槽到边距

            Dim TcountX As Integer = Math.Floor(Crossx / (back_Spacing + Cha_width)) + 1
            ' The count across the width comes from the full Crossx, while the margin is measured
            ' within the inner width, Crossx minus both side gaps.
            Dim JLXspac As Double = (Crossx - Xspac_up - Xspac_dn - (TcountX * Cha_width + back_Spacing * (TcountX - 1))) / 2    '槽到边距

            ' If the extra slot overruns the length, one slot is dropped and the margin is
            ' recomputed. Example: Crossy 365 gives 7 slots needing 370 and a margin of -2.5, so
            ' the count becomes 6, using 310 with a margin of 27.5.
            If HXspac < 0 Then
                TcountY = TcountY - 1
                HXspac = (Crossy - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2
            End If
            If JLXspac < 0 Then
                TcountX = TcountX - 1
                JLXspac = (Crossx - Xspac_up - Xspac_dn - (TcountX * Cha_width + back_Spacing * (TcountX - 1))) / 2
            End If
            '尺寸参考
            Dim TaSD1, TaSD2, TaSD3 As Point3d
            Dim TckDim1, TckDim2 As RotatedDimension


            '上层  第一个侧面
            TaSD1 = New Point3d(tLine.EndPoint.X + Kong_BJ - K_K / 2, tLine.EndPoint.Y, 0)
            ' TaSD2 and TaSD3 are the ends of the edge line that getHole breaks around the slots.
            TaSD2 = New Point3d(tLine.EndPoint.X, tLine.EndPoint.Y, 0)
            TaSD3 = New Point3d(tLine.EndPoint.X + depth, tLine.EndPoint.Y, 0)

            For Each entt In getHole(jianju - K_K, Buk_w, Yspac_r + J_J, Hcount, TaSD1, TaSD2, TaSD3, 2)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next

            '上层  第二个侧面
            TaSD1 = New Point3d(tLine.StartPoint.X + Kong_BJ - K_K / 2, tLine.StartPoint.Y, 0)
            TaSD2 = New Point3d(tLine.StartPoint.X, tLine.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine.StartPoint.X + depth, tLine.StartPoint.Y, 0)

            For Each entt In getHole(jianju - K_K, Buk_w, Yspac_r + J_J, Hcount, TaSD1, TaSD2, TaSD3, 1)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next

            '上层第三个侧面
            TaSD2 = New Point3d(tLine.StartPoint.X + depth, tLine.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine.EndPoint.X + depth, tLine.EndPoint.Y, 0)
            If Nob = False Then

                TaSD1 = New Point3d(tLine.StartPoint.X + depth, tLine.StartPoint.Y + HXspac, 0)
                For Each entt In getHole(back_Spacing, back_tss, Cha_width, TcountY, TaSD1, TaSD2, TaSD3, 4)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            Else
                Dim depthLine As New Line(TaSD2, TaSD3)
                depthLine.ColorIndex = acColor_JG
                depthLine.Layer = layerName1
                btr.AppendEntity(depthLine)
                tr.AddNewlyCreatedDBObject(depthLine, True)
            End If


            '上层 侧面卡槽
            For Each poly As Polyline In polyT

                ' Wide strips whose left end lines up with the inner frame's left edge within 0.1
                ' get a closed row of widened cut-outs across this side strip. The row sits at the
                ' strip's height above poly1's bottom, lowered by J_J/2 so the J_J allowance is
                ' split.
                If Math.Abs(poly.GeometricExtents.MinPoint.X - poly2.GeometricExtents.MinPoint.X) < 0.1 Then
                    Dim tc As Double = poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y
                    TaSD1 = New Point3d(tLine.StartPoint.X + Kong_BJ - K_K / 2, tLine.StartPoint.Y + (poly.GeometricExtents.MinPoint.Y - poly1.GeometricExtents.MinPoint.Y) - J_J / 2, 0)
                    For Each ent As Polyline In hole(jianju - K_K, Buk_w, tc + J_J, Hcount, TaSD1, 1)
                        ent.Closed = True
                        btr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)
                    Next
                End If

            Next

            '第一个上边缺月牙标注
            TckDim1 = GETdim(New Point3d(Startpoint.X, Startpoint.Y + Crossy, 0), New Point3d(Startpoint.X + depth, Startpoint.Y + Crossy, 0), 1)
            btr.AppendEntity(TckDim1)
            tr.AddNewlyCreatedDBObject(TckDim1, True)

            '边板的标注
            TckDim2 = GETdim(New Point3d(Startpoint.X, Startpoint.Y, 0), New Point3d(Startpoint.X, Startpoint.Y + Crossy, 0), 2)

            btr.AppendEntity(TckDim2)
            tr.AddNewlyCreatedDBObject(TckDim2, True)

            '下层
            Dim X1 As Double = TaSD3.X
            Dim tLine1 As New Line(New Point3d(X1 + depth * 2, Startpoint.Y, 0), New Point3d(X1 + depth * 2, Startpoint.Y + Crossy, 0))
            tLine1.ColorIndex = acColor_JG
            tLine1.Layer = layerName1
            btr.AppendEntity(tLine1)
            tr.AddNewlyCreatedDBObject(tLine1, True)

            '下层 两个侧面
            TaSD1 = New Point3d(tLine1.EndPoint.X - Kong_BJ + K_K / 2, tLine1.EndPoint.Y, 0)
            TaSD2 = New Point3d(tLine1.EndPoint.X, tLine1.EndPoint.Y, 0)
            TaSD3 = New Point3d(tLine1.EndPoint.X - depth, tLine1.EndPoint.Y, 0)


            ' The second strip is drawn leftward from tLine1, so spacing, slot width and the
            ' Kong_BJ offset are negated to mirror the first strip.
            For Each entt In getHole(-jianju + K_K, -Buk_w, Yspac_r + J_J, Hcount, TaSD1, TaSD2, TaSD3, 2)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next
            TaSD1 = New Point3d(tLine1.StartPoint.X - Kong_BJ + K_K / 2, tLine1.StartPoint.Y, 0)
            TaSD2 = New Point3d(tLine1.StartPoint.X, tLine1.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y, 0)

            For Each entt In getHole(-jianju + K_K, -Buk_w, Yspac_r + J_J, Hcount, TaSD1, TaSD2, TaSD3, 1)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next

            '下层第三个侧面
            TaSD2 = New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine1.EndPoint.X - depth, tLine1.EndPoint.Y, 0)

            If Nob = False Then

                TaSD1 = New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y + HXspac, 0)
                For Each entt In getHole(back_Spacing, back_tss, Cha_width, TcountY, TaSD1, TaSD2, TaSD3, 3)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            Else
                Dim depthLine As New Line(TaSD2, TaSD3)
                depthLine.ColorIndex = acColor_JG
                depthLine.Layer = layerName1
                btr.AppendEntity(depthLine)
                tr.AddNewlyCreatedDBObject(depthLine, True)
            End If

            '下层 侧面卡槽
            For Each poly As Polyline In polyT

                ' Here the matching wide strips are those whose right end lines up with the inner
                ' frame's right edge.
                If Math.Abs(poly.GeometricExtents.MaxPoint.X - poly2.GeometricExtents.MaxPoint.X) < 0.1 Then
                    Dim tc As Double = poly.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MinPoint.Y
                    TaSD1 = New Point3d(tLine1.StartPoint.X - Kong_BJ + K_K / 2, tLine1.StartPoint.Y + (poly.GeometricExtents.MinPoint.Y - poly1.GeometricExtents.MinPoint.Y) - J_J / 2, 0)
                    For Each ent As Polyline In hole(-jianju + K_K, -Buk_w, tc + J_J, Hcount, TaSD1, 1)
                        ent.Closed = True
                        btr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)
                    Next
                End If

            Next

            ' 第二个上边缺月牙标注
            TckDim1 = GETdim(New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y + Crossy, 0), New Point3d(tLine1.StartPoint.X, tLine1.StartPoint.Y + Crossy, 0), 1)
            btr.AppendEntity(TckDim1)
            tr.AddNewlyCreatedDBObject(TckDim1, True)

            '边板的标注
            TckDim2 = GETdim(New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y, 0), New Point3d(tLine1.StartPoint.X - depth, tLine1.StartPoint.Y + Crossy, 0), 2)
            btr.AppendEntity(TckDim2)
            tr.AddNewlyCreatedDBObject(TckDim2, True)

            '第二个侧面
            X1 = tLine1.StartPoint.X
            Dim tLine2 As New Line(New Point3d(X1 + depth, Startpoint.Y, 0), New Point3d(X1 + depth, Startpoint.Y + (Crossx - Xspac_up - Xspac_dn), 0))

            tLine2.ColorIndex = acColor_JG
            tLine2.Layer = layerName1
            btr.AppendEntity(tLine2)
            tr.AddNewlyCreatedDBObject(tLine2, True)

            '第二个侧面Ｖ下
            TaSD1 = New Point3d(tLine2.EndPoint.X + Kong_BJ, tLine2.EndPoint.Y, 0)
            TaSD2 = New Point3d(tLine2.EndPoint.X, tLine2.EndPoint.Y, 0)
            TaSD3 = New Point3d(tLine2.EndPoint.X + depth, tLine2.EndPoint.Y, 0)

            For Each entt In getHole(jianju, Cha_width, Bpt.Y - Dpt.Y, Hcount, TaSD1, TaSD2, TaSD3, 1)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next
            '第二个侧面V上
            TaSD1 = New Point3d(tLine2.StartPoint.X + Kong_BJ, tLine2.StartPoint.Y, 0)
            TaSD2 = New Point3d(tLine2.StartPoint.X, tLine2.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine2.StartPoint.X + depth, tLine2.StartPoint.Y, 0)

            For Each entt In getHole(jianju, Cha_width, Bpt.Y - Dpt.Y, Hcount, TaSD1, TaSD2, TaSD3, 2)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next

            '上层第二个侧面V上第三个面
            TaSD2 = New Point3d(tLine2.StartPoint.X + depth, tLine2.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine2.EndPoint.X + depth, tLine2.EndPoint.Y, 0)
            ' Back slots on this pair run across the inner width, using TcountX and the margin
            ' JLXspac.
            If Nob = False Then

                TaSD1 = New Point3d(tLine2.StartPoint.X + depth, tLine2.StartPoint.Y + JLXspac, 0)
                For Each entt In getHole(back_Spacing, back_tss, Cha_width, TcountX, TaSD1, TaSD2, TaSD3, 4)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            Else
                Dim depthLine As New Line(TaSD2, TaSD3)
                depthLine.ColorIndex = acColor_JG
                depthLine.Layer = layerName1
                btr.AppendEntity(depthLine)
                tr.AddNewlyCreatedDBObject(depthLine, True)
            End If

            '上层 侧面卡槽
            For Each poly As Polyline In polyV

                ' Tall strips touching the inner frame's top edge get cut-outs placed by their X
                ' offset from poly2's left edge.
                If Math.Abs(poly.GeometricExtents.MaxPoint.Y - poly2.GeometricExtents.MaxPoint.Y) < 0.1 Then
                    Dim tc As Double = poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                    TaSD1 = New Point3d(tLine2.StartPoint.X + Kong_BJ - K_K / 2, tLine2.StartPoint.Y + (poly.GeometricExtents.MinPoint.X - poly2.GeometricExtents.MinPoint.X) - J_J / 2, 0)
                    For Each ent As Polyline In hole(jianju - K_K, Buk_w, tc + J_J, Hcount, TaSD1, 1)
                        ent.Closed = True
                        btr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)
                    Next
                End If

            Next

            'V上 第二个上边缺月牙标注
            TckDim1 = GETdim(New Point3d(tLine2.StartPoint.X, tLine2.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), New Point3d(tLine2.StartPoint.X + depth, tLine2.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), 1)
            btr.AppendEntity(TckDim1)
            tr.AddNewlyCreatedDBObject(TckDim1, True)

            '第二个侧V上 边板的标注
            TckDim2 = GETdim(New Point3d(tLine2.StartPoint.X, tLine2.StartPoint.Y, 0), New Point3d(tLine2.StartPoint.X, tLine2.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), 2)
            btr.AppendEntity(TckDim2)
            tr.AddNewlyCreatedDBObject(TckDim2, True)

            '上 第三个侧面 
            X1 = TaSD3.X
            Dim tLine3 As New Line(New Point3d(X1 + depth * 2, Startpoint.Y, 0), New Point3d(X1 + depth * 2, Startpoint.Y + (Crossx - Xspac_up - Xspac_dn), 0))
            tLine3.ColorIndex = acColor_JG
            tLine3.Layer = layerName1
            btr.AppendEntity(tLine3)
            tr.AddNewlyCreatedDBObject(tLine3, True)

            '上 第三个侧面 卡槽
            TaSD1 = New Point3d(tLine3.EndPoint.X - Kong_BJ, tLine3.EndPoint.Y, 0)
            TaSD2 = New Point3d(tLine3.EndPoint.X, tLine3.EndPoint.Y, 0)
            TaSD3 = New Point3d(tLine3.EndPoint.X - depth, tLine3.EndPoint.Y, 0)

            For Each entt In getHole(-jianju, -Cha_width, Bpt.Y - Dpt.Y, Hcount, TaSD1, TaSD2, TaSD3, 1)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next
            TaSD1 = New Point3d(tLine3.StartPoint.X - Kong_BJ, tLine3.StartPoint.Y, 0)
            TaSD2 = New Point3d(tLine3.StartPoint.X, tLine3.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y, 0)

            For Each entt In getHole(-jianju, -Cha_width, Bpt.Y - Dpt.Y, Hcount, TaSD1, TaSD2, TaSD3, 2)
                btr.AppendEntity(entt)
                tr.AddNewlyCreatedDBObject(entt, True)
            Next


            '上 第三个侧面 
            TaSD2 = New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y, 0)
            TaSD3 = New Point3d(tLine3.EndPoint.X - depth, tLine3.EndPoint.Y, 0)
            If Nob = False Then

                TaSD1 = New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y + JLXspac, 0)
                For Each entt In getHole(back_Spacing, back_tss, Cha_width, TcountX, TaSD1, TaSD2, TaSD3, 3)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            Else
                Dim depthLine As New Line(TaSD2, TaSD3)
                depthLine.ColorIndex = acColor_JG
                depthLine.Layer = layerName1
                btr.AppendEntity(depthLine)
                tr.AddNewlyCreatedDBObject(depthLine, True)
            End If


            '上 第三个侧面 侧面卡槽
            For Each poly As Polyline In polyV

                ' Here the match is tall strips touching the inner frame's bottom edge.
                If Math.Abs(poly.GeometricExtents.MinPoint.Y - poly2.GeometricExtents.MinPoint.Y) < 0.1 Then
                    Dim tc As Double = poly.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MinPoint.X
                    TaSD1 = New Point3d(tLine3.StartPoint.X - Kong_BJ + K_K / 2, tLine3.StartPoint.Y + (poly.GeometricExtents.MinPoint.X - poly2.GeometricExtents.MinPoint.X) - J_J / 2, 0)
                    For Each ent As Polyline In hole(-jianju + K_K, -Buk_w, tc + J_J, Hcount, TaSD1, 1)
                        ent.Closed = True
                        btr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)
                    Next
                End If
            Next

            '上 第三个侧面   第二个上边缺月牙标注
            TckDim1 = GETdim(New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), New Point3d(tLine3.StartPoint.X, tLine3.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), 1)
            btr.AppendEntity(TckDim1)
            tr.AddNewlyCreatedDBObject(TckDim1, True)

            '第二个侧V  边板的标注
            TckDim2 = GETdim(New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y, 0), New Point3d(tLine3.StartPoint.X - depth, tLine3.StartPoint.Y + (Crossx - Xspac_up - Xspac_dn), 0), 2)
            btr.AppendEntity(TckDim2)
            tr.AddNewlyCreatedDBObject(TckDim2, True)


            ' The back panel starts one depth to the right of tLine3, leaving a gap after the last
            ' strip.
            X1 = tLine3.StartPoint.X
            Dim tStartpoint As Point3d = New Point3d(X1 + depth, Startpoint.Y, 0)
            '第二个间距标注
            If Nob = False Then
                TaSD1 = New Point3d(tStartpoint.X, tStartpoint.Y + HXspac - K_K / 2, 0)
                TaSD2 = New Point3d(tStartpoint.X, tStartpoint.Y, 0)
                TaSD3 = New Point3d(tStartpoint.X, tStartpoint.Y + Crossy, 0)
                Dim Hdimx2 As RotatedDimension
                Dim Hdimy2 As RotatedDimension

                For Each entt In getHole(back_Spacing - K_K, Xspac_up + J_J, Buk_w, TcountY, TaSD1, TaSD2, TaSD3, 4)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next


                TaSD1 = New Point3d(tStartpoint.X + Crossx, tStartpoint.Y + HXspac - K_K / 2, 0)
                TaSD2 = New Point3d(tStartpoint.X + Crossx, tStartpoint.Y, 0)
                TaSD3 = New Point3d(tStartpoint.X + Crossx, tStartpoint.Y + Crossy, 0)

                For Each entt In getHole(back_Spacing - K_K, Xspac_dn + J_J, Buk_w, TcountY, TaSD1, TaSD2, TaSD3, 3)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next


                TaSD1 = New Point3d(tStartpoint.X + JLXspac + Xspac_up - K_K / 2, tStartpoint.Y + Crossy, 0)
                TaSD2 = New Point3d(tStartpoint.X, tStartpoint.Y + Crossy, 0)
                TaSD3 = New Point3d(tStartpoint.X + Crossx, tStartpoint.Y + Crossy, 0)
                For Each entt In getHole(back_Spacing - K_K, Buk_w, Yspac_r + J_J, TcountX, TaSD1, TaSD2, TaSD3, 2)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next

                TaSD1 = New Point3d(tStartpoint.X + JLXspac + Xspac_up - K_K / 2, tStartpoint.Y, 0)
                TaSD2 = New Point3d(tStartpoint.X, tStartpoint.Y, 0)
                TaSD3 = New Point3d(tStartpoint.X + Crossx, tStartpoint.Y, 0)
                For Each entt In getHole(back_Spacing - K_K, Buk_w, Yspac_r + J_J, TcountX, TaSD1, TaSD2, TaSD3, 1)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next

                Hdimx2 = GETdim(New Point3d(tStartpoint.X, tStartpoint.Y + Crossy, 0), New Point3d(tStartpoint.X + Crossx, tStartpoint.Y + Crossy, 0), 1)
                btr.AppendEntity(Hdimx2)
                tr.AddNewlyCreatedDBObject(Hdimx2, True)


                Hdimy2 = GETdim(New Point3d(tStartpoint.X, tStartpoint.Y, 0), New Point3d(tStartpoint.X, tStartpoint.Y + Crossy, 0), 2)
                btr.AppendEntity(Hdimy2)
                tr.AddNewlyCreatedDBObject(Hdimy2, True)

                ' X1 moves to the panel's right edge so the pieces start after it. With Nob True
                ' it stays at tLine3, and the pieces follow the last strip instead.
                X1 = tStartpoint.X + Crossx

            End If

            ' Pieces start two T_width to the right of X1. getT takes this point ByRef and
            ' advances it, so getV carries on where the wide pieces ended.
            Dim TcllineST As New Point3d(X1 + T_width * 2, Startpoint.Y, 0)

            If polyT.Count > 0 Then
                ' The frame gaps and tStartpoint let the pieces place matching holes on the back
                ' panel.
                For Each entt In getT(polyT, polyV, poly2, TcllineST, Xspac_up, Xspac_dn, Yspac_r, Yspac_l, tStartpoint)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            End If

            If polyV.Count > 0 Then
                For Each entt In getV(polyT, polyV, poly2, TcllineST, Xspac_up, Xspac_dn, Yspac_r, Yspac_l, tStartpoint)
                    btr.AppendEntity(entt)
                    tr.AddNewlyCreatedDBObject(entt, True)
                Next
            End If

            ' All appended entities are committed together; an exception before this point
            ' disposes the transaction uncommitted, and nothing is added to the drawing.
            tr.Commit()

        End Using
        ' Runs after the commit, with the key path and key object from starScbt.
        Dim GG As New one
        GG.Calculate(KeyPath, mD8)

    End Sub

    ''' <summary>
    ''' Draws one vertical piece per wide strip, T_width wide and as tall as the strip is long,
    ''' moving ST right by 2 * T_width after each. The piece's bottom stands for the strip's left
    ''' end and its top for the right end. An end that meets the inner frame or a tall strip gets a
    ''' row of Hcount slots; an end that meets neither gets a plain line. L and R are the left and
    ''' right frame gaps, D the bottom gap and BACKBOST the back-panel origin.
    ''' </summary>
    Private Function getT(PolyT As List(Of Polyline), PolyV As List(Of Polyline), poly As Polyline, ByRef ST As Point3d, ByVal L As Double, ByVal R As Double, ByVal U As Double, ByVal D As Double, ByVal BACKBOST As Point3d) As List(Of Entity)
        Dim showStart, swapStart1, swapStart2 As Point3d
        Dim result As New List(Of Entity) '初始化一个用于绘制所有的实体集合
        Dim Ys, Yx As Double

        Dim backTckWidth As Double = T_width ' 侧面缺槽宽度
        Dim Hhole As Double ' 孔深
        Dim Whole As Double '孔宽
        Dim Holecount As Double

        For Each poly1 As Polyline In PolyT
            Dim RFh, RFv As Integer
            RFh = 0
            RFv = 0
            Dim Vwidth As Double = poly1.GeometricExtents.MaxPoint.X - poly1.GeometricExtents.MinPoint.X
            ' A left end on the inner frame counts one contact, and its slot depth is the left gap
            ' L.
            If Math.Abs(poly1.GeometricExtents.MinPoint.X - poly.GeometricExtents.MinPoint.X) < 0.1 Then
                RFh += 1
                Ys = L
            Else
                ' Otherwise the end is matched, by exact coordinate equality, against a tall strip
                ' whose right edge it touches, and Ys becomes that strip's width. RFh rises to 2
                ' if another wide strip meets the same tall strip from the other side at the same
                ' bottom Y.
                For Each Pth As Polyline In PolyV
                    If poly1.GeometricExtents.MinPoint.X = Pth.GeometricExtents.MaxPoint.X Then
                        RFh += 1
                        For Each Ptht As Polyline In PolyT
                            If Ptht.GeometricExtents.MaxPoint.X = Pth.GeometricExtents.MinPoint.X Then
                                If Ptht.GeometricExtents.MinPoint.Y = poly1.GeometricExtents.MinPoint.Y Then
                                    RFh += 1

                                    Exit For
                                End If

                            End If
                        Next
                        Ys = Pth.GeometricExtents.MaxPoint.X - Pth.GeometricExtents.MinPoint.X
                        Exit For
                    End If
                Next
            End If

            ' The right end is checked the same way, against the frame's right edge and against
            ' tall strips on that side.
            If Math.Abs(poly1.GeometricExtents.MaxPoint.X - poly.GeometricExtents.MaxPoint.X) < 0.1 Then
                RFv += 1
                Yx = R
            Else
                For Each Pth As Polyline In PolyV
                    If poly1.GeometricExtents.MaxPoint.X = Pth.GeometricExtents.MinPoint.X Then
                        RFv += 1
                        For Each Ptht As Polyline In PolyT
                            If Ptht.GeometricExtents.MinPoint.X = Pth.GeometricExtents.MaxPoint.X Then
                                If Ptht.GeometricExtents.MinPoint.Y = poly1.GeometricExtents.MinPoint.Y Then
                                    RFv += 1
                                    Exit For
                                End If

                            End If
                        Next
                        Yx = Pth.GeometricExtents.MaxPoint.X - Pth.GeometricExtents.MinPoint.X
                        Exit For
                    End If
                Next
            End If


            ' RFh of 2 means two wide strips share the tall strip's width, so each takes half.
            ' Example: a tall strip 18 wide gives slots 9 deep. Direction 2 puts the slots below
            ' the piece's bottom edge.
            If RFh > 0 Then
                '首边
                showStart = New Point3d(ST.X + Kong_BJ, ST.Y, 0)
                swapStart1 = New Point3d(ST.X, ST.Y, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y, 0)
                If RFh = 2 Then Ys = Ys / 2
                For Each ent As Entity In getHole(jianju, Cha_width, Ys, Hcount, showStart, swapStart1, swapStart2, 2)
                    result.Add(ent)
                Next
            Else
                swapStart1 = New Point3d(ST.X, ST.Y, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y, 0)
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If


            ' Top end: direction 1 raises the slots above the piece's top edge, halving Yx on a
            ' shared contact as for the bottom.
            If RFv > 0 Then
                '首边
                showStart = New Point3d(ST.X + Kong_BJ, ST.Y + Vwidth, 0)
                swapStart1 = New Point3d(ST.X, ST.Y + Vwidth, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0)
                If RFv = 2 Then Yx = Yx / 2
                For Each ent As Entity In getHole(jianju, Cha_width, Yx, Hcount, showStart, swapStart1, swapStart2, 1)
                    result.Add(ent)
                Next
            Else
                swapStart1 = New Point3d(ST.X, ST.Y + Vwidth, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0)
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If
            ' 边

            Dim slPolOne As New List(Of Polyline)        '正中线

            Dim slPolTwo As New List(Of Polyline)
            Dim layPs As New Point3dCollection
            swapStart1 = New Point3d(ST.X, ST.Y, 0)
            swapStart2 = New Point3d(ST.X, ST.Y + Vwidth, 0)
            ' Back-slot count and margin follow the same rule as in openW, measured over the piece
            ' height Vwidth; direction 3 puts the slots left of the edge.
            If Nob = False Then
                Dim TcountY As Double = Math.Floor(Vwidth / (back_Spacing + Cha_width)) + 1
                Dim HXspac As Double = (Vwidth - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2 '槽到边距
                If HXspac < 0 Then
                    TcountY = TcountY - 1
                    HXspac = (Vwidth - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2
                End If
                showStart = New Point3d(ST.X, ST.Y + HXspac, 0)
                For Each ent1 As Polyline In hole(back_Spacing, back_tss, Cha_width, TcountY, showStart, 3)
                    slPolOne.Add(ent1)
                Next

            Else
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If

            For Each ent1 As Polyline In PolyV

                layPs.Clear()
                ' A tall strip that crosses this one gives exactly four intersection points. That
                ' case gets a notch T_width/2 + HK_HK wide and as high as the tall strip's width
                ' plus HK, lowered by HK/2, on the right of the left edge.
                poly1.IntersectWith(ent1, Intersect.OnBothOperands, layPs, IntPtr.Zero, IntPtr.Zero)
                If layPs.Count = 4 Then
                    Dim Wh As Double = backTckWidth / 2
                    Dim Hh As Double = ent1.GeometricExtents.MaxPoint.X - ent1.GeometricExtents.MinPoint.X
                    showStart = New Point3d(ST.X, ST.Y + (ent1.GeometricExtents.MinPoint.X - poly1.GeometricExtents.MinPoint.X) - HK / 2, 0)
                    For Each ent2 As Polyline In hole(back_Spacing, Wh + HK_HK, Hh + HK, 1, showStart, 4)
                        slPolTwo.Add(ent2)
                    Next
                    Continue For
                End If
            Next
            ' Back slots whose Y span contains the start or end Y of a crossing notch are dropped,
            ' so the two do not overlap on the edge.
            For Each ent1 As Polyline In slPolTwo
                Dim Hs As Point3d = ent1.GetPoint3dAt(0)
                Dim Hx As Point3d = ent1.GetPoint3dAt(ent1.NumberOfVertices - 1)
                For ym As Integer = slPolOne.Count - 1 To 0 Step -1
                    Dim ps As Point3d = slPolOne(ym).GetPoint3dAt(0)
                    Dim px As Point3d = slPolOne(ym).GetPoint3dAt(slPolOne(ym).NumberOfVertices - 1)
                    If (Hs.Y >= ps.Y And Hs.Y < px.Y) Or (Hx.Y > ps.Y And Hx.Y <= px.Y) Then
                        slPolOne.Remove(slPolOne(ym))
                    End If
                Next
            Next
            Dim tSLPos As New List(Of Polyline)

            For Each ent2 As Polyline In slPolTwo
                tSLPos.Add(ent2)
            Next


            ' Each remaining back slot gets a matching closed hole on the back panel, Buk_w wide
            ' and the strip thickness + J_J high. Its X is the panel origin plus L, the strip's
            ' offset from the inner frame's left and the slot's offset along the piece, less
            ' K_K/2. Its Y adds D and the strip's offset above the frame bottom, less J_J/2.
            If Nob = False Then
                For Each ent3 As Polyline In slPolOne

                    Hhole = ent3.GetPoint3dAt(0).Y - ST.Y '孔的深度
                    Whole = BACKBOST.X + Hhole + L - K_K / 2 '孔的宽度
                    Holecount = BACKBOST.Y + poly1.GeometricExtents.MinPoint.Y - poly.GeometricExtents.MinPoint.Y - J_J / 2 + D
                    Dim jdLine As Double = poly1.GeometricExtents.MaxPoint.Y - poly1.GeometricExtents.MinPoint.Y

                    showStart = New Point3d(Whole + (poly1.GeometricExtents.MinPoint.X - poly.GeometricExtents.MinPoint.X), Holecount, 0)

                    For Each ent2 As Polyline In hole(back_Spacing, Buk_w, jdLine + J_J, 1, showStart, 1)   '绘孔
                        ent2.Closed = True
                        result.Add(ent2)
                    Next

                    tSLPos.Add(ent3)
                Next
            End If

            ' Sorting by first-vertex Y lets the loop below draw the left edge bottom to top,
            ' bridging from each rectangle's last vertex to the next rectangle.
            tSLPos.Sort(Function(x, y) x.GetPoint3dAt(0).Y.CompareTo(y.GetPoint3dAt(0).Y))
            '绘制空格
            For Each ent3 As Polyline In tSLPos
                Dim tline As New Line(swapStart1, ent3.GetPoint3dAt(0))
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
                result.Add(ent3)
                swapStart1 = ent3.GetPoint3dAt(ent3.NumberOfVertices - 1)
            Next

            '最后补一条线
            Dim aLine As New Line(swapStart1, swapStart2)
            aLine.ColorIndex = acColor_JG
            aLine.Layer = layerName1
            result.Add(aLine)

            ' The right edge of the piece is a single straight line.
            Dim bLine As New Line(New Point3d(ST.X + backTckWidth, ST.Y, 0), New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0))

            bLine.ColorIndex = acColor_JG
            bLine.Layer = layerName1
            result.Add(bLine)


            ' Tall strips that exactly touch this strip's top or bottom edge and lie within its X
            ' range get a row of cut-outs near the piece's right edge, placed by their X offset
            ' along the strip.
            Dim allHoLe As New List(Of HOLE)
            '边切圆
            For Each poly2 As Polyline In PolyV
                Dim Sw As Boolean = poly2.GeometricExtents.MinPoint.Y = poly1.GeometricExtents.MaxPoint.Y Or poly2.GeometricExtents.MaxPoint.Y = poly1.GeometricExtents.MinPoint.Y
                If Sw = True Then
                    If poly2.GeometricExtents.MinPoint.X >= poly1.GeometricExtents.MinPoint.X And poly2.GeometricExtents.MaxPoint.X <= poly1.GeometricExtents.MaxPoint.X Then

                        Dim ew As Double = poly2.GeometricExtents.MaxPoint.X - poly2.GeometricExtents.MinPoint.X
                        showStart = New Point3d(ST.X + backTckWidth - Kong_BJ + K_K / 2, ST.Y + (poly2.GeometricExtents.MinPoint.X - poly1.GeometricExtents.MinPoint.X) - J_J / 2, 0)
                        allHoLe.Add(New HOLE(showStart, ew))

                    End If
                End If
            Next


            ' Entries with the same Y position and width are duplicates, as when tall strips meet
            ' this strip from above and below at the same place; the later entries are removed.
            For num As Integer = allHoLe.Count - 1 To 0 Step -1
                If num < 0 Then
                    Exit For
                End If
                Dim Owith As HOLE = allHoLe(num)
                For n As Integer = num - 1 To 0 Step -1
                    If n < 0 Then
                        Exit For
                    End If
                    Dim nWith As HOLE = allHoLe(n)
                    If Owith.loc.Y = nWith.loc.Y And Owith.houdu = nWith.houdu Then
                        allHoLe.Remove(allHoLe(num))
                        Exit For
                    End If
                Next
            Next
            For Each hb As HOLE In allHoLe
                ' Negated spacing and width run the Hcount cut-outs leftward from Kong_BJ inside
                ' the right edge, each as high as the tall strip's width plus J_J.
                For Each rfd As Polyline In hole(-jianju + K_K, -Buk_w, hb.houdu + J_J, Hcount, hb.loc, 1)
                    rfd.Closed = True
                    result.Add(rfd)
                Next
            Next
            Dim TckDim1 As RotatedDimension
            Dim TckDim2 As RotatedDimension

            '第一个上边缺月牙标注
            TckDim1 = GETdim(New Point3d(ST.X, ST.Y + Vwidth, 0), New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0), 1)
            result.Add(TckDim1)

            '边板的标注
            TckDim2 = GETdim(New Point3d(ST.X, ST.Y, 0), New Point3d(ST.X, ST.Y + Vwidth, 0), 2)
            result.Add(TckDim2)

            '初始点向右偏移  
            ST = New Point3d(ST.X + backTckWidth * 2, ST.Y, 0)
        Next

        Return result  '返回所有的实体集合
    End Function


    ''' <summary>
    ''' Draws one piece per tall strip, the same way as getT with X and Y swapped: the piece is
    ''' V_width wide, as tall as the strip, and its bottom and top ends stand for the strip's bottom
    ''' and top. Unlike getT, back slots go straight onto the left edge, their back-panel holes form
    ''' a single column, and crossing notches sit on the right edge.
    ''' </summary>
    Private Function getV(PolyT As List(Of Polyline), PolyV As List(Of Polyline), poly As Polyline, ByRef ST As Point3d, ByVal L As Double, ByVal R As Double, ByVal U As Double, ByVal D As Double, ByVal BACKBOST As Point3d) As List(Of Entity)
        Dim showStart, swapStart1, swapStart2 As Point3d
        Dim result As New List(Of Entity) '初始化一个用于绘制所有的实体集合
        Dim Ys, Yx As Double

        Dim backTckWidth As Double = V_width ' 侧面缺槽宽度

        For Each poly1 As Polyline In PolyV
            Dim RFh, RFv As Integer
            RFh = 0
            RFv = 0
            Dim Vwidth As Double = poly1.GeometricExtents.MaxPoint.Y - poly1.GeometricExtents.MinPoint.Y
            ' Bottom end: against the inner frame's bottom edge the depth is L. Against a wide
            ' strip below, it is that strip's height, halved when a tall strip sits beyond it at
            ' the same X.
            If Math.Abs(poly1.GeometricExtents.MinPoint.Y - poly.GeometricExtents.MinPoint.Y) < 0.1 Then
                RFh += 1
                Ys = L
            Else
                For Each Pth As Polyline In PolyT
                    If poly1.GeometricExtents.MinPoint.Y = Pth.GeometricExtents.MaxPoint.Y Then
                        RFh += 1
                        For Each Ptht As Polyline In PolyV
                            If Ptht.GeometricExtents.MaxPoint.Y = Pth.GeometricExtents.MinPoint.Y Then
                                If Ptht.GeometricExtents.MinPoint.X = poly1.GeometricExtents.MinPoint.X Then
                                    RFh += 1
                                    Exit For
                                End If

                            End If
                        Next
                        Ys = Pth.GeometricExtents.MaxPoint.Y - Pth.GeometricExtents.MinPoint.Y
                        Exit For
                    End If
                Next
            End If
            ' The top end is checked the same way, using R when it meets the frame's top edge.
            If Math.Abs(poly1.GeometricExtents.MaxPoint.Y - poly.GeometricExtents.MaxPoint.Y) < 0.1 Then
                RFv += 1
                Yx = R
            Else
                For Each Pvh As Polyline In PolyT
                    If poly1.GeometricExtents.MaxPoint.Y = Pvh.GeometricExtents.MinPoint.Y Then
                        RFv += 1
                        For Each Pvht As Polyline In PolyV
                            If Pvht.GeometricExtents.MinPoint.Y = Pvh.GeometricExtents.MaxPoint.Y Then
                                If Pvht.GeometricExtents.MinPoint.X = poly1.GeometricExtents.MinPoint.X Then
                                    RFv += 1
                                    Exit For
                                End If

                            End If
                        Next
                        Yx = Pvh.GeometricExtents.MaxPoint.Y - Pvh.GeometricExtents.MinPoint.Y
                        Exit For
                    End If
                Next
            End If


            If RFh > 0 Then
                '首边
                showStart = New Point3d(ST.X + Kong_BJ, ST.Y, 0)
                swapStart1 = New Point3d(ST.X, ST.Y, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y, 0)
                If RFh = 2 Then Ys = Ys / 2
                For Each ent As Entity In getHole(jianju, Cha_width, Ys, Hcount, showStart, swapStart1, swapStart2, 2)
                    result.Add(ent)
                Next
            Else
                swapStart1 = New Point3d(ST.X, ST.Y, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y, 0)
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If


            If RFv > 0 Then
                '首边
                showStart = New Point3d(ST.X + Kong_BJ, ST.Y + Vwidth, 0)
                swapStart1 = New Point3d(ST.X, ST.Y + Vwidth, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0)
                If RFv = 2 Then Yx = Yx / 2
                For Each ent As Entity In getHole(jianju, Cha_width, Yx, Hcount, showStart, swapStart1, swapStart2, 1)
                    result.Add(ent)
                Next
            Else
                swapStart1 = New Point3d(ST.X, ST.Y + Vwidth, 0)
                swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0)
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If
            ' 边
            swapStart1 = New Point3d(ST.X, ST.Y, 0)
            swapStart2 = New Point3d(ST.X, ST.Y + Vwidth, 0)

            Dim slPolTwo As New List(Of Polyline)
            Dim layPs As New Point3dCollection
            ' With Nob False the back slots go straight onto the left edge through getHole, and
            ' the back panel gets a column of TcountY closed holes that match them.
            If Nob = False Then
                Dim TcountY As Double = Math.Floor(Vwidth / (back_Spacing + Cha_width)) + 1
                Dim HXspac As Double = (Vwidth - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2 '槽到边距
                If HXspac < 0 Then
                    TcountY = TcountY - 1
                    HXspac = (Vwidth - (TcountY * Cha_width + back_Spacing * (TcountY - 1))) / 2
                End If
                showStart = New Point3d(ST.X, ST.Y + HXspac, 0)
                For Each ent1 As Entity In getHole(back_Spacing, back_tss, Cha_width, TcountY, showStart, swapStart1, swapStart2, 3)
                    result.Add(ent1)
                Next

                ' Hole-column origin: X is the panel origin plus L and the strip's X offset from
                ' the inner frame, less J_J/2. Y adds D, the slot margin HXspac and the strip's Y
                ' offset, less K_K/2. Gaps of back_Spacing - K_K keep the widened holes on the
                ' slot pitch.
                Dim Wh As Double = BACKBOST.X + poly1.GeometricExtents.MinPoint.X - poly.GeometricExtents.MinPoint.X - J_J / 2 + L
                Dim Hh As Double = BACKBOST.Y + HXspac + D - K_K / 2
                Dim jhh As Double = poly1.GeometricExtents.MaxPoint.X - poly1.GeometricExtents.MinPoint.X
                showStart = New Point3d(Wh, Hh + (poly1.GeometricExtents.MinPoint.Y - poly.GeometricExtents.MinPoint.Y), 0)
                For Each pon As Polyline In hole(back_Spacing - K_K, jhh + J_J, Buk_w, TcountY, showStart, 4)
                    pon.Closed = True
                    result.Add(pon)
                Next
            Else
                Dim tline As New Line(swapStart1, swapStart2)
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
            End If

            For Each ent1 As Polyline In PolyT

                layPs.Clear()
                poly1.IntersectWith(ent1, Intersect.OnBothOperands, layPs, IntPtr.Zero, IntPtr.Zero)
                ' A crossing wide strip gives a notch V_width - T_width/2 + HK_HK wide, on the
                ' left of the right edge (direction 3), as high as that strip plus HK and lowered
                ' by HK/2.
                If layPs.Count = 4 Then
                    Dim Wh As Double = V_width - T_width / 2
                    Dim Hh As Double = ent1.GeometricExtents.MaxPoint.Y - ent1.GeometricExtents.MinPoint.Y
                    showStart = New Point3d(ST.X + backTckWidth, ST.Y + (ent1.GeometricExtents.MinPoint.Y - poly1.GeometricExtents.MinPoint.Y) - HK / 2, 0)
                    For Each ent2 As Polyline In hole(-back_Spacing, Wh + HK_HK, Hh + HK, 1, showStart, 3)
                        slPolTwo.Add(ent2)
                    Next
                    Continue For
                End If
            Next
            ' Sorted so the right edge is drawn bottom to top around the notches.
            slPolTwo.Sort(Function(x, y) x.GetPoint3dAt(0).Y.CompareTo(y.GetPoint3dAt(0).Y))
            swapStart1 = New Point3d(ST.X + backTckWidth, ST.Y, 0)
            swapStart2 = New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0)


            ' 绘制空格
            For Each ent3 As Polyline In slPolTwo
                Dim tline As New Line(swapStart1, ent3.GetPoint3dAt(0))
                tline.ColorIndex = acColor_JG
                tline.Layer = layerName1
                result.Add(tline)
                result.Add(ent3)
                swapStart1 = ent3.GetPoint3dAt(ent3.NumberOfVertices - 1)
            Next

            '最后补一条线
            Dim aLine As New Line(swapStart1, swapStart2)
            aLine.ColorIndex = acColor_JG
            aLine.Layer = layerName1
            result.Add(aLine)


            '边切圆
            Dim allHoLe As New List(Of HOLE)
            For Each poly2 As Polyline In PolyT
                ' Wide strips touching this strip's left or right edge exactly and lying within
                ' its Y range get cut-outs, placed by their Y offset.
                Dim Sw As Boolean = poly2.GeometricExtents.MaxPoint.X = poly1.GeometricExtents.MinPoint.X Or poly2.GeometricExtents.MinPoint.X = poly1.GeometricExtents.MaxPoint.X
                If Sw = True Then
                    If poly2.GeometricExtents.MinPoint.Y >= poly1.GeometricExtents.MinPoint.Y And poly2.GeometricExtents.MaxPoint.Y <= poly1.GeometricExtents.MaxPoint.Y Then
                        Dim ew As Double = poly2.GeometricExtents.MaxPoint.Y - poly2.GeometricExtents.MinPoint.Y
                        showStart = New Point3d(ST.X + backTckWidth - Kong_BJ + K_K / 2, ST.Y + (poly2.GeometricExtents.MinPoint.Y - poly1.GeometricExtents.MinPoint.Y) - J_J / 2, 0)
                        allHoLe.Add(New HOLE(showStart, ew))
                    End If
                End If
            Next


            For num As Integer = allHoLe.Count - 1 To 0 Step -1
                If num < 0 Then
                    Exit For
                End If
                Dim Owith As HOLE = allHoLe(num)
                For n As Integer = num - 1 To 0 Step -1
                    If n < 0 Then
                        Exit For
                    End If
                    Dim nWith As HOLE = allHoLe(n)
                    If Owith.loc.Y = nWith.loc.Y And Owith.houdu = nWith.houdu Then
                        allHoLe.Remove(allHoLe(num))
                        Exit For
                    End If
                Next
            Next
            For Each hb As HOLE In allHoLe
                For Each rfd As Polyline In hole(-jianju + K_K, -Buk_w, hb.houdu + J_J, Hcount, hb.loc, 1)
                    rfd.Closed = True
                    result.Add(rfd)
                Next
            Next

            ' The right edge is also added as a single line when no crossing notch was found.
            If slPolTwo.Count = 0 Then
                Dim bLine As New Line(New Point3d(ST.X + backTckWidth, ST.Y, 0), New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0))

                bLine.ColorIndex = acColor_JG
                bLine.Layer = layerName1
                result.Add(bLine)
            End If

            '第一个上边缺月牙标注
            Dim TckDim1 As RotatedDimension = GETdim(New Point3d(ST.X, ST.Y + Vwidth, 0), New Point3d(ST.X + backTckWidth, ST.Y + Vwidth, 0), 1)
            result.Add(TckDim1)

            '边板的标注
            Dim TckDim2 As RotatedDimension = GETdim(New Point3d(ST.X, ST.Y, 0), New Point3d(ST.X, ST.Y + Vwidth, 0), 2)

            result.Add(TckDim2)

            '初始点向右偏移  
            ST = New Point3d(ST.X + backTckWidth * 2, ST.Y, 0)
        Next

        Return result  '返回所有的实体集合
    End Function
    ''' <summary>
    ''' 获取画孔返回给直线
    ''' </summary>
    ''' <param name="jianju">间距</param>
    ''' <param name="holeW">大小</param>
    ''' <param name="U">上宽度</param>
    ''' <param name="count">个数</param>
    ''' <param name="hodeSTpt">孔开始点</param>
    ''' <param name="lineST">实物开始点</param>
    ''' <param name="lineEN">实物结束点</param>
    ''' <returns></returns>
    Private Function getHole(jianju As Double, holeW As Double, U As Double, count As Integer, hodeSTpt As Point3d, lineST As Point3d, lineEN As Point3d, dir As Integer) As List(Of Entity)
        'dir : 1 从上向下 2从下向上
        Dim result As New List(Of Entity)
        For Each pln As Polyline In hole(jianju, holeW, U, count, hodeSTpt, dir)
            Dim tline As New Line(lineST, pln.GetPoint3dAt(0))
            tline.ColorIndex = acColor_JG
            tline.Layer = layerName1
            result.Add(tline)
            result.Add(pln)
            ' lineST is ByVal, so advancing it changes only the local copy.
            lineST = pln.GetPoint3dAt(pln.NumberOfVertices - 1)
        Next
        Dim sLine As New Line(lineST, lineEN)
        sLine.ColorIndex = acColor_JG
        sLine.Layer = layerName1
        result.Add(sLine)
        Return result
    End Function
    ''' <summary>
    ''' 孔
    ''' </summary>
    ''' <param name="spacing">间距</param>
    ''' <param name="W">孔宽度</param>
    ''' <param name="H">孔高度</param>
    ''' <param name="count">个数</param>
    ''' <param name="startpt">起点坐标</param>
    ''' <param name="direction">方向标识</param>
    ''' <returns></returns>
    Private Function hole(ByVal spacing As Double, ByVal W As Double, ByVal H As Double, ByVal count As Integer, ByVal startpt As Point3d, ByVal direction As Integer) As List(Of Polyline)
        Dim result As New List(Of Polyline) '初始化一个用于绘制所有的实体集合
        Dim hW As Double = W
        Dim hH As Double = H
        If direction = 2 Then hH = -H
        If direction = 3 Then hW = -W
        ' A count of 0 or less yields an empty list; a direction outside 1-4 adds polylines with
        ' no vertices.
        For ent1 As Integer = 0 To count - 1 Step 1
            Dim polyline As New Polyline
            If direction = 1 Or direction = 2 Then
                polyline.AddVertexAt(0, New Point2d(startpt.X, startpt.Y), 0, 0, 0)
                polyline.AddVertexAt(1, New Point2d(startpt.X, startpt.Y + hH), 0, 0, 0)
                polyline.AddVertexAt(2, New Point2d(startpt.X + hW, startpt.Y + hH), 0, 0, 0)
                polyline.AddVertexAt(3, New Point2d(startpt.X + hW, startpt.Y), 0, 0, 0)
                ' The next start skips this rectangle's width and the gap; a negative W or spacing
                ' walks the row leftward.
                startpt = New Point3d(startpt.X + hW + spacing, startpt.Y, 0)
            End If
            If direction = 3 Or direction = 4 Then
                polyline.AddVertexAt(0, New Point2d(startpt.X, startpt.Y), 0, 0, 0)
                polyline.AddVertexAt(1, New Point2d(startpt.X + hW, startpt.Y), 0, 0, 0)
                polyline.AddVertexAt(2, New Point2d(startpt.X + hW, startpt.Y + hH), 0, 0, 0)
                polyline.AddVertexAt(3, New Point2d(startpt.X, startpt.Y + hH), 0, 0, 0)
                ' The next start moves up by the height plus the gap.
                startpt = New Point3d(startpt.X, startpt.Y + hH + spacing, 0)
            End If
            polyline.ColorIndex = acColor_JG
            polyline.Layer = layerName1
            result.Add(polyline)
        Next

        Return result '返回所有的实体集合

    End Function

    Private Function GETdim(ptStart As Point3d, ptEnd As Point3d, tyb As Integer) As RotatedDimension

        Dim rotDim As New RotatedDimension
        If tyb = 1 Then
            ' Example: points (0,400) and (100,400) put the text and dimension line at (50,460).
            Dim p As Point3d = New Point3d(ptStart.X + (ptEnd.X - ptStart.X) / 2, ptStart.Y + 60, 0) ' 标注文字的位置

            rotDim.XLine1Point = ptStart
            rotDim.TextPosition = p
            rotDim.XLine2Point = ptEnd
            rotDim.DimLinePoint = p

            '标注参数
            rotDim.Dimtxt = 30  '标注文字高度
            rotDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
            rotDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
            rotDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)
            rotDim.Dimexe = 20  ' 延伸线超出尺寸线距离(20 为延伸线长度)
            rotDim.Dimexo = 50 ' 延伸线相对起始点偏移量


        End If


        If tyb = 2 Then
            ' Example: points (0,0) and (0,400) put the text and dimension line at (-90,200).
            Dim p2 As Point3d = New Point3d(ptStart.X - 90, ptStart.Y + (ptEnd.Y - ptStart.Y) / 2, 0)


            rotDim.XLine1Point = ptStart
            rotDim.TextPosition = p2
            rotDim.XLine2Point = ptEnd
            rotDim.DimLinePoint = p2


            rotDim.Rotation = Math.PI / 2  ' 标注线旋转角度
            '标注参数
            rotDim.Dimtxt = 30  '标注文字高度
            rotDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
            rotDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
            rotDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)
            rotDim.Dimexe = 20  ' 延伸线超出尺寸线距离(20 为延伸线长度)
            rotDim.Dimexo = 50 ' 延伸线相对起始点偏移量
        End If
        Return rotDim
    End Function


End Class
