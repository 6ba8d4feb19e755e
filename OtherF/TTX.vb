' Defines AutoCAD commands that place preset multi-line text, build and read back a width/height
' table, and fill a picked rectangle with an evenly centred grid of circles, plus a drag jig that
' previews chained dimensions. Each command reads its input from the active document's editor and
' returns early when a prompt is not OK. New entities are added inside one transaction that is
' committed at the end. HDEX writes a header in row 0 and leaves columns 1 and 2 for widths and
' heights, which is the layout GEX parses into WandH objects.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
''' <summary>
''' Holds no fields; every command fetches the active document itself, so the commands do not depend
''' on each other or on call order.
''' </summary>
Public Class TTX

    <CommandMethod("TTX")>
    Public Sub GText()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' 定义多行文本内容
        Dim contentLines As List(Of String) = New List(Of String) From {
                "L=1000       ",
                "左切=45,45      ",
                "刨余=0.5      ",
                "K=0.33        ",
                "数量=1       "
            }

        If contentLines.Count > 1 Then
            Dim ppo As New PromptPointOptions("请选择放置位置: ")
            Dim ppr As PromptPointResult = ed.GetPoint(ppo)
            If ppr.Status <> PromptStatus.OK Then Return

            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' This first MText is never appended to a database; it is built at the origin only
                ' so its geometric extents can be measured, and it is disposed at End Using.
                Dim newMText As New MText()
                Using newMText
                    newMText.SetDatabaseDefaults()
                    Dim str As String = String.Join(vbNewLine, contentLines)
                    newMText.Contents = str
                    newMText.TextHeight = 10
                    newMText.Location = New Point3d(0, 0, 0)

                    ' 获取实体的几何范围
                    Dim extents As Extents3d = newMText.GeometricExtents
                    Dim min As Point3d = extents.MinPoint
                    Dim max As Point3d = extents.MaxPoint
                    Dim width As Double = max.X - min.X
                    Dim height As Double = max.Y - min.Y


                    ' GetPoint returns the point in UCS coordinates, and its X and Y are used
                    ' unchanged for the placed text, with Z set to 0.
                    Dim offsetX As Double = ppr.Value.X
                    Dim offsetY As Double = ppr.Value.Y


                    Dim acBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    ' The text always goes into model space, even when a layout is current, unlike
                    ' HDEX and HDCI, which use the current space.
                    Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' This second MText has the same contents and height but sits at the picked
                    ' point, and it is the one added to the drawing.
                    Using multiLineText As New MText()
                        multiLineText.SetDatabaseDefaults()
                        multiLineText.Contents = str
                        multiLineText.TextHeight = 10
                        multiLineText.Location = New Point3d(offsetX, offsetY, 0)
                        ' 将多行文本添加到图形数据库
                        acBlkTblRec.AppendEntity(multiLineText)
                        ' Registering the entity with the transaction is what lets the Commit
                        ' below make it part of the drawing.
                        tr.AddNewlyCreatedDBObject(multiLineText, True)
                    End Using
                End Using
                tr.Commit()

            End Using
        End If

    End Sub

    <CommandMethod("TTAX")>
    Public Sub GAText()
        ' AutoCAD 单行文字布局连写创建，支持自定义位置
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' 输入“\P”换行，属于段落文字代码，需要新建一段Mtext'
        ' SHX文件下的Simplex字体不支持中文，需要使用TTF字体，这时可以加入格式控制代码“\fSimSun|c134|p2;”
        Dim ppo As New PromptPointOptions("请选择放置位置: ")
        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then Return
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim textEntity As New MText()
            textEntity.Location = ppr.Value
            ' Each \P starts a new paragraph and each {...} group limits its codes to that line:
            ' \H4x makes the first and last lines four times the base height, \H0.8x scales the
            ' middle lines to 0.8, and \fSimSun switches those groups to a TrueType font so the
            ' Chinese labels can display.
            textEntity.Contents = "{\H4x;L=2000  }\P{\fSimSun|b0|i0|c134|p2;\H0.8x;左切=90,90   }\P{\fSimSun|b0|i0|c134|p2;\H0.8x;刨余=0.5   }\P{\H0.8x;K=0.33   }\P{\fSimSun|b0|i0|c134|p2;\H4x;数量=1   }"
            ' Defaults for layer, colour and similar properties come from the database; the next
            ' line then sets the drawing's current text style for runs without a font code.
            textEntity.SetDatabaseDefaults()
            textEntity.TextStyleId = db.Textstyle
            acBlkTblRec.AppendEntity(textEntity)
            tr.AddNewlyCreatedDBObject(textEntity, True)


            tr.Commit()
        End Using
    End Sub

    ' AutoCAD 创建空白表，再通过命令选择表格交互编辑
    <CommandMethod("HDEX")>
    Public Sub InsertTable()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor
        ' The number entered here sets the count of data rows; the column count is fixed at three
        ' further down.
        Dim pob As New PromptDoubleOptions("请输入表格需要的列数: ")
        ' Zero and negative entries are refused, so the table always has at least one data row
        ' below its header.
        pob.AllowNegative = False
        pob.AllowZero = False
        Dim rowRes As PromptDoubleResult = ed.GetDouble(pob)
        If rowRes.Status <> PromptStatus.OK Then Return
        ' ToString produces text, and + 1 with loose typing converts it back to a number before
        ' adding, so entering 3 gives row = 4, one header row plus three data rows; a fractional
        ' entry is rounded when stored in the Integer.
        Dim row As Integer = rowRes.Value.ToString + 1 '多加一行没内容的顶部空白区域
        Dim ppo As New PromptPointOptions("请选择放置位置: ")
        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then Return
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bltr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

            Dim table As New Table
            ' With 3 entered, this makes a 4 x 3 grid, each column 20 units wide.
            table.SetSize(row, 3)
            table.SetColumnWidth(0, 20)
            table.SetColumnWidth(1, 20)
            table.SetColumnWidth(2, 20)
            ' Only the header row height is set; data rows keep the table's default height.
            table.SetRowHeight(0, 5)
            table.Position = ppr.Value

            Dim cnt As Integer
            ' Each data row gets bottom-centre alignment in all three cells and its 1-based number
            ' in column 0, leaving the width and height cells empty to be filled in by hand.
            For cnt = 1 To row - 1
                table.SetAlignment(cnt, 0, CellAlignment.BottomCenter)
                table.SetAlignment(cnt, 1, CellAlignment.BottomCenter)
                table.SetAlignment(cnt, 2, CellAlignment.BottomCenter)
                table.SetTextString(cnt, 0, cnt)
            Next cnt
            ' The header labels do not parse as numbers, so GEX skips this row when reading.
            table.SetTextString(0, 0, "编号" & " ")
            table.SetTextString(0, 1, "宽" & " ")
            table.SetTextString(0, 2, "高" & " ")
            bltr.AppendEntity(table)
            tr.AddNewlyCreatedDBObject(table, True)
            tr.Commit()
        End Using
    End Sub

    ' AutoCAD 通过命令选择表格获取所有数据组合成列表对象，作为形成其他几何图形的数据生成依据
    <CommandMethod("GEX")>
    Public Sub ReadTableContent()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim peo As New PromptEntityOptions("请选择一个表格对象: ")
        peo.SetRejectMessage("请选择一个表格对象。")
        ' Passing False also accepts classes derived from Table.
        peo.AddAllowedClass(GetType(Table), False)
        Dim per As PromptEntityResult = ed.GetEntity(peo)

        If per.Status <> PromptStatus.OK Then
            ed.WriteMessage("错误或取消选择。")
            Return
        End If

        Dim tableObjectId As ObjectId = per.ObjectId

        ' 创建一个列表来存储带有W和H属性的class WandH实例
        Dim wandHList As New List(Of WandH)()
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim table As Table = tr.GetObject(tableObjectId, OpenMode.ForRead)

            If table IsNot Nothing Then
                ' 遍历表格的行
                For r As Integer = 0 To table.Rows.Count - 1
                    ' 获取W和H属性的值
                    Dim W As String = table.Cells(r, 1).TextString
                    Dim H As String = table.Cells(r, 2).TextString

                    ' 尝试将值转换为双精度浮点数
                    Dim wValue As Double, hValue As Double
                    ' A row is kept only when both cells parse, so the header, blank cells or any
                    ' text cell drop the whole row without an error; a row holding 20 and 35
                    ' becomes W = 20, H = 35.
                    If Double.TryParse(W, wValue) AndAlso Double.TryParse(H, hValue) Then
                        ' 创建一个WandH实例并添加到列表
                        wandHList.Add(New WandH(CStr(wValue), hValue))
                    End If
                Next
            End If
            For Each item As WandH In wandHList
                ' CR LF after each pair puts every item on its own command-line line.
                ed.WriteMessage("宽：" & CStr(item.W) & "高：" & CStr(item.H) & Chr(13) & Chr(10))
            Next
            tr.Commit()
        End Using
    End Sub

    <CommandMethod("HDCI")>
    Public Sub HDCI()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' The leading line feed starts the prompt on a fresh command-line line.
        Dim firstPoint As PromptPointOptions = New PromptPointOptions(ControlChars.Lf & "指定第一个角点: ")
        Dim firstPointResult As PromptPointResult = ed.GetPoint(firstPoint)

        If firstPointResult.Status = PromptStatus.OK Then
            Dim pt1 As Point3d = firstPointResult.Value
            ' GetCorner shows a rubber-band rectangle anchored at the first point.
            Dim promptCornerOptions As PromptCornerOptions = New PromptCornerOptions(ControlChars.Lf & "指定对角点: ", pt1)
            Dim secondPointResult As PromptPointResult = ed.GetCorner(promptCornerOptions)

            If secondPointResult.Status = PromptStatus.OK Then
                Dim pt2 As Point3d = secondPointResult.Value
                ' Taking per-axis minimum and maximum makes the result independent of which corner
                ' was picked first.
                Dim leftbot As Point3d = New Point3d(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.Z, pt2.Z))
                Dim rightup As Point3d = New Point3d(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y), Math.Max(pt1.Z, pt2.Z))

                Dim JpRadius As PromptDoubleOptions = New PromptDoubleOptions("请输入圆半径: ")
                JpRadius.AllowNegative = False
                Dim JpStep As PromptDoubleOptions = New PromptDoubleOptions("请输入间距: ")
                JpStep.AllowNegative = False
                Dim radiusRes As PromptDoubleResult = ed.GetDouble(JpRadius)
                If radiusRes.Status <> PromptStatus.OK Then Return
                Dim stepRes As PromptDoubleResult = ed.GetDouble(JpStep)
                If stepRes.Status <> PromptStatus.OK Then Return
                ' The value passes through ToString and is converted back to Double on assignment.
                Dim Radius As Double = radiusRes.Value.ToString '半径
                Dim Step1 As Double = stepRes.Value.ToString '间距
                Dim rightupy As Double = rightup.Y - leftbot.Y
                Dim rightupx As Double = rightup.X - leftbot.X
                ' sx and sy count how many whole steps fit across the box and become the circles
                ' per row and the number of rows; a box 100 wide with step 30 gives sx = 3.
                Dim sy As Integer = Math.Floor(rightupy / Step1)
                Dim sx As Integer = Math.Floor(rightupx / Step1)
                ' The margin centres the grid: the first and last centres are (sx - 1) * step
                ' apart and the leftover is split equally, so width 100 and step 30 give (100 -
                ' 60) / 2 = 20, placing centres at 20, 50 and 80 from the left edge.
                Dim Lpx As Double = (rightupx - (sx - 1) * Step1) / 2
                Dim Lpy As Double = (rightupy - (sy - 1) * Step1) / 2

                ' CrsPoint tracks the centre X inside a row, while CreatePoint holds the start of
                ' the current row.
                Dim CrsPoint As Point3d = New Point3d(leftbot.X + Lpx, leftbot.Y, 0)
                Dim CreatePoint As Point3d = New Point3d(leftbot.X + Lpx, leftbot.Y + Lpy, 0)


                Using tr = db.TransactionManager.StartTransaction()
                    Dim blktr As BlockTableRecord = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite)

                    For y = 0 To sy - 1 Step 1

                        For x = 0 To sx - 1 Step 1

                            ' X comes from CrsPoint and Y from CreatePoint; Z is 0, so circles lie
                            ' flat in the XY plane whatever Z was picked.
                            Dim cir1 = New Circle(New Point3d(CrsPoint.X, CreatePoint.Y, 0), Vector3d.ZAxis, Radius)
                            blktr.AppendEntity(cir1)
                            tr.AddNewlyCreatedDBObject(cir1, True)
                            CrsPoint = New Point3d(CrsPoint.X + Step1, CrsPoint.Y, 0)

                        Next
                        ' After each row the start moves up by one step and CrsPoint resets to the
                        ' row's left start.
                        CreatePoint = New Point3d(CreatePoint.X, CreatePoint.Y + Step1, 0)
                        CrsPoint = CreatePoint

                    Next

                    tr.Commit()

                End Using
            End If
        End If
    End Sub


End Class

''' <summary>
''' Holds one numeric width/height pair parsed from a table row by GEX.
''' </summary>
Class WandH
    ' W 属性
    Private _W As Double
    Public Property W As Double
        Get
            Return _W
        End Get
        Set(ByVal value As Double)
            _W = value
        End Set
    End Property

    ' H 属性
    Private _H As Double
    Public Property H As Double
        Get
            Return _H
        End Get
        Set(ByVal value As Double)
            _H = value
        End Set
    End Property

    ''' <summary>
    ''' W arrives as text and is converted with CDbl, so it must be a numeric string in the current
    ''' culture; H is stored as given.
    ''' </summary>
    Sub New(ByVal W As String, ByVal H As Double)
        _W = CDbl(W)
        _H = H
    End Sub

End Class
''' <summary>
''' Drags a preview of chained dimensions between consecutive lines, in the order the caller listed
''' them; after the drag, Dimensions holds the entities from the last redraw, which the jig itself
''' does not add to any database.
''' </summary>
Public Class Jig
    Inherits DrawJig
    Private _verticalLines As List(Of Line)
    Private _horizontalLines As List(Of Line)
    ''' <summary>
    ''' Starts at the origin until the first sample arrives.
    ''' </summary>
    Private _currentPoint As Point3d
    Public Dimensions As List(Of RotatedDimension)
    Private _textHeight As Double
    Private spacing As Double

    Public Sub New(verticalLines As List(Of Line), horizontalLines As List(Of Line))
        _verticalLines = verticalLines
        _horizontalLines = horizontalLines
        Dimensions = New List(Of RotatedDimension)()
    End Sub

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed As Editor = doc.Editor
        Dim vtr As ViewTableRecord = ed.GetCurrentView

        ' 获取当前视图中的图形尺寸
        Dim viewportWidth As Double = vtr.Width
        Dim viewportHeight As Double = vtr.Height

        ' 计算文本高度和间距
        _textHeight = viewportWidth * 20 / 5000
        spacing = viewportWidth * 80 / 5000
        Dim pointResult As PromptPointResult = prompts.AcquirePoint("移动以调整标注位置: ")

        If pointResult.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If

        Dim newPoint As Point3d = pointResult.Value

        ' NoChange when the cursor has not moved lets AutoCAD skip a redraw; OK triggers WorldDraw
        ' with the new point.
        If newPoint.Equals(_currentPoint) Then
            Return SamplerStatus.NoChange
        Else
            _currentPoint = newPoint
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        ' Clearing first keeps the list limited to the dimensions drawn in this frame.
        Dimensions.Clear()
        '绘制竖直的标注
        If _verticalLines.Count >= 2 Then
            DrawVerticalDimensions(draw)
        End If

        '绘制水平的标注
        If _horizontalLines.Count >= 2 Then
            DrawHorizontalDimensions(draw)
        End If

        Return True
    End Function

    Private Sub DrawVerticalDimensions(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
        Dim offset As Point3d = _currentPoint

        ' Each line is paired with the next, so n lines give n - 1 dimensions.
        For i As Integer = 0 To _verticalLines.Count - 2 Step 1
            ' Only the start points' X values are used, projected onto the cursor's Y, so the
            ' default rotation of 0 measures the horizontal gap between the two lines.
            Dim p1 As Point3d = New Point3d(_verticalLines(i).StartPoint.X, offset.Y, 0.0)
            Dim p2 As Point3d = New Point3d(_verticalLines(i + 1).StartPoint.X, offset.Y, 0.0)
            Dim dimPoint As Point3d = New Point3d(offset.X, offset.Y, 0.0)
            Dim [dim] As RotatedDimension = New RotatedDimension()
            [dim].XLine1Point = p1
            [dim].XLine2Point = p2
            [dim].TextPosition = dimPoint
            ' The current dimension style is applied first and then overridden per dimension by
            ' the settings below.
            [dim].DimensionStyle = Application.DocumentManager.MdiActiveDocument.Database.Dimstyle
            [dim].Dimtxt = _textHeight
            [dim].Dimscale = 1.0
            ' Arrow size is two thirds of the text height, about 13.3 for text height 20.
            [dim].Dimasz = [dim].Dimtxt / 1.5
            ' With Dimtmove 0 the dimension line moves with the text, so the text position sets
            ' where the line is drawn.
            [dim].Dimtmove = 0
            Me.Dimensions.Add([dim])
            draw.Geometry.Draw([dim])
            ' Each next dimension sits one spacing lower, stacking the chain below the cursor.
            offset = New Point3d(offset.X, offset.Y - spacing, 0.0)
        Next
    End Sub

    Private Sub DrawHorizontalDimensions(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw)
        Dim offset As Point3d = _currentPoint

        For i As Integer = 0 To _horizontalLines.Count - 2
            ' Y values come from the horizontal lines' start points, projected onto the cursor's
            ' X.
            Dim p1 As Point3d = New Point3d(offset.X, _horizontalLines(i).StartPoint.Y, 0.0)
            Dim p2 As Point3d = New Point3d(offset.X, _horizontalLines(i + 1).StartPoint.Y, 0.0)
            Dim dimPoint As Point3d = New Point3d(offset.X, offset.Y, 0.0)
            Dim [dim] As RotatedDimension = New RotatedDimension()
            [dim].XLine1Point = p1
            [dim].XLine2Point = p2
            [dim].TextPosition = dimPoint
            [dim].DimensionStyle = Application.DocumentManager.MdiActiveDocument.Database.Dimstyle
            ' A rotation of π/2 makes the dimension measure the vertical distance.
            [dim].Rotation = Math.PI / 2.0
            [dim].Dimtxt = _textHeight
            [dim].Dimscale = 1.0
            [dim].Dimasz = [dim].Dimtxt / 1.5
            [dim].Dimtmove = 0
            Me.Dimensions.Add([dim])
            draw.Geometry.Draw([dim])
            ' Each next dimension sits 1.5 spacings to the right, 120 units when spacing is 80.
            offset = New Point3d(offset.X + spacing * 1.5, offset.Y, 0.0)
        Next
    End Sub


End Class
