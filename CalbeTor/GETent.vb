' Provides AutoCAD commands that turn a selection of drawing objects into a named template and
' then add linear and label regions to that template's stored data. Savpt builds a block centred
' on the selection's bounding box, writes a DWG of the block and a skeleton XML (a Base root
' holding Patname, Basis, Table and an empty Stty element), passes both to HDkeyen.HDP and then
' deletes them. hdlineea and hdlabelea choose a template from the HDP files in the template
' folder, get its base point through GETpat, and convert a picked rectangle into offsets from that
' base point. They then get an XML file from the template through HDXL, append a Linear or Labelpr
' element under Stty, and hand the result to UpdateHDP.
Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class GETent

    ''' <summary>
    ''' Creates or replaces the template named by the Page21 "Name" setting. That name is used for
    ''' the block, the temporary XML and DWG, and the HDP path.
    ''' </summary>
    <CommandMethod("Savpt")>
    Public Sub stget()
        ' Holds the attribute values from template\bth.xml. Each one becomes an empty attribute on
        ' the Patname, Basis and Table elements that SevaXML writes.
        Dim LIST As List(Of String) = getnameList()

        ' 获取当前文档和数据库
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' 获取程序所在目录
        Dim currentDirectory As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        ' 获取名称
        Dim getValueInstance As New GETvalue
        Dim blockName As String = getValueInstance.GETstring("Page21", "", "Name")

        Try
            ' 询问用户选择对象
            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = vbLf & "请选择模板对象: "
            Dim selectionResult As PromptSelectionResult = ed.GetSelection(pso)
            If Not selectionResult.Status = PromptStatus.OK Then
                ed.WriteMessage(vbLf & "未选择模板对象。" & vbLf)
                Return
            End If

            ' 定义基点和实体集合
            Dim Basis As Point3d = Point3d.Origin
            ' Holds the selected entities as opened in the transaction below. They are cloned into
            ' the new block later, so the originals stay in model space.
            Dim entList As List(Of Entity) = New List(Of Entity)()

            ' 开始事务
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' 获取所有选中实体
                For Each objectId As ObjectId In selectionResult.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(objectId, OpenMode.ForRead), Entity)
                    entList.Add(ent) ' 添加实体到集合
                Next

                ' 打开块表和模型空间
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)

                ' 查找并删除同名块
                Dim BlockTableRecordId As String = blockName
                ' Erasing the old definition happens inside the same transaction as the Add below.
                ' Any exception before Commit discards the transaction, so both the erase and the
                ' new block are rolled back.
                If bt.Has(BlockTableRecordId) Then
                    Dim existingBlock As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecordId), OpenMode.ForWrite), BlockTableRecord)
                    existingBlock.Erase(True) ' 删除同名块
                End If

                Dim pMin As Point3d = New Point3d() ' 默认的Point3d值
                Dim pMax As Point3d = New Point3d() ' 默认的Point3d值
                ' If no selected entity reports extents, GETENTbox leaves pMin and pMax untouched.
                ' Both then stay at the origin, so width and height are 0 and the base point is
                ' the origin.
                GETENTbox(entList, pMin, pMax)

                ' 计算宽度和高度
                Dim width As Double = pMax.X - pMin.X
                Dim height As Double = pMax.Y - pMin.Y

                ' 计算中心点
                Basis = New Point3d(pMin.X + width / 2, pMin.Y + height / 2, 0)

                ' 创建块表记录
                Dim btr1 As BlockTableRecord = New BlockTableRecord()
                btr1.Name = BlockTableRecordId
                ' The block's origin is the box centre, so insertions of this block are placed by
                ' that centre.
                btr1.Origin = Basis

                '生成XML文件
                Dim xmlFilePath As String = Path.Combine(currentDirectory, "Buckle\Buckle2\" & blockName & ".xml")
                ' The XML is written before the block exists and records the same centre as
                ' Basis_X and Basis_Y.
                SevaXML(Basis, LIST, xmlFilePath)

                ' 将块表记录添加到块表中并提交事务
                bt.UpgradeOpen()
                bt.Add(btr1)
                tr.AddNewlyCreatedDBObject(btr1, True)

                ' 添加实体到块
                Dim ids As ObjectIdCollection = New ObjectIdCollection() ' 用于收集要包含在新块中的对象的ID
                For Each ent In entList
                    ' The clone has no database yet. It must be appended to btr1 before it is
                    ' added to the transaction, and only then does it have the ObjectId collected
                    ' below.
                    Dim clonedEnt As Entity = ent.Clone() ' 创建实体的副本
                    btr1.AppendEntity(clonedEnt) ' 向块添加克隆的实体
                    tr.AddNewlyCreatedDBObject(clonedEnt, True) ' 将克隆的实体添加到事务中

                    ' ids holds only the block's own copies, so Wblock exports those rather than
                    ' the model-space originals.
                    ids.Add(clonedEnt.ObjectId) ' 收集实体的ObjectId
                Next

                ' 创建新图形并添加块
                Dim blockFilePath As String = Path.Combine(currentDirectory, "Buckle\Buckle2\" & blockName & ".dwg")

                ' An older DWG of the same name is removed before SaveAs writes the new one to
                ' that path.
                If File.Exists(blockFilePath) Then
                    ' 如果文件已存在，删除它
                    File.Delete(blockFilePath)
                End If

                ' 使用Wblock方法并指定基点
                Using acadDatabase As Database = db.Wblock(ids, Basis)
                    ' 保存数据库到文件
                    Dim lastSavedVersion As DwgVersion = db.LastSavedAsVersion
                    ' The output always uses the AC1021 format. lastSavedVersion is read but does
                    ' not affect the call.
                    acadDatabase.SaveAs(blockFilePath, DwgVersion.AC1021)
                End Using

                ' 临时文件在函数结束后删除

                Dim hk As New HDkeyen
                Dim temp_hdpPath As String = Path.Combine(currentDirectory, "template\" & blockName & ".HDP")
                ' HDP receives the XML path, the DWG path and the template HDP path. Both
                ' temporary files are deleted right after the call returns.
                hk.HDP(xmlFilePath, blockFilePath, temp_hdpPath) ' 复制HDP文件后应用更改
                File.Delete(blockFilePath)
                File.Delete(xmlFilePath)

                ' 提交事务
                tr.Commit()
            End Using

            Dim Form1 As New Form21 With {.Pname = blockName}
            Form1.Show()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught here. File and XML errors from this
            ' command propagate to the caller.
            ed.WriteMessage(vbLf & "发生错误: " & ex.Message & vbCrLf & vbCrLf)
        End Try
    End Sub


    ''' <summary>
    ''' Records a linear region for the template selected by the ComboBox1 index. The index is used
    ''' directly against GetFile's list, so a value outside that list throws before any prompt.
    ''' </summary>
    <CommandMethod("hdlineea")>
    Public Sub lineEA()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim filelist As List(Of String) = GetFile()
        Dim getValueInstance As New GETvalue
        Dim comboBOXxIndex As Integer = CInt(getValueInstance.GETdouble("Page21", "", "ComboBox1"))

        ' 根据索引获取文件名
        Dim fileName As String = filelist(comboBOXxIndex)


        ' 创建一个PromptPointOptions对象，用于指定第一个角点
        Dim ppo As New PromptPointOptions(vbLf & "指定第一个角点: ")
        ' 提示用户输入第一个角点
        Dim ppr1 As PromptPointResult = ed.GetPoint(ppo)
        If ppr1.Status <> PromptStatus.OK Then
            ' 如果用户取消输入，则返回
            Return
        End If

        ' 获取第一个角点
        Dim pt1 As Point3d = ppr1.Value

        ' 创建一个PromptCornerOptions对象，用于指定对角点
        Dim pco As New PromptCornerOptions(vbLf & "指定对角点: ", pt1)
        ' 提示用户输入对角点
        Dim ppr2 As PromptPointResult = ed.GetCorner(pco)
        If ppr2.Status <> PromptStatus.OK Then
            ' 如果用户取消输入，则返回
            Return
        End If

        ' 获取对角点
        Dim pt2 As Point3d = ppr2.Value


        ' 标准化坐标，找出最小点和最大点
        Dim min As New Point3d(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.Z, pt2.Z))
        ' Sorting each axis makes the result the same whichever diagonal the two corners were
        ' picked along.
        Dim max As New Point3d(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y), Math.Max(pt1.Z, pt2.Z))

        '计算对角点
        Dim getpat As New GETpat
        Dim Basis As New Point3d(getpat.GETdouble("Base", "", "Basis_X", fileName), getpat.GETdouble("Base", "", "Basis_Y", fileName), 0)

        ' The coordinates become offsets as Basis minus point and Z is dropped. Example: with
        ' Basis (100,50) and corners (110,60) and (130,70), max becomes (-30,-20) and min becomes
        ' (-10,-10). After this step, "max" holds the smaller values.
        max = New Point3d(Basis.X - max.X, Basis.Y - max.Y, 0)
        min = New Point3d(Basis.X - min.X, Basis.Y - min.Y, 0)
        ' A third and fourth pick set the direction angle. NaN means one of those prompts was
        ' cancelled, so nothing is written and the form is not shown.
        Dim ang As Double = getvpt()
        If Double.IsNaN(ang) Then Return
        Dim linear As Linear = New Linear(max, min, ang)

        '生成XML
        SevaXML_Linear(fileName, linear)

        Dim Form1 As New Form21 With {.Pname = ""}
        Form1.Show()

    End Sub


    ''' <summary>
    ''' Records a label region for the selected template. The corner and index handling is the same
    ''' as in lineEA.
    ''' </summary>
    <CommandMethod("hdlabelea")>
    Public Sub LabelEA()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim filelist As List(Of String) = GetFile()
        Dim getValueInstance As New GETvalue
        Dim comboBOXxIndex As Integer = CInt(getValueInstance.GETdouble("Page21", "", "ComboBox1"))

        ' 根据索引获取文件名
        Dim fileName As String = filelist(comboBOXxIndex)


        ' 创建一个PromptPointOptions对象，用于指定第一个角点
        Dim ppo As New PromptPointOptions(vbLf & "指定第一个角点: ")
        ' 提示用户输入第一个角点
        Dim ppr1 As PromptPointResult = ed.GetPoint(ppo)
        If ppr1.Status <> PromptStatus.OK Then
            ' 如果用户取消输入，则返回
            Return
        End If

        ' 获取第一个角点
        Dim pt1 As Point3d = ppr1.Value

        ' 创建一个PromptCornerOptions对象，用于指定对角点
        Dim pco As New PromptCornerOptions(vbLf & "指定对角点: ", pt1)
        ' 提示用户输入对角点
        Dim ppr2 As PromptPointResult = ed.GetCorner(pco)
        If ppr2.Status <> PromptStatus.OK Then
            ' 如果用户取消输入，则返回
            Return
        End If

        ' 获取对角点
        Dim pt2 As Point3d = ppr2.Value


        ' 标准化坐标，找出最小点和最大点
        Dim min As New Point3d(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Min(pt1.Z, pt2.Z))
        Dim max As New Point3d(Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y), Math.Max(pt1.Z, pt2.Z))

        '计算基点
        Dim getpat As New GETpat
        Dim Basis As New Point3d(getpat.GETdouble("Base", "", "Basis_X", fileName), getpat.GETdouble("Base", "", "Basis_Y", fileName), 0)

        '高度
        Dim height As Double = max.Y - min.Y
        Dim Width As Double = max.X - min.X

        '计算对角点
        max = New Point3d(Basis.X - max.X, Basis.Y - max.Y, 0)
        min = New Point3d(Basis.X - min.X, Basis.Y - min.Y, 0)

        ' Example: with Basis (100,50) and corners (110,60) and (130,70), the offsets are
        ' (-30,-20) and (-10,-10), so the label position is (-20,-15,0).
        Dim Labelposition As Point3d = New Point3d((max.X + min.X) / 2, (max.Y + min.Y) / 2, 0)


        ' The rectangle height is passed as the constructor's third argument, so it is stored and
        ' written as TextHight.
        Dim linear As Labelpr = New Labelpr(Labelposition, Width, height)


        '生成XML
        SevaXML_Labelpr(fileName, linear)


        Dim Form1 As New Form21 With {.Pname = ""}
        Form1.Show()

    End Sub

    ''' <summary>
    ''' Gets an XML file path from the template's HDP file through HDXL, appends one Linear element
    ''' under the first Stty element, saves the file, passes it to UpdateHDP for the same HDP, and
    ''' deletes it. Each call adds another Linear element and never replaces an earlier one.
    ''' </summary>
    Public Sub SevaXML_Linear(filename As String, linear As Linear)

        '定义基本变量
        Dim currentDirectory As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        '创建实例和变量
        Dim hk As New HDkeyen
        Dim xmlData As String = hk.HDXL(Path.Combine(currentDirectory, "template\" & filename & ".HDP"), Path.Combine(currentDirectory & "\Buckle\Buckle2"))

        ' 加载xml文档
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(xmlData)

        '创建linear子节点
        Dim LineaEl As XmlElement = xmlDoc.SelectSingleNode("//Stty")
        If LineaEl IsNot Nothing Then
            Dim linearElement As XmlElement = xmlDoc.CreateElement("Linear")
            ' Each Double is converted to attribute text through VB's implicit conversion, which
            ' uses the current culture's number format.
            linearElement.SetAttribute("MAX_X", linear.max.X)
            linearElement.SetAttribute("MAX_Y", linear.max.Y)
            linearElement.SetAttribute("MIN_X", linear.min.X)
            linearElement.SetAttribute("MIN_Y", linear.min.Y)
            linearElement.SetAttribute("ANG", linear.ang)
            linearElement.SetAttribute("Formula", "")
            LineaEl.AppendChild(linearElement)

            ' 保存XML文件
            xmlDoc.Save(xmlData)
            hk.UpdateHDP(Path.Combine(currentDirectory & "\template", filename & ".HDP"), xmlData)
            ' 删除临时XML文件
            File.Delete(xmlData)
        Else
            ' The exception is thrown before the save, so the HDP file is left unchanged when
            ' there is no Stty element.
            Throw New Autodesk.AutoCAD.Runtime.Exception("XML文件中未找到<Stty>元素")
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as SevaXML_Linear, but appends a Labelpr element with the label centre,
    ''' width and text height, plus an empty Formula.
    ''' </summary>
    Public Sub SevaXML_Labelpr(filename As String, Labelpr As Labelpr)

        '定义基本变量
        Dim currentDirectory As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        '创建实例和变量
        Dim hk As New HDkeyen
        Dim xmlData As String = hk.HDXL(Path.Combine(currentDirectory, "template\" & filename & ".HDP"), Path.Combine(currentDirectory & "\Buckle\Buckle2"))

        ' 加载xml文档
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(xmlData)

        '创建linear子节点
        Dim LineaEl As XmlElement = xmlDoc.SelectSingleNode("//Stty")
        If LineaEl IsNot Nothing Then
            Dim LabelElement As XmlElement = xmlDoc.CreateElement("Labelpr")
            LabelElement.SetAttribute("PositionX", Labelpr.position.X)
            LabelElement.SetAttribute("PositionY", Labelpr.position.Y)
            LabelElement.SetAttribute("Width", Labelpr.Width)
            LabelElement.SetAttribute("TextHight", Labelpr.TextHight)
            LabelElement.SetAttribute("Formula", "")
            LineaEl.AppendChild(LabelElement)

            ' 保存XML文件
            xmlDoc.Save(xmlData)
            hk.UpdateHDP(Path.Combine(currentDirectory & "\template", filename & ".HDP"), xmlData)
            ' 删除临时XML文件
            File.Delete(xmlData)
        Else
            Throw New Autodesk.AutoCAD.Runtime.Exception("XML文件中未找到<Stty>元素")
        End If
    End Sub


    ''' <summary>
    ''' Writes a new UTF-8, tab-indented XML file at filePath, replacing any existing file at that
    ''' path. The root Base carries the base point, and the final empty Stty element is the parent
    ''' that later commands append to.
    ''' </summary>
    Public Sub SevaXML(Basis As Point3d, Namelist As List(Of String), filePath As String)
        Dim currentDirectory As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)

        ' 创建XmlWriterSettings
        Dim settings As New XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.Encoding = System.Text.Encoding.UTF8

        ' 使用XmlWriter创建XML文件
        Using writer As XmlWriter = XmlWriter.Create(filePath, settings)
            ' 写入XML声明
            writer.WriteStartDocument()
            ' 写入Base节点
            writer.WriteStartElement("Base")

            ' Basis.X and Basis.Y are Doubles turned into strings implicitly, so their text
            ' follows the current culture.
            writer.WriteAttributeString("Basis_X", Basis.X)
            writer.WriteAttributeString("Basis_Y", Basis.Y)

            writer.WriteStartElement("Patname")
            ' Each trimmed name becomes an attribute name with an empty value. The names must be
            ' valid XML names and distinct after trimming, or the writer throws. An empty list
            ' produces an element with no attributes.
            For a = 0 To Namelist.Count - 1
                writer.WriteAttributeString(Namelist(a).Trim(), "")
            Next
            writer.WriteEndElement()
            ' 创建基础子节点
            writer.WriteStartElement("Basis")
            For a = 0 To Namelist.Count - 1
                writer.WriteAttributeString(Namelist(a).Trim(), "")
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("Table")
            For a = 0 To Namelist.Count - 1
                writer.WriteAttributeString(Namelist(a).Trim(), "")
            Next
            writer.WriteEndElement()

            writer.WriteStartElement("Stty")

            writer.WriteEndElement()
            ' 结束Base节点
            writer.WriteEndElement()
            ' 结束XML文档
            writer.WriteEndDocument()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the values, not the names, of the root element's attributes in template\bth.xml, in
    ''' document order. On any load error it writes a message to the console and returns an empty
    ''' list instead of throwing.
    ''' </summary>
    Public Function getnameList() As List(Of String)
        Dim nameList As New List(Of String)
        Dim filePath As String = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "template\bth.xml")

        Try
            Dim xmlDoc As New XmlDocument()
            xmlDoc.Load(filePath)

            ' 获取根元素下的所有属性
            Dim baseNode As XmlNode = xmlDoc.DocumentElement
            If baseNode IsNot Nothing AndAlso baseNode.Attributes IsNot Nothing Then
                For Each attr As XmlAttribute In baseNode.Attributes
                    nameList.Add(attr.Value)
                Next
            End If
        Catch ex As System.Exception
            ' 错误处理
            Console.WriteLine("读取XML文件时出错: " & ex.Message)
        End Try

        Return nameList
    End Function


    ''' <summary>
    ''' Prompts for a start point and then a second point rubber-banded from it. The result is the
    ''' angle of the vector between them in the XY plane, in radians from the X axis. Example: a
    ''' start of (0,0) and a second point of (1,1) give π/4.
    ''' </summary>
    Public Function getvpt() As Double


        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' 定义基点的PromptPointOptions
        Dim ppr_base As PromptPointResult
        Dim options_base As New PromptPointOptions(vbCrLf & "指定起点")
        options_base.AllowNone = False

        ' 获取基点
        ppr_base = ed.GetPoint(options_base)
        ' A cancelled prompt returns NaN, so the caller stops before the Linear element is
        ' written.
        If ppr_base.Status <> PromptStatus.OK Then Return Double.NaN
        Dim basePoint As Point3d = ppr_base.Value

        ' 定义获取线性尺寸的PromptPointOptions
        Dim ppr_size As PromptPointResult
        Dim options_size As New PromptPointOptions(vbCrLf & "指定线性方向")
        options_size.AllowNone = False
        options_size.UseBasePoint = True
        options_size.BasePoint = basePoint
        options_size.AppendKeywordsToMessage = True

        ' 获取线性尺寸
        ppr_size = ed.GetPoint(options_size)
        If ppr_size.Status <> PromptStatus.OK Then Return Double.NaN

        ' Z is discarded, so only the planar direction of the second pick matters.
        Dim basper As Vector3d = ppr_size.Value - basePoint
        Dim vector As New Vector2d(basper.X, basper.Y)
        Return vector.Angle

    End Function

    ''' <summary>
    ''' Merges the GeometricExtents of every entity into one box and returns its corners with Z set
    ''' to 0 through the ByRef parameters. Entities whose extents throw an AutoCAD exception are
    ''' skipped.
    ''' </summary>
    Private Function GETENTbox(ByVal ENTLIST As List(Of Entity), ByRef Pmin As Point3d, ByRef Pmax As Point3d)
        ' 初始化点集合中的最大和最小坐标
        Dim boxMin As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        ' The seeds are the extreme Double values, so the first valid extents replace them
        ' completely in the Min and Max steps.
        Dim boxMax As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim hasvalidEntity As Boolean = False


        ' 开始事务
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each ent In ENTLIST

                ' 尝试获取实体的包围盒
                Try

                    Dim entExtents As Extents3d = ent.GeometricExtents
                    ' 更新包围盒的最小和最大坐标
                    boxMin = New Point3d(Math.Min(boxMin.X, entExtents.MinPoint.X), Math.Min(boxMin.Y, entExtents.MinPoint.Y), Math.Min(boxMin.Z, entExtents.MinPoint.Z))
                    boxMax = New Point3d(Math.Max(boxMax.X, entExtents.MaxPoint.X), Math.Max(boxMax.Y, entExtents.MaxPoint.Y), Math.Max(boxMax.Z, entExtents.MaxPoint.Z))
                    hasvalidEntity = True
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' 忽略错误并继续
                End Try

            Next
        End Using

        ' 确保至少有一个实体的包围盒被考虑
        If Not hasvalidEntity Then
            ' This returns before Pmin and Pmax are assigned, so the caller keeps whatever values
            ' it passed in.
            Return New Point3d() {}
        End If

        ' 构建二维点集合
        Pmin = New Point3d(boxMin.X, boxMin.Y, 0)
        Pmax = New Point3d(boxMax.X, boxMax.Y, 0)
        Dim points As Point3d() = {
            New Point3d(boxMin.X, boxMin.Y, 0),  ' 左下角点
            New Point3d(boxMax.X, boxMin.Y, 0),  ' 右下角点
            New Point3d(boxMax.X, boxMax.Y, 0),  ' 右上角点
            New Point3d(boxMin.X, boxMax.Y, 0)   ' 左上角点
        }

    End Function


    ''' <summary>
    ''' Lists the file names, without extension, of the .HDP files directly inside the template
    ''' folder. A missing folder gives an empty list. The order is whatever Directory.GetFiles
    ''' returns, which is not guaranteed to be sorted.
    ''' </summary>
    Public Function GetFile() As List(Of String)

        Dim currentDirectory As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        ' 初始化文件列表
        Dim fileList As New List(Of String)
        ' 定义根目录
        Dim level2Path As String = Path.Combine(currentDirectory & "\template")
        ' 检查目录是否存在
        If Not Directory.Exists(level2Path) Then
            ' 如果根目录不存在，直接返回空列表
            Return New List(Of String)()
        End If
        ' 获取所有HDP文件的名称
        Dim hdpFiles As String() = Directory.GetFiles(level2Path, "*.HDP", SearchOption.TopDirectoryOnly)
        ' 将文件名添加到列表中
        ' 每个HDP文件直接代表一个模板
        fileList.AddRange(hdpFiles.Select(Function(filePath) Path.GetFileNameWithoutExtension(filePath)))
        ' 返回文件列表
        Return fileList
    End Function
End Class


''' <summary>
''' Carries the two converted corner offsets and the direction angle that SevaXML_Linear writes as
''' MAX_X, MAX_Y, MIN_X, MIN_Y and ANG.
''' </summary>
Public Class Linear

    Private _max As Point3d
    Private _min As Point3d
    Private _ang As Double


    Public Property max As Point3d
        Get
            Return _max
        End Get
        Set(value As Point3d)
            _max = value
        End Set
    End Property

    Public Property min As Point3d
        Get
            Return _min
        End Get
        Set(value As Point3d)
            _min = value
        End Set
    End Property


    Public Property ang As Double
        Get
            Return _ang
        End Get
        Set(value As Double)
            _ang = value
        End Set
    End Property

    ' 构造函数
    Public Sub New(max As Point3d, min As Point3d, ang As Double)
        Me.max = max
        Me.min = min
        Me.ang = ang
    End Sub
End Class

''' <summary>
''' Carries the label centre, the rectangle width and a value that LabelEA fills from the rectangle
''' height. SevaXML_Labelpr writes these as PositionX, PositionY, Width and TextHight.
''' </summary>
Public Class Labelpr

    Private _position As Point3d
    Private _Width As Double
    Private _TextHight As Double


    Public Property position As Point3d
        Get
            Return _position
        End Get
        Set(value As Point3d)
            _position = value
        End Set
    End Property

    Public Property Width As Double
        Get
            Return _Width
        End Get
        Set(value As Double)
            _Width = value
        End Set
    End Property

    Public Property TextHight As Double
        Get
            Return _TextHight
        End Get
        Set(value As Double)
            _TextHight = value
        End Set
    End Property

    ' 构造函数
    Public Sub New(position As Point3d, Width As Double, TextHight As Double)
        Me.Width = Width
        Me.position = position
        Me.TextHight = TextHight
    End Sub
End Class
