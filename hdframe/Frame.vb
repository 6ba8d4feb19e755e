' Builds and saves a drawing-frame template. fr draws color-199 marker rectangles with centered
' MText labels. HDFM takes a selection and treats color-199 polylines and MText as field markers
' and everything else as frame geometry. It rebuilds the "Frame" block from that geometry, writes
' it to Frame.dwg beside the assembly, and records each marker's name, size and offset from the
' frame center in Frame.xml. CreateBlockFromSelection is a simpler path: it takes the center of a
' color-5 closed four-vertex polyline as the base point and saves the whole selection to the same
' Frame.dwg. HDFM calls GETENTbox, then GEtlistframeE, then CreateXMLFile, which uses GETtext for
' element names.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports dalbeno
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.Internal
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput.PromptPointOptions
Imports obmelia.PrileNor
Imports Autodesk.AutoCAD.Runtime.Exception


Public Class Frame
    ''' <summary>
    ''' Folder of the loaded assembly, set when a Frame is constructed; CreateXMLFile writes
    ''' Frame.xml here, the same folder the two save commands compute locally for Frame.dwg.
    ''' </summary>
    Public dllDirectory As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

#If False Then ' HDframe is registered once, by CalbeTor (CalbeTor/frame.vb)
    <CommandMethod("HDframe")>
#End If
    Public Sub fr(ByVal txt As String, ByVal Texthight As Double)
        ' Asks for a center point, then draws a closed rectangle and a middle-centered MText
        ' holding txt into model space, both color 199; that color is what HDFM later uses to
        ' separate these markers from frame geometry, and wrapping the label in # lets
        ' GEtlistframeE extract its name.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' Locking the document lets the writes below succeed when fr runs outside a command that
        ' already holds the lock.
        Using doc.LockDocument
            '------设置文字注释内容------

            '======文本框绘制========
            ' 获取用户指定的文本位置
            Dim pPtRes As Autodesk.AutoCAD.EditorInput.PromptPointResult

            Dim pPtOpts As New PromptPointOptions("请选择放置位置: ")

            pPtRes = ed.GetPoint(pPtOpts)

            ' Cancel or invalid input ends the method before any transaction is started, so
            ' nothing is drawn.
            If pPtRes.Status <> PromptStatus.OK Then Return
            Dim ptPosition As Point3d = pPtRes.Value

            ' 计算矩形边界
            Dim rectWidth As Double
            Dim rectHeight As Double


            ' 计算文本的宽度和高度
            ' 计算文本的宽度
            Dim width As Double
            '拿到文字长度
            Dim lnum As Integer = txt.Length


            ' 如果文本为特定值，则特殊处理
            If txt = "#展开图#" Or txt = "#折弯示意图#" Then
                ' The two picture placeholders get a square box 20 text heights on a side, e.g.
                ' height 2.5 gives 50 by 50.
                rectWidth = Texthight * 20
                rectHeight = Texthight * 20
            Else
                ' Width is two text heights per character and height is two text heights, e.g.
                ' "#材质#" (4 characters) at height 2.5 gives 20 by 5; the box is centered on the
                ' picked point.
                rectWidth = lnum * 2 * Texthight '字总长度+是边框距离的该比例，这样就字就不会挨到边框
                rectHeight = Texthight * 2
            End If

            ' 创建矩形
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                Dim pline As New Polyline()
                ' Vertices run lower-left, upper-left, upper-right, lower-right with zero bulge
                ' and width, so setting Closed yields four straight sides around ptPosition.
                pline.AddVertexAt(0, New Point2d(ptPosition.X - rectWidth / 2, ptPosition.Y - rectHeight / 2), 0, 0, 0)
                pline.AddVertexAt(1, New Point2d(ptPosition.X - rectWidth / 2, ptPosition.Y + rectHeight / 2), 0, 0, 0)
                pline.AddVertexAt(2, New Point2d(ptPosition.X + rectWidth / 2, ptPosition.Y + rectHeight / 2), 0, 0, 0)
                pline.AddVertexAt(3, New Point2d(ptPosition.X + rectWidth / 2, ptPosition.Y - rectHeight / 2), 0, 0, 0)
                pline.ColorIndex = 199
                pline.Closed = True
                btr.AppendEntity(pline)
                tr.AddNewlyCreatedDBObject(pline, True)

                ' 创建MText对象
                Dim mtext As New MText()
                ' MiddleCenter attachment makes Location the text's center, so the label's
                ' Location sits at the box center, which is the point GEtlistframeE tests when
                ' pairing text with box.
                mtext.Location = ptPosition
                mtext.TextHeight = Texthight
                mtext.Contents = txt
                mtext.Attachment = AttachmentPoint.MiddleCenter  ' 设置为中心对齐
                mtext.ColorIndex = 199
                btr.AppendEntity(mtext)
                tr.AddNewlyCreatedDBObject(mtext, True)

                ' Both entities are kept only if this commit is reached; an exception before it
                ' disposes the transaction and discards them.
                tr.Commit()
            End Using
        End Using
    End Sub

    ' 创建了模板块，前提是有视图窗口，如果没有请手动创建。
    <CommandMethod("CreateBlockFromSelection")>
    Public Sub CreateBlockFromSelection()
        ' Saves the whole selection as the frame template, using the extents center of the first
        ' closed, four-vertex, color-5 polyline as the base point; unlike HDFM it excludes nothing
        ' and writes no XML.
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim dllDirector = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Try
            ' 提示用户选择对象
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & "请选择图框对象: "
            Dim res As PromptSelectionResult = ed.GetSelection(pso)
            If res.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & "未选择图框对象。" & vbLf)
                Exit Sub
            End If

            ' 初始化点和标志
            Dim basePoint As New Point3d(0, 0, 0) ' 存储中心点坐标
            Dim found As Boolean = False


            ' 开始事务处理
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' 遍历所有选定的对象
                For Each id As ObjectId In res.Value.GetObjectIds()
                    ' 获取对象
                    Dim obj As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)


                    ' 检查对象是否为 Polyline 且具有特定属性
                    If TypeOf obj Is Polyline Then
                        Dim polyline As Polyline = CType(obj, Polyline)
                        ' Only the first qualifying polyline counts; its extents center becomes
                        ' the base point, e.g. extents (0,0)-(420,297) give (210,148.5,0).
                        If polyline.NumberOfVertices = 4 AndAlso polyline.Closed AndAlso polyline.ColorIndex = 5 Then
                            ' 计算中心点
                            Dim minPoint As Point3d = polyline.GeometricExtents.MinPoint
                            Dim maxPoint As Point3d = polyline.GeometricExtents.MaxPoint
                            basePoint = New Point3d((minPoint.X + maxPoint.X) / 2, (minPoint.Y + maxPoint.Y) / 2, 0)
                            found = True
                            Exit For ' 找到第一个符合条件的对象后退出循环
                        End If
                    End If
                Next

                ' 如果没有找到视图窗口，则不创建块 
                If Not found Then
                    ed.WriteMessage(vbLf & "未找到视图窗口" & vbLf)
                    ' Leaving here disposes the uncommitted transaction, so the drawing and
                    ' Frame.dwg are untouched.
                    Exit Sub
                End If

                '    '块表
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                '    '模型空间
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                '将标题符号作为块的名称（这样好一些）
                Dim bkname As String = "Frame"
                '    '查找标题名称在块表中是否存在
                If bt.Has(bkname) = True Then
                    ' The new record reuses the name "Frame", so any existing definition with that
                    ' name is erased first.
                    CType(tr.GetObject(bt(bkname), OpenMode.ForWrite), BlockTableRecord).Erase(True)

                End If

                '    '定义存储块的空白匿名数据块
                Dim btBlock As New BlockTableRecord
                btBlock.Name = bkname
                ' Origin is the base point, so inserting the block places that point at the
                ' insertion point.
                btBlock.Origin = basePoint
                bt.UpgradeOpen()
                '    '使用块表加入块表记录
                bt.Add(btBlock)
                tr.AddNewlyCreatedDBObject(btBlock, True)

                ' 创建对象 ID 集合
                Dim objectIds As New ObjectIdCollection()
                For Each id As ObjectId In res.Value.GetObjectIds()
                    ' Clone gives a copy outside any database; appending it to the block and
                    ' registering it with the transaction gives it the ObjectId collected for
                    ' Wblock, while the selected originals stay in model space.
                    Dim clonedEnt As Entity = CType(tr.GetObject(id, OpenMode.ForWrite).Clone(), Entity)
                    btBlock.AppendEntity(clonedEnt)
                    tr.AddNewlyCreatedDBObject(clonedEnt, True)
                    objectIds.Add(clonedEnt.ObjectId)
                Next

                ' 保存新块到 DWG 文件
                Dim blockFilePath = Path.Combine(dllDirector, "Frame" & ".dwg")
                ' The old Frame.dwg is removed before the new one is written.
                If File.Exists(blockFilePath) Then
                    File.Delete(blockFilePath) ' 删除现有文件
                End If
                ' Wblock copies the listed entities into a new in-memory database with basePoint
                ' as its base; it is saved in the format the current drawing was last saved in.
                Using blockDb As Database = db.Wblock(objectIds, basePoint)
                    Dim dwgVersion As DwgVersion = db.LastSavedAsVersion
                    blockDb.SaveAs(blockFilePath, dwgVersion) ' 保存为 DWG 文件
                End Using

                ed.WriteMessage(vbLf & "图框模板已保存成功 " & vbLf)

                ' 提交事务
                tr.Commit()
            End Using

        Catch ex As Exception
            ' Any failure is reported with its message; because the Using block is left without
            ' Commit, the block table changes are rolled back.
            ed.WriteMessage(vbLf & "发生错误: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Splits the selection into frame geometry and color-199 markers, saves the geometry as the
    ''' "Frame" block and Frame.dwg centered on its bounding box, then writes the markers to
    ''' Frame.xml; nothing is saved unless a marker named 展开图 exists.
    ''' </summary>
    <CommandMethod("HDFM")>
    Public Sub SeveFrame()
        ' 获取当前文档和数据库
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim dllDirector = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Try
            ' 提示用户选择对象
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & "请选择图框对象: "
            Dim res As PromptSelectionResult = ed.GetSelection(pso)

            If res.Status <> PromptStatus.OK Then
                ed.WriteMessage(vbLf & "未选择图框对象。" & vbLf)
                Exit Sub
            End If

            ' 初始化视图窗口点和原点
            Dim basePoint As New Point3d(0, 0, 0) ' 存储中心点坐标

            '创建列表
            Dim Allids As New List(Of Entity)
            Dim Framepoly As New List(Of Polyline)
            Dim Frametext As New List(Of MText)

            ' 开始事务处理
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' 遍历所有选定的对象
                For Each id As ObjectId In res.Value.GetObjectIds()
                    ' 获取对象
                    Dim obj As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)

                    ' Every entity not of color 199 goes to Allids as frame geometry, while
                    ' color-199 polylines and MText are collected apart; color-199 entities of
                    ' other types are dropped.
                    If obj.ColorIndex <> 199 Then
                        Allids.Add(obj)
                    End If

                    If obj.ColorIndex = 199 And TypeOf obj Is Polyline Then
                        Framepoly.Add(CType(obj, Polyline))
                    End If

                    If obj.ColorIndex = 199 And TypeOf obj Is MText Then
                        Frametext.Add(CType(obj, MText))
                    End If
                Next



                Dim minPoint1 As New Point3d
                Dim maxPoint1 As New Point3d
                ' GETENTbox sets the two points only when some entity has extents; otherwise they
                ' stay at the origin, W and H are 0 and the base point becomes (0,0,0).
                GETENTbox(Allids, minPoint1, maxPoint1)
                Dim W = maxPoint1.X - minPoint1.X
                Dim H = maxPoint1.Y - minPoint1.Y
                ' Base point is the bounding box center, e.g. box (0,0)-(420,297) gives W 420, H
                ' 297 and base (210,148.5,0); the block origin, the Wblock base and the XML
                ' offsets all use it.
                basePoint = New Point3d(minPoint1.X + W / 2, minPoint1.Y + H / 2, 0)


                'Frame列表,定位坐标是多段线中心减去基准点
                Dim allframe = GEtlistframeE(Framepoly, Frametext, basePoint)
                ' 是否有展开图
                Dim isopen As Boolean = False
                ' A marker named 展开图, i.e. MText "#展开图#" inside a color-199 box, is required;
                ' without it the method exits before touching the block table and the transaction
                ' is discarded.
                For Each framee As FrameE In allframe

                    If framee.Name = "展开图" Then
                        isopen = True
                    End If
                Next
                If isopen = False Then
                    ed.WriteMessage("载入失败，请定义展开图位置")
                    Exit Sub
                End If


                '    '块表
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

                '    '模型空间
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                '   将标题符号作为块的名称（这样好一些）
                Dim bkname As String = "Frame"
                '    '查找标题名称在块表中是否存在
                If bt.Has(bkname) = True Then
                    CType(tr.GetObject(bt(bkname), OpenMode.ForWrite), BlockTableRecord).Erase(True)

                End If

                '    '定义存储块的空白匿名数据块
                Dim btBlock As New BlockTableRecord
                btBlock.Name = bkname
                btBlock.Origin = basePoint
                bt.UpgradeOpen()
                '    '使用块表加入块表记录
                bt.Add(btBlock)
                tr.AddNewlyCreatedDBObject(btBlock, True)

                ' 创建对象 ID 集合
                Dim objectIds As New ObjectIdCollection()

                ' Only non-marker entities are cloned into the block, so the color-199 boxes and
                ' labels stay out of Frame.dwg and appear only in the XML.
                For Each id As Entity In Allids
                    Dim clonedEnt As Entity = CType(id.Clone(), Entity)
                    btBlock.AppendEntity(clonedEnt)
                    tr.AddNewlyCreatedDBObject(clonedEnt, True)
                    objectIds.Add(clonedEnt.ObjectId)
                Next

                ' 保存新块到 DWG 文件
                Dim blockFilePath = Path.Combine(dllDirector, "Frame" & ".dwg")
                If File.Exists(blockFilePath) Then
                    File.Delete(blockFilePath) ' 删除现有文件
                End If
                Using blockDb As Database = db.Wblock(objectIds, basePoint)
                    ' This path writes the AC1021 format regardless of the drawing's own version.
                    blockDb.SaveAs(blockFilePath, DwgVersion.AC1021) ' 保存为 DWG 文件
                End Using

                ed.WriteMessage(vbLf & "图框模板已保存成功 " & vbLf)

                ' 提交事务
                tr.Commit()

                ' The 展开图 check guarantees at least one entry here, so the XML is written after
                ' the commit; an exception inside CreateXMLFile reaches the catch below after the
                ' block is already committed.
                If allframe.Count > 0 Then
                    CreateXMLFile(allframe, W, H)
                End If

            End Using

        Catch ex As Exception
            ' Every failure shows the same hint to save the drawing first, without the exception
            ' text.
            ed.WriteMessage(
                vbLf & "发生错误: " & vbCrLf & "请尝试保存文件之后再导入图框" & vbCrLf)
        End Try

    End Sub

    ''' <summary>
    ''' For each marker polyline, pairs it with the first color-199 MText whose location lies inside
    ''' it and returns a FrameE with the name, the full text, the box size and the box center
    ''' relative to the frame base point; boxes with no text inside produce no entry.
    ''' </summary>
    Public Function GEtlistframeE(Framepoly As List(Of Polyline), Frametext As List(Of MText), bBPoint As Point3d) As List(Of FrameE)
        Dim listframeE As New List(Of FrameE)

        For Each poly In Framepoly

            Dim Pmin = New Point3d()
            Dim Pmax = New Point3d()

            Call New dalbeno.DalbeNo.HDF().GETbox(poly, Pmin, Pmax)
            ' W and H are Pmin minus Pmax, and the containment test below reads Pmax as the low
            ' bound and Pmin as the high one on each axis.
            Dim W = Pmin.X - Pmax.X
            Dim H = Pmin.Y - Pmax.Y
            ' Center is the midpoint of the two points in either order, e.g. corners (10,20) and
            ' (30,40) give (20,30); with base (210,148.5) the offset Posit is (-190,-118.5).
            Dim Center = New Point3d(Pmax.X + W / 2, Pmax.Y + H / 2, 0)

            ' 定位坐标就是矩形中心减去图框中心
            Dim Posit = New Point3d(Center.X - bBPoint.X, Center.Y - bBPoint.Y, 0)
            ' 遍历所有 MText 对象
            For Each mText As MText In Frametext
                ' 检查 MText 是否在矩形范围内
                If mText.Location.X > Pmax.X And mText.Location.Y > Pmax.Y And mText.Location.X < Pmin.X And mText.Location.Y < Pmin.Y Then
                    ' 要匹配的文本内容

                    Dim mTextContent As String = mText.Contents

                    ' 匹配absstr中第一个和最后一个“#”之间的内容作为名称

                    Dim startIndex As Integer = mTextContent.IndexOf("#"c)
                    Dim lastIndex As Integer = mTextContent.LastIndexOf("#"c)

                    Dim name As String = ""

                    ' Name is the text strictly between the first and last #: "#展开图#" gives 展开图,
                    ' while a single # or none leaves the name empty, which GETtext maps to Other.
                    If startIndex >= 0 AndAlso lastIndex > startIndex Then
                        name = mTextContent.Substring(startIndex + 1, lastIndex - startIndex - 1)
                    End If

                    listframeE.Add(New FrameE(name, mTextContent, New List(Of Entity), W, H, Posit))
                    ' Only the first matching MText counts, so a second label in the same box is
                    ' ignored; the same MText can still match several overlapping boxes.
                    Exit For '找到就不继续遍历
                End If
            Next
        Next

        Return listframeE

    End Function

    '获取一组图元的最大最小框
    Function GETENTbox(ByVal ENTLIST As List(Of Entity), ByRef Pmin As Point3d, ByRef Pmax As Point3d)
        ' Accumulates the union of the entities' geometric extents by starting from the extreme
        ' Double values and taking per-axis minimum and maximum, then returns the corners through
        ' Pmin and Pmax with Z set to 0; entities whose extents throw an AutoCAD exception are
        ' skipped.
        Dim minPt As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Dim maxPt As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim extentsRetrieved As Boolean = False

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed = doc.Editor

        ' 开始事务
        Using transaction As Transaction = db.TransactionManager.StartTransaction()
            For Each ent As Entity In ENTLIST
                Try
                    ' 获取对象的范围
                    Dim extents As Extents3d = ent.GeometricExtents

                    ' 更新框体范围
                    minPt = New Point3d(Math.Min(minPt.X, extents.MinPoint.X),
                                            Math.Min(minPt.Y, extents.MinPoint.Y),
                                            Math.Min(minPt.Z, extents.MinPoint.Z))
                    maxPt = New Point3d(Math.Max(maxPt.X, extents.MaxPoint.X),
                                            Math.Max(maxPt.Y, extents.MaxPoint.Y),
                                            Math.Max(maxPt.Z, extents.MaxPoint.Z))
                    extentsRetrieved = True

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' 处理没有范围的实体
                End Try
            Next


        End Using

        ' 确保找到至少一个实体的范围
        If Not extentsRetrieved Then
            ' With no extents found the ByRef points are left as the caller passed them; HDFM
            ' ignores the return value.
            Return New Point3d() {} ' Return an empty array if no extents found
        End If

        ' 计算选择框的四个角点

        Pmin = New Point3d(minPt.X, minPt.Y, 0)
        Pmax = New Point3d(maxPt.X, maxPt.Y, 0)

        Dim boxCorners As Point3d() = {
            New Point3d(minPt.X, minPt.Y, 0),  ' Bottom-left corner
            New Point3d(maxPt.X, minPt.Y, 0),  ' Bottom-right corner
            New Point3d(maxPt.X, maxPt.Y, 0),  ' Top-right corner
            New Point3d(minPt.X, maxPt.Y, 0)   ' Top-left corner
            }

    End Function

    Sub CreateXMLFile(FrameE As List(Of FrameE), W As Double, H As Double)

        ' Overwrites Frame.xml in the folder held by dllDirectory on every call.
        Dim xmlPath = Path.Combine(dllDirectory, "Frame" & ".xml")

        ' 使用 XmlWriter 创建 XML 文件
        Dim settings As New XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.Encoding = System.Text.Encoding.UTF8

        Using writer As XmlWriter = XmlWriter.Create(xmlPath, settings)
            writer.WriteStartDocument()
            ' The root element carries the entry count and the overall frame W and H from HDFM;
            ' each entry becomes a child element named by GETtext, so several unrecognized names
            ' yield several Other elements.
            writer.WriteStartElement("all_FrameE")

            ' 添加属性 "FrameE_count"
            writer.WriteAttributeString("FrameE_count", CStr(FrameE.Count))

            ' 添加属性 "W" 和 "H"
            writer.WriteAttributeString("W", CStr(W))
            writer.WriteAttributeString("H", CStr(H))

            ' 将 FrameEntities 中的数据写入 XML 文件
            For i As Integer = 0 To FrameE.Count - 1


                ' Text keeps the full label including the # marks; W and H are the box size from
                ' GEtlistframeE, and pX and pY are the box center's offset from the frame base
                ' point, all converted to strings implicitly.
                writer.WriteStartElement(GETtext(FrameE(i).Name))
                writer.WriteAttributeString("Text", FrameE(i).Text)
                writer.WriteAttributeString("W", FrameE(i).Size_w)
                writer.WriteAttributeString("H", FrameE(i).Size_h)
                writer.WriteAttributeString("pX", FrameE(i).position.X)
                writer.WriteAttributeString("pY", FrameE(i).position.Y)

                writer.WriteEndElement()

            Next

            writer.WriteEndElement() ' </all_FrameE>
            writer.WriteEndDocument()
        End Using

    End Sub

    'CreateXMLFile 内部需要匹配文字 可以直接改这里来保存不同xml节点名称
    Function GETtext(text As String) As String


        ' Matching is exact, so any other text, including an empty name, becomes Other.
        Select Case text
            Case "展开图"
                Return "Open"
            Case "折弯示意图"
                Return "OpenSI"
            Case "XX年XX月XX日"
                Return "Time"
            Case "材料厚度"
                Return "Thickness"
            Case "材质"
                Return "material"
            Case "编号"
                Return "Snumber"
            Case "展开面积"
                Return "OpenArea"
            Case "刨槽长度"
                Return "PClenght"
            Case "折弯刀数"
                Return "PCcount"
            Case "数量"
                Return "count"
            Case Else
                Return "Other"

        End Select

    End Function

End Class
