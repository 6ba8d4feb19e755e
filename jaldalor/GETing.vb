Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Reflection
Imports System.Text

Public Class GETing
    ''' <summary>
    ''' Handed to FindD8 in both commands and later to Calculate, so both commands use the same
    ''' field on this instance.
    ''' </summary>
    Dim KeyPath As String
    ''' <summary>
    ''' Created once with the class and reused for the check in both commands; the same object is
    ''' passed on to Calculate.
    ''' </summary>
    Dim mD8 As New jaldalor.SoftKey.D8
    ''' <summary>
    ''' Entry point for the single-drawing command; any setup or drawing work belongs in HDdrawRun,
    ''' which runs only after the check passes.
    ''' </summary>
    <CommandMethod("HDdraw")>
    Public Sub InsertDwgAsBlock()
        '判断加密锁--------------------------------------------------------------
        Dim Reuslt As Integer
        Reuslt = mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath)

        ' Any nonzero result counts as failure: the user sees an error box and nothing is drawn.
        If Reuslt <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)

            '关闭AutoCAD
            System.Windows.Forms.Application.Exit()
            ' Leaving here keeps HDdrawRun from running when the check fails.
            Exit Sub
        End If
        HDdrawRun()
    End Sub

    ''' <summary>HDdraw after the key check.</summary>
    Public Sub HDdrawRun()

        '获得参数------------------------------------------------------------
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        ' GetFile supplies the list of template names, and the saved ComboBox1 value picks one by
        ' zero-based position, e.g. 2 picks the third name; a value past the end of the list
        ' throws.
        Dim pat As List(Of String) = New GETpat().GetFile

        Dim byx4 As New GETvalue
        Dim com As Integer = CInt(byx4.GETdouble("Home", "Module4", "ComboBox1")) '获得指导文件序号
        Dim pattype As String = pat(com) '获得的指导文件名

        '获得插入点与图纸类型---------------------------------------------------------------------------------
        Dim AppPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        '获得插入点
        Dim ppo As New PromptPointOptions(vbCrLf + "指定放置位置")
        ' An empty Enter is not accepted as an answer, so the prompt yields either a point or a
        ' cancel status.
        ppo.AllowNone = False

        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        ' On cancel or any other status the command does nothing: no template file is generated
        ' and no files are deleted.
        If ppr.Status = PromptStatus.[OK] Then

            Dim P1 As Point3d = ppr.Value 'X方向最靠近原点的点,也就是插入点
            '获得全部组件信息
            Dim AD As New GETpat
            ' patnameList feeds both builders below; Linear and Labelpr are computed from it, so
            ' it must be filled first.
            Dim patnameList As List(Of jaldalor.Patname) = AD.getpat(pattype, "Patname")
            ' False is passed here because HDdrawRun has no error flag to check afterwards, unlike
            ' HDdrawexRun.
            Dim Linear As List(Of jaldalor.Linear) = AD.getStty_lineea(pattype, patnameList, False)
            Dim Labelpr As List(Of jaldalor.Labelpr) = AD.getStty_Labelpr(pattype, patnameList)
            Dim keyen As New jaldalor.HDkeyen
            ' HDDG is given the template AppPath\template\<pattype>.HDP and the Buckle\Buckle2
            ' folder, and its returned path is both read as a drawing below and deleted at the
            ' end.
            Dim DWGPath As String = keyen.HDDG(Path.Combine(AppPath, "template\" & pattype & ".HDP"), Path.Combine(AppPath & "\Buckle\Buckle2"))
            '进行块插入----------------------------------------------------------------------

            Using trans As Transaction = db.TransactionManager.StartTransaction()
                ' The model space record opened here is not used again; entities go into btr1,
                ' which is opened after the insert.
                Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                ' A side database with no default objects and no document is used only to read the
                ' generated file; Using disposes it once its contents are copied into db.
                Using db2 As New Database(False, True)
                    db2.ReadDwgFile(DWGPath, System.IO.FileShare.Read, True, "")
                    ' Copies the generated drawing into db as a block definition named after the
                    ' file name without extension, so the lookup below must use that same name.
                    db.Insert(Path.GetFileNameWithoutExtension(DWGPath), db2, True)
                End Using
                ' The block table is fetched again after Insert so that the new definition can be
                ' found by name.
                Dim bt1 As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btrId As ObjectId = bt1(Path.GetFileNameWithoutExtension(DWGPath))
                ' The reference is placed with its base point at P1, so P1 is where the template's
                ' origin lands.
                Dim br As New BlockReference(P1, btrId)
                Dim btr1 As BlockTableRecord = DirectCast(trans.GetObject(bt1(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                btr1.AppendEntity(br)
                trans.AddNewlyCreatedDBObject(br, True)
                '更新坐标-------------------------------------------------------------------------------
                '烽火台外包
                Dim max As Point3d = New Point3d(CDbl(AD.GETdouble("Linear", "", "MAX_X", pattype)), CDbl(AD.GETdouble("Linear", "", "MAX_Y", pattype)), 0)
                Dim min As Point3d = New Point3d(CDbl(AD.GETdouble("Linear", "", "MIN_X", pattype)), CDbl(AD.GETdouble("Linear", "", "MIN_Y", pattype)), 0)
                ' Bounds are mapped as P1 minus the stored value; with P1 = (100, 50) and a stored
                ' max of (20, -10) this gives (80, 60).
                Dim maxa As Point3d = New Point3d(P1.X - max.X, P1.Y - max.Y, 0)
                Dim mina As Point3d = New Point3d(P1.X - min.X, P1.Y - min.Y, 0)
                '单线
                For Each lin In Linear
                    ' Each region box gets the same P1 minus stored value mapping, so the
                    ' containment tests in the pro_ methods compare against exploded entities in
                    ' drawing coordinates; this must run before the explode loop.
                    lin.max = New Point3d(P1.X - lin.max.X, P1.Y - lin.max.Y, 0)
                    lin.min = New Point3d(P1.X - lin.min.X, P1.Y - lin.min.Y, 0)
                Next
                '标注
                For Each lab In Labelpr
                    ' Label positions use the same mapping, e.g. P1 = (100, 50) and position (30,
                    ' 5) gives (70, 45).
                    lab.position = New Point3d(P1.X - lab.position.X, P1.Y - lab.position.Y, 0)
                Next
                '炸开图块
                Dim dbobjcollcetion As New DBObjectCollection
                ' Explode returns new entities that are not yet in the database, which is why each
                ' one is appended and added to the transaction below.
                br.Explode(dbobjcollcetion)
                '单线判断
                    If Not dbobjcollcetion Is Nothing Then
                        If dbobjcollcetion.Count > 0 Then
                            ' Types are matched exactly, so a subclass or any other entity type
                            ' skips the pro_ methods and is appended unmoved.
                            For Each etty As Entity In dbobjcollcetion
                                Dim etype As Type = etty.GetType
                                If etype = GetType(Autodesk.AutoCAD.DatabaseServices.Line) Then
                                    pro_Line(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Polyline) Then
                                    pro_Polyline(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Circle) Then
                                    pro_Circle(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Arc) Then
                                    pro_Arc(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.DBText) Then
                                    pro_DBText(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.MText) Then
                                    pro_MText(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.RotatedDimension) Then
                                    pro_Rotated(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.AlignedDimension) Then
                                    pro_Aligned(etty, Linear)
                                End If
                                ' Every exploded entity is appended, moved or not, so the output
                                ' holds the full template content.
                                btr1.AppendEntity(etty)
                                trans.AddNewlyCreatedDBObject(etty, True)
                            Next
                        End If
                    End If

                '标注文字判断
                If Labelpr.Count > 0 Then
                    For Each labe In Labelpr
                        ' Any '#' characters are removed from the label text before it is shown.
                        Dim labeltext As String = labe.Text.Replace("#", "")
                        Dim lblMText As New MText()
                        lblMText.Location = labe.position
                        lblMText.TextHeight = labe.TextHight
                        lblMText.Contents = labeltext
                        ' Middle-center attachment centres the text on labe.position; colour index
                        ' 2 is yellow in the AutoCAD colour index.
                        lblMText.Attachment = AttachmentPoint.MiddleCenter
                        lblMText.ColorIndex = 2
                        btr1.AppendEntity(lblMText)
                        trans.AddNewlyCreatedDBObject(lblMText, True)
                    Next
                End If
                ' The block reference is erased only after the exploded copies are in model space,
                ' leaving just the loose entities.
                br.Erase()
                ' The generated drawing has already been read into db by now, so deleting it does
                ' not affect the inserted content.
                System.IO.File.Delete(DWGPath)

                System.IO.File.Delete(Path.Combine(AppPath & "\Buckle\Buckle2\HDdata.xml"))
                ' Nothing above is saved unless this commit runs; an exception earlier aborts the
                ' whole insert when the transaction is disposed.
                trans.Commit()
            End Using
            ' Calculate runs only after a point was picked and the transaction committed.
            Dim calc As New one
            calc.Calculate(KeyPath, mD8)

        End If

    End Sub

    ''' <summary>
    ''' Batch command; it runs the same key check as HDdraw and then HDdrawexRun.
    ''' </summary>
    <CommandMethod("HDdrawex")>
    Public Sub InsertDwgAsBlock_EX()
        '判断加密锁--------------------------------------------------------------
        Dim Reuslt As Integer
        Reuslt = mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath)

        If Reuslt <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)

            '关闭AutoCAD
            System.Windows.Forms.Application.Exit()
            ' Leaving here keeps HDdrawexRun from running when the check fails.
            Exit Sub
        End If
        HDdrawexRun()
    End Sub

    ''' <summary>HDdrawex after the key check.</summary>
    Public Sub HDdrawexRun()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        '获得参数------------------------------------------------------------
        Dim pat As List(Of String) = New GETpat().GetFile

        Dim byx4 As New GETvalue
        Dim com As Integer = CInt(byx4.GETdouble("Home", "Module4", "ComboBox1")) '获得指导文件序号
        Dim pattype As String = pat(com) '获得的指导文件名

        '获得插入点与图纸类型---------------------------------------------------------------------------------
        Dim AppPath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)


        '获得第一个插入点
        Dim ppo As New PromptPointOptions(vbCrLf + "指定放置位置")
        ppo.AllowNone = False

        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        ' On cancel nothing is generated and the batch below never starts.
        If ppr.Status = PromptStatus.[OK] Then

            Dim P1 As Point3d = ppr.Value 'X方向最靠近原点的点,也就是插入点


            Dim keyen As New jaldalor.HDkeyen
            ' A single generated drawing is reused for every row; each pass inserts it again under
            ' the same block name.
            Dim DWGPath As String = keyen.HDDG(Path.Combine(AppPath, "template\" & pattype & ".HDP"), Path.Combine(AppPath & "\Buckle\Buckle2"))


            '批量-------------------------------------------------------------------------------------------------------
            Dim Linenumber As Integer = 1 'EXCEL 行数
            '获得全部组件信息，主要是获得其对应的EXCEL表格
            Dim AD As New GETpat
            Dim patnameList As List(Of jaldalor.Patname) = AD.getpat(pattype, "Patname")
            ' Before the batch, each Patname is given the position in the spreadsheet of its own
            ' variable, found through the name in the Base/Table setting.
            For Each patna As Patname In patnameList
                Dim hdtexc As New GETex
                Dim Textname As String = AD.GETstring("Base", "Table", patna.name, pattype)
                ' An empty table name for any variable stops the command before anything is drawn.
                If Textname = "" Then
                    ed.WriteMessage("请定义变量对应表格的名称")
                    Exit Sub
                End If

                ' The spreadsheet path is read from the Page24 Path setting, the same path used
                ' for the cell reads below.
                Dim excInfo As EXc = hdtexc.GETexc(Textname, byx4.GETstring("Page24", "", "Path")) '获得AUTOCAD变量的EXCEL位置信息
                patna.EXC = excInfo
            Next
            Dim byx5 As New GETvalue
            Dim docpath As String
            docpath = byx5.GETstring("Page24", "", "Path")
            ' Count is how many drawings go in one row and Spacing is the gap in drawing units;
            ' both pass through CInt, so a non-numeric setting throws here.
            Dim count As Integer = CInt(byx5.GETstring("Page24", "", "Count"))
            Dim Spacing As Integer = CInt(byx5.GETstring("Page24", "", "Spacing"))
            Dim number As Integer = 0
            Dim Length As Double
            ' Starts at the lowest double so the first measured height always replaces it; it
            ' keeps the tallest height seen over the whole batch, not just the current row.
            Dim Hightmax As Double = Double.MinValue
            ' This condition stays true while patnameList has items, so the loop ends only by the
            ' jump to vb or by an Exit Sub.
            Do While patnameList.Count > 0
                For Each patn As Patname In patnameList
                    '开始获得数据--------------------------------------------------------------------- 
                    Dim hdtexc1 As New GETex
                    ' Reads row EXC.ro + Linenumber in column EXC.co, e.g. ro = 3, co = 2,
                    ' Linenumber = 4 reads row 7, column 2.
                    Dim aw = hdtexc1.GetCellValueByPosition(docpath, patn.EXC.ro + Linenumber, patn.EXC.co)
                    ' A blank cell in any variable's column ends the batch for every drawing,
                    ' and values already written for that row are dropped.
                    If aw = "" Then
                        GoTo vb
                    End If

                    '数据写入---------------------------------------------------------------------------
                    patn.value = aw
                Next

                '创建对象--------------------------------------------------------------------------

                '获得全部组件信息
                Dim lineErr As Boolean = False
                ' The lists are rebuilt on every pass because the Patname values just written
                ' differ per row.
                Dim Linear As List(Of jaldalor.Linear) = AD.getStty_lineea(pattype, patnameList, lineErr)
                Dim Labelpr As List(Of jaldalor.Labelpr) = AD.getStty_Labelpr(pattype, patnameList)
                ' When getStty_lineea has set lineErr, the generated files are removed and the
                ' command ends without calling Calculate.
                If lineErr Then
                    System.IO.File.Delete(DWGPath)
                    System.IO.File.Delete(Path.Combine(AppPath & "\Buckle\Buckle2\HDdata.xml"))
                    Exit Sub
                End If


                '进行块插入----------------------------------------------------------------------

                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    ' Same read and insert as in HDdrawRun, repeated for each row with the row's
                    ' variable values already applied through Linear and Labelpr.
                    Using db2 As New Database(False, True)
                        db2.ReadDwgFile(DWGPath, System.IO.FileShare.Read, True, "")
                        db.Insert(Path.GetFileNameWithoutExtension(DWGPath), db2, True)
                    End Using

                    Dim bt1 As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btrId As ObjectId = bt1(Path.GetFileNameWithoutExtension(DWGPath))
                    Dim br As New BlockReference(P1, btrId)
                    Dim btr1 As BlockTableRecord = DirectCast(trans.GetObject(bt1(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    btr1.AppendEntity(br)
                    trans.AddNewlyCreatedDBObject(br, True)
                    '更新坐标-------------------------------------------------------------------------------
                    '烽火台外包
                    Dim max As Point3d = New Point3d(CDbl(AD.GETdouble("Linear", "", "MAX_X", pattype)), CDbl(AD.GETdouble("Linear", "", "MAX_Y", pattype)), 0)
                    Dim min As Point3d = New Point3d(CDbl(AD.GETdouble("Linear", "", "MIN_X", pattype)), CDbl(AD.GETdouble("Linear", "", "MIN_Y", pattype)), 0)
                    Dim maxa As Point3d = New Point3d(P1.X - max.X, P1.Y - max.Y, 0)
                    Dim mina As Point3d = New Point3d(P1.X - min.X, P1.Y - min.Y, 0)
                    '单线
                    For Each lin In Linear
                        ' The box mapping uses the current P1, which moves after each drawing, so
                        ' each copy's regions line up with its own insertion point.
                        lin.max = New Point3d(P1.X - lin.max.X, P1.Y - lin.max.Y, 0)
                        lin.min = New Point3d(P1.X - lin.min.X, P1.Y - lin.min.Y, 0)
                    Next
                    '标注
                    For Each lab In Labelpr
                        lab.position = New Point3d(P1.X - lab.position.X, P1.Y - lab.position.Y, 0)
                    Next
                    '炸开图块
                    Dim dbobjcollcetion As New DBObjectCollection
                    br.Explode(dbobjcollcetion)
                    ' Here the reference is erased right after the explode; the exploded copies do
                    ' not depend on it.
                    br.Erase()
                    '记录炸开的实体
                    Dim Explodeetty As New List(Of Entity)
                    '单线判断
                    If Not dbobjcollcetion Is Nothing Then
                        If dbobjcollcetion.Count > 0 Then
                            For Each etty As Entity In dbobjcollcetion
                                Dim etype As Type = etty.GetType
                                If etype = GetType(Autodesk.AutoCAD.DatabaseServices.Line) Then
                                    pro_Line(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Polyline) Then
                                    pro_Polyline(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Circle) Then
                                    pro_Circle(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.Arc) Then
                                    pro_Arc(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.DBText) Then
                                    pro_DBText(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.MText) Then
                                    pro_MText(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.RotatedDimension) Then
                                    pro_Rotated(etty, Linear)
                                ElseIf etype = GetType(Autodesk.AutoCAD.DatabaseServices.AlignedDimension) Then
                                    pro_Aligned(etty, Linear)
                                End If
                                btr1.AppendEntity(etty)
                                trans.AddNewlyCreatedDBObject(etty, True)
                                ' Every appended entity is collected so that the size of this copy
                                ' can be measured below.
                                Explodeetty.Add(etty)
                            Next
                        End If
                    End If

                    '标注文字判断
                    If Labelpr.Count > 0 Then
                        For Each labe In Labelpr
                            Dim labeltext As String = labe.Text.Replace("#", "")
                            Dim lblMText As New MText()
                            lblMText.Location = labe.position
                            lblMText.TextHeight = labe.TextHight
                            lblMText.Contents = labeltext
                            lblMText.Attachment = AttachmentPoint.MiddleCenter
                            lblMText.ColorIndex = 2
                            btr1.AppendEntity(lblMText)
                            trans.AddNewlyCreatedDBObject(lblMText, True)
                            ' Labels are included in the measured box, so a label outside the
                            ' geometry widens or heightens the copy.
                            Explodeetty.Add(lblMText)
                        Next

                    End If
                    ' Committed before measuring, so the entities are already in the database when
                    ' their extents are read.
                    trans.Commit()
                    '获得实体的长宽
                    Dim Pmin As Point3d
                    Dim Pmax As Point3d

                    ' If no entity had extents, GETENTbox leaves Pmin and Pmax untouched; both
                    ' start at (0,0,0) here, so Length and height come out as 0.
                    GETENTbox(Explodeetty, Pmin, Pmax)
                    Length = Pmax.X - Pmin.X
                    Dim Higth As Double = Pmax.Y - Pmin.Y
                    ' Only a taller copy raises Hightmax, which later sets how far the next row
                    ' drops.
                    If Higth > Hightmax Then
                        Hightmax = Higth
                    End If
                End Using

                ' Layout example with Count = 3, Spacing = 50, each copy 200 wide and 120 tall,
                ' starting at (0, 0): copies go at (0, 0), (250, 0), (500, 0), then the next row
                ' starts at (0, -170).
                number = number + 1
                If number = count Then
                    ' At the end of a row X goes back to the picked X, and Y drops by the tallest
                    ' height so far plus Spacing.
                    P1 = New Point3d(ppr.Value.X, P1.Y - Hightmax - Spacing, 0)
                    number = 0
                Else
                    ' Within a row the step uses the width of the copy just drawn, not the widest
                    ' one.
                    P1 = New Point3d(P1.X + Length + Spacing, P1.Y, 0)
                End If
                ' Moves to the next spreadsheet row for every variable at once.
                Linenumber = Linenumber + 1
            Loop

' It removes the working files and then calls
' Calculate.
vb:
            ' Reached when a blank cell ends the batch, or at once when patnameList is empty,
            ' since the loop body then never runs.
            System.IO.File.Delete(DWGPath)

            System.IO.File.Delete(Path.Combine(AppPath & "\Buckle\Buckle2\HDdata.xml"))
            Dim calc As New one
            calc.Calculate(KeyPath, mD8)
        End If

    End Sub


    ''' <summary>
    ''' Single-entity form of GETENTbox; it reports the entity's XY extents through Pmin and Pmax
    ''' with Z set to 0.
    ''' </summary>
    Public Function newGETentbox(ByVal ENT As Entity,
                       ByRef Pmin As Point3d,
                       ByRef Pmax As Point3d)
        ' 定义最小和最大坐标，初始化为极值
        Dim minPoint As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        ' Start values are the extremes so that the first real extents always replace them in the
        ' Min and Max below.
        Dim maxPoint As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim valid As Boolean = False ' 标记是否有有效的包围盒
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Try
            ' Entities without geometric extents throw an AutoCAD exception, which is caught so
            ' that valid stays False.
            Dim extents As Extents3d = ENT.GeometricExtents
            minPoint = New Point3d(Math.Min(minPoint.X, extents.MinPoint.X),
                                           Math.Min(minPoint.Y, extents.MinPoint.Y),
                                           Math.Min(minPoint.Z, extents.MinPoint.Z))
            maxPoint = New Point3d(Math.Max(maxPoint.X, extents.MaxPoint.X),
                                           Math.Max(maxPoint.Y, extents.MaxPoint.Y),
                                           Math.Max(maxPoint.Z, extents.MaxPoint.Z))
            valid = True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ' With no extents, Pmin is left at the largest doubles and Pmax at the smallest, so Pmax
        ' minus Pmin comes out hugely negative; callers should check for that.
        If Not valid Then
            Pmin = minPoint
            Pmax = maxPoint
            Return New Point3d() {}
        End If

        Dim box(3) As Point3d

        ' Z is dropped to 0 in both outputs, so only the XY box is reported.
        Pmin = New Point3d(minPoint.X, minPoint.Y, 0)
        Pmax = New Point3d(maxPoint.X, maxPoint.Y, 0)

        box(0) = New Point3d(minPoint.X, minPoint.Y, 0)
        box(1) = New Point3d(maxPoint.X, minPoint.Y, 0)
        box(2) = New Point3d(maxPoint.X, maxPoint.Y, 0)
        box(3) = New Point3d(minPoint.X, maxPoint.Y, 0)

        Return Nothing
    End Function


    ''' <summary>
    ''' Merges the extents of every entity in the list into one XY box, e.g. boxes (0,0)-(10,5) and
    ''' (8,-2)-(20,3) give Pmin (0,-2) and Pmax (20,5).
    ''' </summary>
    Public Function GETENTbox(ByVal ENTLIST As List(Of Entity),
                       ByRef Pmin As Point3d,
                       ByRef Pmax As Point3d)
        ' 定义最小和最大坐标，初始化为极值
        Dim minPoint As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Dim maxPoint As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim valid As Boolean = False ' 标记是否有有效的包围盒
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            ' Entities that throw on GeometricExtents are skipped, and the rest still form the
            ' box.
            For Each ent As Entity In ENTLIST
                Try
                    Dim extents As Extents3d = ent.GeometricExtents
                    minPoint = New Point3d(Math.Min(minPoint.X, extents.MinPoint.X),
                                           Math.Min(minPoint.Y, extents.MinPoint.Y),
                                           Math.Min(minPoint.Z, extents.MinPoint.Z))
                    maxPoint = New Point3d(Math.Max(maxPoint.X, extents.MaxPoint.X),
                                           Math.Max(maxPoint.Y, extents.MaxPoint.Y),
                                           Math.Max(maxPoint.Z, extents.MaxPoint.Z))
                    valid = True
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            Next
        End Using
        ' When no entity had extents, Pmin and Pmax are not assigned, so the caller keeps whatever
        ' values it passed in.
        If Not valid Then Return New Point3d() {}

        Dim box(3) As Point3d

        Pmin = New Point3d(minPoint.X, minPoint.Y, 0)
        Pmax = New Point3d(maxPoint.X, maxPoint.Y, 0)

        box(0) = New Point3d(minPoint.X, minPoint.Y, 0)
        box(1) = New Point3d(maxPoint.X, minPoint.Y, 0)
        box(2) = New Point3d(maxPoint.X, maxPoint.Y, 0)
        box(3) = New Point3d(minPoint.X, maxPoint.Y, 0)

        Return Nothing
    End Function

    ''' <summary>
    ''' Moves each end of a line on its own by the vectors of every region whose box holds that end,
    ''' so a line with one end inside is stretched rather than shifted.
    ''' </summary>
    Private Function pro_Line(ln As Autodesk.AutoCAD.DatabaseServices.Line, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.Line
        Dim p1, p2 As Point3d
        p1 = ln.StartPoint
        p2 = ln.EndPoint
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            ' The test uses the original end point, not p1, so moves already made do not change
            ' which regions match; overlapping regions add up, e.g. two matching vectors of (5, 0)
            ' move an end by (10, 0).
            If ln.StartPoint.X > min.X And ln.StartPoint.Y > min.Y And ln.StartPoint.X < max.X And ln.StartPoint.Y < max.Y Then
                ' Strict comparisons mean a point lying exactly on a box edge is not moved; a
                ' moved point gets Z = 0.
                p1 = New Point3d(p1.X + linea.vector.X, p1.Y + linea.vector.Y, 0)
            End If
            If ln.EndPoint.X > min.X And ln.EndPoint.Y > min.Y And ln.EndPoint.X < max.X And ln.EndPoint.Y < max.Y Then
                p2 = New Point3d(p2.X + linea.vector.X, p2.Y + linea.vector.Y, 0)
            End If
        Next
        ' The entity is changed in place; callers ignore the returned value.
        ln.StartPoint = p1
        ln.EndPoint = p2
        Return ln
    End Function

    ''' <summary>
    ''' Moves each vertex on its own, so vertices inside a region shift while the others stay,
    ''' changing the polyline's shape.
    ''' </summary>
    Private Function pro_Polyline(poly As Autodesk.AutoCAD.DatabaseServices.Polyline, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.Polyline

        Dim p1 As Point3d
        Dim ionta As Boolean
        For i = 0 To poly.NumberOfVertices - 1
            p1 = poly.GetPoint3dAt(i)
            ionta = False
            Dim vt As New Point2d(p1.X, p1.Y)
            For Each linea As jaldalor.Linear In Linear
                Dim max As Point3d = linea.max
                Dim min As Point3d = linea.min
                ' The test uses the original vertex p1 while vt builds up the moves, so the sum
                ' over all matching regions is applied once.
                If p1.X > min.X And p1.Y > min.Y And p1.X < max.X And p1.Y < max.Y Then
                    vt = New Point2d(vt.X + linea.vector.X, vt.Y + linea.vector.Y)
                    ionta = True
                End If
            Next
            If ionta = True Then
                ' Only vertices that matched at least one region are rewritten; SetPointAt changes
                ' the 2D position and leaves the elevation as it was.
                poly.SetPointAt(i, vt)
            End If
        Next

        Return poly
    End Function

    ''' <summary>
    ''' Only the centre is tested and moved, so the radius stays the same and a circle is shifted
    ''' whole, never reshaped.
    ''' </summary>
    Private Function pro_Circle(Circle As Autodesk.AutoCAD.DatabaseServices.Circle, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.Circle
        Dim cener As Point3d
        cener = Circle.Center
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If Circle.Center.X > min.X And Circle.Center.Y > min.Y And Circle.Center.X < max.X And Circle.Center.Y < max.Y Then
                cener = New Point3d(cener.X + linea.vector.X, cener.Y + linea.vector.Y, 0)
            End If

        Next
        Circle.Center = cener
        Return Circle
    End Function

    ''' <summary>
    ''' Only the centre moves; radius and start and end angles are kept, so the arc is shifted
    ''' without changing its span.
    ''' </summary>
    Private Function pro_Arc(arcEnt As Autodesk.AutoCAD.DatabaseServices.Arc, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.Arc
        Dim cener As Point3d
        cener = arcEnt.Center
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If arcEnt.Center.X > min.X And arcEnt.Center.Y > min.Y And arcEnt.Center.X < max.X And arcEnt.Center.Y < max.Y Then
                cener = New Point3d(cener.X + linea.vector.X, cener.Y + linea.vector.Y, 0)
            End If

        Next
        arcEnt.Center = cener
        Return arcEnt
    End Function

    ''' <summary>
    ''' Uses the text's Position as the single test point; the whole text shifts by the sum of the
    ''' matching vectors.
    ''' </summary>
    Private Function pro_DBText(DBTXT As Autodesk.AutoCAD.DatabaseServices.DBText, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.DBText
        Dim cener As Point3d
        cener = DBTXT.Position
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If DBTXT.Position.X > min.X And DBTXT.Position.Y > min.Y And DBTXT.Position.X < max.X And DBTXT.Position.Y < max.Y Then
                cener = New Point3d(cener.X + linea.vector.X, cener.Y + linea.vector.Y, 0)
            End If
        Next
        DBTXT.Position = cener
        Return DBTXT
    End Function

    ''' <summary>
    ''' Uses the MText location as the single test point and moves it by the summed vectors.
    ''' </summary>
    Private Function pro_MText(MTXT As Autodesk.AutoCAD.DatabaseServices.MText, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.MText
        Dim cener As Point3d
        cener = MTXT.Location
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If MTXT.Location.X > min.X And MTXT.Location.Y > min.Y And MTXT.Location.X < max.X And MTXT.Location.Y < max.Y Then
                cener = New Point3d(cener.X + linea.vector.X, cener.Y + linea.vector.Y, 0)
            End If
        Next
        MTXT.Location = cener
        Return MTXT
    End Function

    ''' <summary>
    ''' Each of the four defining points is tested and moved on its own, so a dimension with one
    ''' extension point inside a region is stretched and its measured value follows.
    ''' </summary>
    Private Function pro_Rotated(Dimens As Autodesk.AutoCAD.DatabaseServices.RotatedDimension, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.RotatedDimension
        Dim P1 As Point3d = Dimens.XLine1Point
        Dim P2 As Point3d = Dimens.XLine2Point
        Dim CenerTextPosition As Point3d = Dimens.TextPosition
        Dim CenerDimLinePoint As Point3d = Dimens.DimLinePoint
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If Dimens.XLine1Point.X > min.X And Dimens.XLine1Point.Y > min.Y And Dimens.XLine1Point.X < max.X And Dimens.XLine1Point.Y < max.Y Then
                P1 = New Point3d(P1.X + linea.vector.X, P1.Y + linea.vector.Y, 0)
            End If
            If Dimens.XLine2Point.X > min.X And Dimens.XLine2Point.Y > min.Y And Dimens.XLine2Point.X < max.X And Dimens.XLine2Point.Y < max.Y Then
                P2 = New Point3d(P2.X + linea.vector.X, P2.Y + linea.vector.Y, 0)
            End If
            If Dimens.TextPosition.X > min.X And Dimens.TextPosition.Y > min.Y And Dimens.TextPosition.X < max.X And Dimens.TextPosition.Y < max.Y Then
                CenerTextPosition = New Point3d(CenerTextPosition.X + linea.vector.X, CenerTextPosition.Y + linea.vector.Y, 0)
            End If
            If Dimens.DimLinePoint.X > min.X And Dimens.DimLinePoint.Y > min.Y And Dimens.DimLinePoint.X < max.X And Dimens.DimLinePoint.Y < max.Y Then
                CenerDimLinePoint = New Point3d(CenerDimLinePoint.X + linea.vector.X, CenerDimLinePoint.Y + linea.vector.Y, 0)
            End If
        Next
        Dimens.XLine1Point = P1
        Dimens.XLine2Point = P2
        Dimens.TextPosition = CenerTextPosition
        Dimens.DimLinePoint = CenerDimLinePoint
    End Function

    ''' <summary>
    ''' Same four-point handling as pro_Rotated, applied to an aligned dimension.
    ''' </summary>
    Private Function pro_Aligned(Dimens As Autodesk.AutoCAD.DatabaseServices.AlignedDimension, Linear As List(Of Linear)) As Autodesk.AutoCAD.DatabaseServices.AlignedDimension
        Dim P1 As Point3d = Dimens.XLine1Point
        Dim P2 As Point3d = Dimens.XLine2Point
        Dim CenerTextPosition As Point3d = Dimens.TextPosition
        Dim CenerDimLinePoint As Point3d = Dimens.DimLinePoint
        For Each linea As jaldalor.Linear In Linear
            Dim max As Point3d = linea.max
            Dim min As Point3d = linea.min
            If Dimens.XLine1Point.X > min.X And Dimens.XLine1Point.Y > min.Y And Dimens.XLine1Point.X < max.X And Dimens.XLine1Point.Y < max.Y Then
                P1 = New Point3d(P1.X + linea.vector.X, P1.Y + linea.vector.Y, 0)
            End If
            If Dimens.XLine2Point.X > min.X And Dimens.XLine2Point.Y > min.Y And Dimens.XLine2Point.X < max.X And Dimens.XLine2Point.Y < max.Y Then
                P2 = New Point3d(P2.X + linea.vector.X, P2.Y + linea.vector.Y, 0)
            End If
            If Dimens.TextPosition.X > min.X And Dimens.TextPosition.Y > min.Y And Dimens.TextPosition.X < max.X And Dimens.TextPosition.Y < max.Y Then
                CenerTextPosition = New Point3d(CenerTextPosition.X + linea.vector.X, CenerTextPosition.Y + linea.vector.Y, 0)
            End If
            If Dimens.DimLinePoint.X > min.X And Dimens.DimLinePoint.Y > min.Y And Dimens.DimLinePoint.X < max.X And Dimens.DimLinePoint.Y < max.Y Then
                CenerDimLinePoint = New Point3d(CenerDimLinePoint.X + linea.vector.X, CenerDimLinePoint.Y + linea.vector.Y, 0)
            End If
        Next
        Dimens.XLine1Point = P1
        Dimens.XLine2Point = P2
        Dimens.TextPosition = CenerTextPosition
        Dimens.DimLinePoint = CenerDimLinePoint
    End Function


End Class
