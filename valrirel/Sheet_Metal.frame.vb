' Inserts a title-block frame into model space, scaled to fit a part's outline, and fills its
' fields with text and with the outline itself. frame first gets a uniform scale from GETscale,
' which reads the frame's overall size and the "Open" field box from Frame.xml. It then imports
' Frame.dwg as a block definition if one is not already defined, and inserts a reference placed so
' that the "Open" field point lands on the part's center. Next it handles each field name that
' GetALLframe returns. Each JOin* function reads its field through GETFramestring and returns a
' middle-centred MText, except JOinOpenSI, which moves and scales the supplied entities into its
' field box itself. Frame.xml and Frame.dwg must sit in the executing assembly's folder.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports obmelia.PrileNor
Imports dalbeno.DalbeNo

Partial Public Class Sheet_Metal

    '图框
    Public Sub frame(ByVal OpenValue As Openvalue, ByRef frameW As Double, ByRef frameH As Double, ByVal siENT As List(Of Entity))
        ' Both Frame.dwg and Frame.xml are resolved from the folder of the executing assembly.
        Dim currentProgramPath As String = Path.GetDirectoryName((Assembly.GetExecutingAssembly().Location))
        Dim scalevalue As Double
        ' GETscale runs before the Frame.dwg check, so the ByRef frameW and frameH outputs are
        ' already set even if the method exits early. A missing Frame.xml throws from here.
        Dim scale As Matrix3d = GETscale(OpenValue, scalevalue, frameW, frameH)

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' Without Frame.dwg the method only writes a message and returns, leaving the drawing
        ' untouched.
        If Not IO.File.Exists(IO.Path.Combine(currentProgramPath, "Frame.dwg")) Then
            ed.WriteMessage("引用图框失败-未载入图框")
            Exit Sub
        End If

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt1 As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            Dim filePath As String = Path.Combine(currentProgramPath, "Frame.dwg")
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            '没有此图框则读取
            If Not bt.Has(IO.Path.GetFileNameWithoutExtension(filePath)) Then
                ' Frame.dwg is read into a standalone database and copied into this drawing as a
                ' block definition named after the file. When that name already exists the copy is
                ' skipped, so later calls reuse the existing definition.
                Using tmpDB As New Database(False, True)
                    tmpDB.ReadDwgFile(filePath, IO.FileShare.Read, True, "")
                    db.Insert(IO.Path.GetFileNameWithoutExtension(filePath), tmpDB, False)
                End Using
            End If

            Dim id As ObjectId = bt(IO.Path.GetFileNameWithoutExtension(filePath))
            Dim frameInfo As FrameE = GETFramestring("Open")
            ' The "Open" field offset is scaled and subtracted from the part center, so that point
            ' of the scaled block lands on the center. Example: center (1000,500), offset (50,20),
            ' scalevalue 4 gives insPt (800,420), and 800+50*4 = 1000.
            Dim insPt As Point3d = New Point3d(OpenValue.Center.X - frameInfo.position.X * scalevalue, OpenValue.Center.Y - frameInfo.position.Y * scalevalue, 0)

            Dim bref As New BlockReference(insPt, id)
            ' GETscale builds this matrix about the same point as insPt, so the scaling enlarges
            ' the block by scalevalue while the insertion point stays fixed.
            bref.TransformBy(scale)

            Dim btr1 As BlockTableRecord = DirectCast(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            btr1.AppendEntity(bref)
            tr.AddNewlyCreatedDBObject(bref, True)

            Dim ALLS As String() = GetALLframe()
            Dim allENT As New List(Of Entity)
            For Each M As String In ALLS
                ' JOinOpenSI appends the outline entities itself and returns nothing, so it adds
                ' nothing to allENT. A name that matches none of these branches is ignored.
                If M = "OpenSI" Then JOinOpenSI(M, scalevalue, scale, insPt, OpenValue, siENT) '轮廓
                If M = "Time" Then allENT.Add(JOinTime(M, scalevalue, scale, insPt, OpenValue)) '时间
                If M = "Thickness" Then allENT.Add(JOinThickness(M, scalevalue, scale, insPt, OpenValue)) '厚度
                If M = "material" Then allENT.Add(JOinmaterial(M, scalevalue, scale, insPt, OpenValue)) '材料
                If M = "Snumber" Then allENT.Add(JOinSnumber(M, scalevalue, scale, insPt, OpenValue)) '编号
                If M = "OpenArea" Then allENT.Add(JOinOpenArea(M, scalevalue, scale, insPt, OpenValue)) '面积
                If M = "PClenght" Then allENT.Add(JOinPClenght(M, scalevalue, scale, insPt, OpenValue)) '长度
                If M = "PCcount" Then allENT.Add(JOinPCcount(M, scalevalue, scale, insPt, OpenValue)) '个数
                If M = "count" Then allENT.Add(JOincount(M, scalevalue, scale, insPt, OpenValue)) '件数
            Next
            ' The Nothing check guards the list against a field method that yields no entity.
            For Each item As Entity In allENT
                If item IsNot Nothing Then
                    btr1.AppendEntity(item)
                    tr.AddNewlyCreatedDBObject(item, True)
                End If
            Next
            ' JOinOpenSI's transaction is nested inside this one, so its entities are also
            ' discarded if this commit is not reached.
            tr.Commit()
        End Using
    End Sub

    '个数
    Public Function JOinPCcount(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        ' Each text field follows this pattern. The field's Text attribute is split around '#'
        ' into a prefix and a suffix, and the value goes between them. Ptext and Stext start as
        ' empty strings because GETtext leaves them unchanged when there is no '#'. If Frame.xml
        ' lacks the element, Fe is Nothing and reading Fe.Text throws.
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        ' Adding the scaled field offset to insPt gives the world point where that field sits in
        ' the scaled block. Text height is two thirds of the scaled field height, for example
        ' Size_h 6 at scale 4 gives 16.
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        MT.Contents = Ptext & OpenValue.PCcount & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '长度
    Public Function JOinPClenght(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        ' The length value is followed by the unit for metres, then the suffix.
        MT.Contents = Ptext & OpenValue.PClenght & "米" & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '面积
    Public Function JOinOpenArea(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        ' The area value is followed by the unit for square metres.
        MT.Contents = Ptext & OpenValue.OpenArea & "平方米" & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '编号
    Public Function JOinSnumber(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        MT.Contents = Ptext & OpenValue.Snumber & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '材料
    Public Function JOinmaterial(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        MT.Contents = Ptext & OpenValue.material & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '厚度
    Public Function JOinThickness(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        ' The thickness value is followed by "mm".
        MT.Contents = Ptext & OpenValue.thinckness & "mm" & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '时间
    Public Function JOinTime(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        ' The date field ignores OpenValue and shows today's date as year-month-day.
        MT.Contents = Ptext & Date.Now.ToString("yyyy-MM-dd") & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '件数
    Public Function JOincount(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue) As Entity
        Dim Fe As FrameE = GETFramestring(name)
        Dim Ptext = ""
        Dim Stext = ""
        GETtext(Fe.Text, Ptext, Stext)
        Dim MT As New MText
        MT.Location = New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
        MT.TextHeight = Fe.Size_h * Scalevalue / 1.5
        MT.Contents = Ptext & OpenValue.count & Stext
        MT.Attachment = AttachmentPoint.MiddleCenter
        MT.ColorIndex = frameTEXTcolor
        Return MT
    End Function

    '轮廓
    Public Sub JOinOpenSI(ByVal name As String, ByVal Scalevalue As Double, ByVal scale As Matrix3d, ByVal insPt As Point3d, ByVal OpenValue As Openvalue, siENT As List(Of Entity))
        ' This method runs its own transaction, nested inside the one open in frame, and appends
        ' the outline entities directly to model space.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt1 As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Fe As FrameE = GETFramestring(name)

            Dim P1 As Point3d
            Dim P2 As Point3d
            ' GETENTbox returns P1 and P2, which are used as opposite corners of the entities'
            ' bounding box.
            Call New HDF().GETENTbox(siENT, P1, P2)
            ' cp is the box center. mat moves it onto basePT, the scaled field point inside the
            ' frame.
            Dim cp As New Point3d(P1.X + (P2.X - P1.X) / 2, P1.Y + (P2.Y - P1.Y) / 2, 0)
            Dim basePT As New Point3d(insPt.X + Fe.position.X * Scalevalue, insPt.Y + Fe.position.Y * Scalevalue, 0)
            Dim mat As Matrix3d = Matrix3d.Displacement(basePT - cp)
            Dim scaleDouble As Double
            ' The larger box side is compared with the larger field side, so the outline fits the
            ' field in its dominant direction while keeping its proportions. Example: a 200×100
            ' box and a 30×20 field at Scalevalue 4 give fsize 120 and a factor of 0.6, so the 200
            ' side becomes 120.
            If P2.X - P1.X > P2.Y - P1.Y Then
                scaleDouble = P2.X - P1.X
            Else
                scaleDouble = P2.Y - P1.Y
            End If
            Dim fsize As Double
            If Fe.Size_w > Fe.Size_h Then
                fsize = Fe.Size_w * Scalevalue
            Else
                fsize = Fe.Size_h * Scalevalue
            End If

            ' The scaling is about basePT, so the center that mat moved there stays in place.
            Dim scale2 As Matrix3d = Matrix3d.Scaling(fsize / scaleDouble, basePT)
            For Each ent In siENT
                ' Leader arrow size is a separate property that the matrices do not change, so it
                ' is multiplied by the same factor to stay in proportion.
                If TypeOf (ent) Is Leader Then
                    Dim ldr As Leader = ent
                    ldr.Dimasz = ldr.Dimasz * (fsize / scaleDouble)
                End If
                ' The move must come before the scaling about basePT. In the reverse order the
                ' scaling would apply while the center is still elsewhere, and the result would be
                ' displaced.
                ent.TransformBy(mat)
                ent.TransformBy(scale2)
                ' The entities in siENT are appended here, so they must be new objects that no
                ' database holds yet.
                btr.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
    End Sub

    '属性栏分解文字
    Public Function GETtext(ByVal text As String, ByRef Ptext As String, ByRef Stext As String)
        ' 查找第一个 "#" 出现的位置
        Dim firstIndex As Integer = text.IndexOf("#"c)
        ' Only text before the first '#' and after the last '#' is kept. For example, "Qty #x#
        ' pcs" gives "Qty " and " pcs". Without any '#' both outputs stay unchanged. The result
        ' comes only through the ByRef arguments.
        If firstIndex >= 0 Then
            ' 提取第一个 "#" 之前的部分作为 Ptext
            Ptext = text.Substring(0, firstIndex)

            ' 查找最后一个 "#" 出现的位置
            Dim lastIndex As Integer = text.LastIndexOf("#"c)
            ' A '#' at the very end leaves Stext unchanged, which means it stays empty as the
            ' callers pass it.
            If lastIndex >= 0 AndAlso lastIndex < text.Length - 1 Then
                ' 提取最后一个 "#" 之后的部分作为 Stext
                Stext = text.Substring(lastIndex + 1)
            End If
        End If
    End Function

    '放大比例
    Public Function GETscale(ByVal OpenValue As Openvalue, ByRef Scalevalue As Double, ByRef fW As Double, ByRef fH As Double) As Matrix3d
        '获取图框字典大小
        Dim frameW As Double
        Dim frameH As Double
        ' The overall frame width and height come from the root attributes of Frame.xml. They stay
        ' 0 if the root element has a different name.
        GetFrameWH(frameW, frameH)

        Dim F As FrameE = GETFramestring("Open")
        ' FSW is the larger side of the "Open" field and OW is the larger extent of the part.
        ' Their ratio is the uniform scale. Example: MaxW 800, MaxH 500 and a 200×150 field give
        ' 800/200 = 4.
        Dim FSW = F.Size_w
        If F.Size_w < F.Size_h Then FSW = F.Size_h
        Dim OW = OpenValue.MaxW
        If OpenValue.MaxW < OpenValue.MaxH Then OW = OpenValue.MaxH
        Scalevalue = OW / FSW
        ' The base point matches insPt in frame, so scaling the block reference leaves its
        ' insertion point fixed.
        Dim scale As Matrix3d = Matrix3d.Scaling(OW / FSW, New Point3d(OpenValue.Center.X - (F.position.X * (Scalevalue)), OpenValue.Center.Y - (F.position.Y * (Scalevalue)), 0))

        ' The returned frame size is the frame's size from Frame.xml multiplied by the same
        ' factor.
        fW = frameW * Scalevalue
        fH = frameH * Scalevalue
        Return scale
    End Function

    '*****************************************************************************

    '解析图框信息
    Private Function GETFramestring(name As String) As FrameE
        ' F stays Nothing when the field element or its attributes are absent, and that is what
        ' callers receive.
        Dim F As FrameE = Nothing
        Try
            Dim path1 As String = Path.GetDirectoryName((Assembly.GetExecutingAssembly().Location))
            Dim filePath As String = Path.Combine(path1, "Frame.xml")

            If Not File.Exists(filePath) Then
                Throw New FileNotFoundException("图框信息未找到，请尝试重新载入图框")
            End If

            Dim doc As New XmlDocument()
            ' Frame.xml is loaded and parsed again on each call, so every field lookup reads the
            ' file afresh.
            doc.Load(filePath)

            ' The name is used directly as a child element under the root all_FrameE, so field
            ' names must be valid XML element names.
            Dim xpathExpression As String = String.Format("/all_FrameE/{0}", name)
            Dim FrameENode As XmlNode = doc.SelectSingleNode(xpathExpression)

            If FrameENode IsNot Nothing AndAlso FrameENode.Attributes IsNot Nothing Then
                Dim text As String = GetAttributeValue(FrameENode, "Text")
                ' Missing or non-numeric attributes become 0 through ParseDouble.
                Dim w As Double = ParseDouble(GetAttributeValue(FrameENode, "W"))
                Dim h As Double = ParseDouble(GetAttributeValue(FrameENode, "H"))
                Dim pX As Double = ParseDouble(GetAttributeValue(FrameENode, "pX"))
                Dim pY As Double = ParseDouble(GetAttributeValue(FrameENode, "pY"))

                Dim avPID As New Point3d(pX, pY, 0)
                ' The field is created with an empty entity list. Only the text, size and offset
                ' read here are set.
                F = New FrameE(name, text, New List(Of Entity), w, h, avPID)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught and rewrapped. A FileNotFoundException or
            ' an XML parse error propagates unchanged.
            Throw New Autodesk.AutoCAD.Runtime.Exception($"读取图框信息时出错: {ex.Message}")
        End Try
        Return F
    End Function

    ''' <summary>
    ''' Sets W and H from the root element's W and H attributes. It throws when Frame.xml is absent
    ''' and leaves both untouched if the root is not all_FrameE.
    ''' </summary>
    Public Function GetFrameWH(ByRef W As Double, ByRef H As Double)
        Dim path1 As String = Path.GetDirectoryName((Assembly.GetExecutingAssembly().Location))
        Dim filePath As String = Path.Combine(path1, "Frame.xml")
        If Not File.Exists(filePath) Then
            Throw New FileNotFoundException("图框信息丢失，请重新载入图框")
        End If
        ' 加载XML文件
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(filePath)

        ' 获取根节点
        Dim rootNode As XmlElement = doc.DocumentElement

        ' 读取根节点的属性值
        If rootNode IsNot Nothing AndAlso rootNode.Name = "all_FrameE" Then
            W = ParseDouble(GetAttributeValue(rootNode, "W"))
            H = ParseDouble(GetAttributeValue(rootNode, "H"))
        End If
    End Function

    ' 获取节点属性值的辅助方法
    Private Function GetAttributeValue(node As XmlNode, attrName As String) As String
        ' A missing attribute yields an empty string rather than Nothing, so callers get a safe
        ' default.
        Return If(node.Attributes(attrName) IsNot Nothing, node.Attributes(attrName).Value, String.Empty)
    End Function

    ' 将字符串解析为Double的辅助方法
    Private Function ParseDouble(value As String) As Double
        Dim result As Double
        ' The text is parsed with the current culture's number format. Empty or unparsable text
        ' gives 0.
        Return If(Double.TryParse(value, result), result, 0)
    End Function


End Class
