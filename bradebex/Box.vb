' Draws a flat layout of a rectangular box, with stepped strips on each side, into model space
' through the HDbox command. start goes on only when FindD8 returns 0. startRun then loads the
' dimensions either once from the Page19 values (getvalue) or as one Box per spreadsheet row
' (GETexlist). It asks for a point and calls type1 when R is 0, or type_R when R is positive and
' value2 does not exceed R. Those draw an inner rectangle, get the left and top geometry from
' helpers, then append it and mirror it to the right and bottom. Sheet_Metal.parameter must run
' first, since all styling reads it.
Imports valrirel
Imports jaldalor
Imports bradebex.SoftKey
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
''' <summary>
''' Each instance holds one box's dimensions. In batch mode GETexlist makes a fresh Box per row, so
''' the drawing methods always read the instance they are called on.
''' </summary>
Public Class Box
    ''' <summary>
    ''' Passed to FindD8 on every HDbox run; no other member of this class reads it.
    ''' </summary>
    Dim KeyPath As String
    Dim mD8 As New D8
    ''' <summary>
    ''' Zero selects type1 with square corners. A positive value selects type_R, which draws arcs of
    ''' this radius at the outline corners and shortens the inner rectangle sides by 2R.
    ''' </summary>
    Dim _R As Double
    Dim _Length As Double
    Dim _width As Double
    ''' <summary>
    ''' _value1 to _value4 are the depths of up to four successive strips out from each side. The
    ''' drawing helpers stop at the first of value2, value3 or value4 that is zero, while value1 is
    ''' always applied, even when it is zero.
    ''' </summary>
    Dim _value1 As Double
    Dim _value2 As Double
    Dim _value3 As Double
    Dim _value4 As Double
    ''' <summary>
    ''' Read only by GEIupandlower, where it sets the heights of the corner relief lines drawn for
    ''' type_R.
    ''' </summary>
    Dim _thickness As Double
    ''' <summary>
    ''' Used throughout as an offset. The inner rectangle is inset by it from the Length by width
    ''' outline, and each strip depth is reduced by CC or 2CC depending on whether a further strip
    ''' follows.
    ''' </summary>
    Dim _CC As Double
    Dim _type As Integer
    ''' <summary>
    ''' Label text placed at the box centre in batch mode. GETexlist falls back to the row counter
    ''' when the number cell is empty.
    ''' </summary>
    Dim _num As String
    ''' <summary>
    ''' Per-instance style settings. layerName1/2, acColor_JG/PC, Bylayer1/2 and Dash are read by
    ''' every drawing method, so parameter() must have run on this same instance first.
    ''' </summary>
    Public Sheet_Metal As New Sheet_Metal
    Public GT As New valrirel.GETvalue
    Property R() As Double
        Get
            R = _R
        End Get
        Set(ByVal value As Double)
            _R = value
        End Set
    End Property
    Property Length() As Double
        Get
            Length = _Length
        End Get
        Set(ByVal value As Double)
            _Length = value
        End Set
    End Property
    Property width() As Double
        Get
            width = _width
        End Get
        Set(ByVal value As Double)
            _width = value
        End Set
    End Property
    Property value1() As Double
        Get
            value1 = _value1
        End Get
        Set(ByVal value As Double)
            _value1 = value
        End Set
    End Property
    Property value2() As Double
        Get
            value2 = _value2
        End Get
        Set(ByVal value As Double)
            _value2 = value
        End Set
    End Property
    Property value3() As Double
        Get
            value3 = _value3
        End Get
        Set(ByVal value As Double)
            _value3 = value
        End Set
    End Property
    Property value4() As Double
        Get
            value4 = _value4
        End Get
        Set(ByVal value As Double)
            _value4 = value
        End Set
    End Property
    Property thickness() As Double
        Get
            thickness = _thickness
        End Get
        Set(ByVal value As Double)
            _thickness = value
        End Set
    End Property
    Property CC() As Double
        Get
            CC = _CC
        End Get
        Set(ByVal value As Double)
            _CC = value
        End Set
    End Property
    Property type() As Integer
        Get
            type = _type
        End Get
        Set(ByVal value As Integer)
            _type = value
        End Set
    End Property
    Property num() As String
        Get
            num = _num
        End Get
        Set(ByVal value As String)
            _num = value
        End Set
    End Property
    ''' <summary>
    ''' Fills the single-box dimensions from GT under Page19 with an empty second key, then loads
    ''' the style settings. Type arrives as a Double and CInt rounds it to the nearest integer, with
    ''' halves going to even, so 2.5 becomes 2.
    ''' </summary>
    Sub getvalue()
        R = GT.GETdouble("Page19", "", "R")
        Length = GT.GETdouble("Page19", "", "Length")
        width = GT.GETdouble("Page19", "", "Width")
        value1 = GT.GETdouble("Page19", "", "Value1")
        value2 = GT.GETdouble("Page19", "", "Value2")
        value3 = GT.GETdouble("Page19", "", "Value3")
        value4 = GT.GETdouble("Page19", "", "Value4")
        type = CInt(GT.GETdouble("Page19", "", "Type"))
        thickness = GT.GETdouble("Page19", "", "Thickness")
        CC = GT.GETdouble("Page19", "", "CC")
        Sheet_Metal.parameter()
    End Sub
    ''' <summary>
    ''' Entry point for the HDbox command. Drawing goes ahead only when FindD8 returns 0. Any other
    ''' result shows the error box, calls the WinForms Application.Exit and leaves without touching
    ''' the drawing.
    ''' </summary>
    <CommandMethod("HDbox")>
    Sub start()
        If mD8.FindD8(0, "YOUR_DONGLE_ID", KeyPath) <> 0 Then
            System.Windows.Forms.MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        startRun()
    End Sub
    ''' <summary>
    ''' What HDbox does once the key is found.
    ''' </summary>
    Public Sub startRun()
        ' EX chooses batch mode. True reads every box from the spreadsheet at Path; False uses
        ' this instance's own Page19 values. The flag is read once, and both branches below test
        ' the same value.
        Dim GTBOOL As Boolean = GT.GETBoolean("Page19", "", "EX")
        ' Stays empty in single mode; only the batch loop reads it.
        Dim SS As List(Of Box) = New List(Of Box)
        If GTBOOL = True Then
            SS = GETexlist()
        Else
            getvalue()
        End If

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Editor As Editor = doc.Editor
        Dim db As Database = doc.Database

        Dim pEx As New PromptPointOptions("请选择放置位置: ")
        ' If the pick is cancelled or fails, nothing is drawn and no transaction is opened.
        Dim opresult As PromptPointResult = Editor.GetPoint(pEx)
        If opresult.Status = PromptStatus.OK Then
            Dim startPoint As Point3d = opresult.Value
            If GTBOOL = True Then
                ' Boxes are placed left to right. Each one is centred on startPoint, which then
                ' moves right by twice that box's Length.
                For Each box In SS
                    ' Boxes made by GETexlist have not had parameter() called, so it is done here
                    ' before any entity is styled.
                    box.Sheet_Metal.parameter()
                    ' A box with a negative R, or with value2 greater than R, matches neither test
                    ' and gets no geometry. It still receives its label and its step along X.
                    If box.R = 0 Then
                        box.type1(db, startPoint)
                    End If
                    If box.R > 0 And box.value2 <= box.R Then
                        box.type_R(db, startPoint)
                    End If
                    Dim document As Document = Core.Application.DocumentManager.MdiActiveDocument
                    Dim database As Database = document.Database
                    ' The label goes in its own transaction after the geometry's transaction has
                    ' committed, so each box is committed in two steps.
                    Using tr As Transaction = db.TransactionManager.StartTransaction()
                        Dim blockTable As BlockTable = CType(tr.GetObject(database.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim blockTableRecord As BlockTableRecord = CType(tr.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        ' Text height is a third of the smaller side. For a 300 by 200 box it is
                        ' 200 / 3, about 66.7, centred on the placement point in colour index 1.
                        Dim lengthnum As Double = System.Math.Min(box.Length, box.width)
                        Dim acText As MText = New MText()
                        acText.Location = startPoint
                        acText.TextHeight = lengthnum / 3
                        acText.Contents = box.num
                        acText.Attachment = AttachmentPoint.MiddleCenter
                        acText.ColorIndex = 1
                        blockTableRecord.AppendEntity(acText)
                        tr.AddNewlyCreatedDBObject(acText, True)
                        tr.Commit()
                    End Using
                    ' With Length 300 the next centre is 600 units to the right. Y is kept and Z
                    ' is reset to 0, and the gap depends only on the current box's Length.
                    startPoint = New Point3d(startPoint.X + box.Length * 2, startPoint.Y, 0)

                Next
            End If
            ' Single mode draws only the geometry; no number label is added.
            If GTBOOL = False Then
                ' Same selection rule as the batch loop, applied to this instance's own values.
                If R = 0 Then
                    type1(db, startPoint)
                End If
                If R > 0 And value2 <= R Then
                    type_R(db, startPoint)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds one Box per spreadsheet row. Each of the ten headers in Title is located on its own
    ''' through GETexc, and row n of a column is read n rows below that header. Columns may
    ''' therefore sit anywhere, provided their data rows line up with the header offsets.
    ''' </summary>
    Private Function GETexlist() As List(Of Box)
        Dim box_list As List(Of Box) = New List(Of Box)
        ' Title order is the order of the Select Case below: index 0 fills num, 1 R, 2 Length, 3
        ' width, 4 to 7 value1 to value4, 8 thickness and 9 CC.
        Dim Title() As String = {"编号", "R", "长", "宽", "尺寸1", "尺寸2", "尺寸3", "尺寸4", "板厚", "系数"}
        Dim ex As New GETex
        ' Path under Page19 names the workbook and is passed with every cell read.
        Dim EXpath As String = GT.GETstring("Page19", "", "Path")
        Dim EXco As New List(Of EXc)
        For i As Integer = 0 To Title.Length - 1
            Dim col As EXc
            col = ex.GETexc(Title(i), EXpath)
            EXco.Add(col)
        Next
        ' row1 is the offset below each header and advances only when a row is kept. N1 counts
        ' loop passes and supplies the default number. Both therefore equal the 1-based data row.
        Dim row1, N1 As Integer
        row1 = 1
        N1 = 0
        Do
            N1 = N1 + 1
            Dim box As Box = New Box
            ' Counts the empty cells in this row; reaching 10 makes the row the end of the list.
            Dim CELLnull As Integer = 0
            For i As Integer = 0 To Title.Length - 1

                ' Read at the header's row plus row1, in the header's column. For example, a
                ' header on row 3 is read on row 4 for the first box and on row 5 for the second.
                Dim CELLstr As String = ex.GetCellValueByPosition(EXpath, EXco(i).ro + row1, EXco(i).co)
                If CELLstr = "" Then
                    CELLnull = CELLnull + 1
                ElseIf Not IsNumeric(CELLstr) And i < 10 And i > 0 Then
                    CELLnull = 10
                    Exit For
                End If
                Select Case i
                    Case 0
                        ' An empty number cell takes the pass count, so a third data row with no
                        ' number is labelled 3.
                        If Not CELLstr = "" Then
                            box.num = CELLstr
                        Else
                            box.num = CStr(N1)
                        End If
                    Case 1
                        If Not CELLstr = "" Then
                            ' Each numeric column falls back to the matching Page19 value when its
                            ' cell is empty, so a sheet may list only the dimensions that vary.
                            box.R = CDbl(CELLstr)
                        Else
                            box.R = GT.GETdouble("Page19", "", "R")
                        End If
                    Case 2
                        If Not CELLstr = "" Then
                            box.Length = CDbl(CELLstr)
                        Else
                            box.Length = GT.GETdouble("Page19", "", "Length")
                        End If
                    Case 3
                        If Not CELLstr = "" Then
                            box.width = CDbl(CELLstr)
                        Else
                            box.width = GT.GETdouble("Page19", "", "Width")
                        End If
                    Case 4
                        If Not CELLstr = "" Then
                            box.value1 = CDbl(CELLstr)
                        Else
                            box.value1 = GT.GETdouble("Page19", "", "Value1")
                        End If
                    Case 5
                        If Not CELLstr = "" Then
                            box.value2 = CDbl(CELLstr)
                        Else
                            box.value2 = GT.GETdouble("Page19", "", "Value2")
                        End If
                    Case 6
                        If Not CELLstr = "" Then
                            box.value3 = CDbl(CELLstr)
                        Else
                            box.value3 = GT.GETdouble("Page19", "", "Value3")
                        End If
                    Case 7
                        If Not CELLstr = "" Then
                            box.value4 = CDbl(CELLstr)
                        Else
                            box.value4 = GT.GETdouble("Page19", "", "Value4")
                        End If
                    Case 8
                        If Not CELLstr = "" Then
                            box.thickness = CDbl(CELLstr)
                        Else
                            box.thickness = GT.GETdouble("Page19", "", "Thickness")
                        End If
                    Case 9

                        If Not CELLstr = "" Then
                            box.CC = CDbl(CELLstr)
                        Else
                            box.CC = GT.GETdouble("Page19", "", "CC")
                        End If
                End Select
            Next
            ' Only a row with all ten cells empty, or with non-numeric text in columns 1 to 9,
            ' ends the list. Nothing else stops the Do loop. A partly empty row is kept and its
            ' blanks take the Page19 values.
            If CELLnull = 10 Then
                Exit Do
            End If
            ' Only rows that reach this point advance row1, so the next pass reads the row
            ' directly below.
            box_list.Add(box)
            row1 = row1 + 1
        Loop
        Return box_list
    End Function
    ''' <summary>
    ''' Square-cornered layout centred on startPoint. It draws the inner rectangle inset by CC on
    ''' all four sides, then the left and top strip geometry, mirroring each piece to the right and
    ''' bottom.
    ''' </summary>
    Sub type1(ByVal db As Database, ByVal startPoint As Point3d)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        Using Trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blockTable As BlockTable = Trans.GetObject(database.BlockTableId, OpenMode.ForRead)
            Dim blockTableRecord As BlockTableRecord = Trans.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim STL As Point3d
            Dim ENL As Point3d
            ' With startPoint (0,0), Length 300, width 200 and CC 1, the left inner line runs at x
            ' = -149 from y = 99 down to y = -99.
            STL = New Point3d(startPoint.X - (Length / 2) + CC, startPoint.Y + (width / 2) - CC, 0)
            ENL = New Point3d(startPoint.X - (Length / 2) + CC, startPoint.Y - (width / 2) + CC, 0)
            Dim leftline As Line = New Line(STL, ENL)
            ' Inner rectangle lines sit on layerName2. Colour and linetype are set only when
            ' Bylayer2 is off: ACAD_ISO03W100 when Dash is on, Continuous otherwise.
            leftline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                leftline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    leftline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    leftline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(leftline)
            Trans.AddNewlyCreatedDBObject(leftline, True)
            Dim STR As Point3d
            Dim ENR As Point3d
            ' The right inner line mirrors the left one, at x = 149 in the example.
            STR = New Point3d(startPoint.X + (Length / 2) - CC, startPoint.Y + (width / 2) - CC, 0)
            ENR = New Point3d(startPoint.X + (Length / 2) - CC, startPoint.Y - (width / 2) + CC, 0)
            Dim rightline As Line = New Line(STR, ENR)
            rightline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                rightline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    rightline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    rightline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(rightline)
            Trans.AddNewlyCreatedDBObject(rightline, True)

            Dim STU As Point3d
            Dim ENU As Point3d
            ' STU equals STL and ENU lies level with it on the right, so the top line joins the
            ' upper ends of the side lines, along y = 99 from x = -149 to 149 in the example.
            STU = New Point3d(startPoint.X - (Length / 2) + CC, startPoint.Y + (width / 2) - CC, 0)
            ENU = New Point3d(startPoint.X + (Length / 2) - CC, startPoint.Y + (width / 2) - CC, 0)
            Dim Upline As Line = New Line(STU, ENU)
            Upline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                Upline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    Upline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    Upline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(Upline)
            Trans.AddNewlyCreatedDBObject(Upline, True)

            Dim STD As Point3d
            Dim ENDown As Point3d
            ' The bottom line, at y = -99 in the example, closes the rectangle.
            STD = New Point3d(startPoint.X - (Length / 2) + CC, startPoint.Y - (width / 2) + CC, 0)
            ENDown = New Point3d(startPoint.X + (Length / 2) - CC, startPoint.Y - (width / 2) + CC, 0)
            Dim Downline As Line = New Line(STD, ENDown)
            Downline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                Downline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    Downline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    Downline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(Downline)
            Trans.AddNewlyCreatedDBObject(Downline, True)
            '左侧边
            Dim LineListleft As List(Of Line) = ty1_leftandright(STL, ENL)
            ' The helper returns lines not yet in the database. Each is appended, then a clone is
            ' mirrored across the vertical line x = startPoint.X, the plane through that X with
            ' its normal along the X axis. This makes the right side, which is never computed
            ' directly.
            For Each item As Line In LineListleft
                blockTableRecord.AppendEntity(item)
                Trans.AddNewlyCreatedDBObject(item, True)
                Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(startPoint.X, 0, 0), Vector3d.XAxis))
                Dim clones As Entity = item.Clone()
                clones.TransformBy(mt)
                blockTableRecord.AppendEntity(clones)
                Trans.AddNewlyCreatedDBObject(clones, True)
            Next

            '上侧边
            Dim LinelistUp As List(Of Line) = ty1_upandlower(STU, ENU)
            ' Top strips are mirrored across the horizontal line y = startPoint.Y to produce the
            ' bottom side.
            For Each item As Line In LinelistUp
                blockTableRecord.AppendEntity(item)
                Trans.AddNewlyCreatedDBObject(item, True)
                Dim py As Double = startPoint.Y
                Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(0, py, 0), Vector3d.YAxis))
                Dim clones As Entity = item.Clone()
                clones.TransformBy(mt)
                blockTableRecord.AppendEntity(clones)
                Trans.AddNewlyCreatedDBObject(clones, True)
            Next
            ' Nothing reaches the drawing until this commit. An exception before it disposes the
            ' transaction uncommitted, which drops every line of this box.
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Builds the left-side strips for type1, moving out toward -X by one strip per case. ST and EN
    ''' track the ends of the connecting lines, ST1 and EN1 the ends of the current strip line; both
    ''' carry into the next case. A strip line goes on layer 1 with colour JG when it is the last
    ''' one, and otherwise on layer 2 like the inner rectangle.
    ''' </summary>
    Function ty1_leftandright(ByVal ST As Point3d, ByVal EN As Point3d) As List(Of Line)
        Dim Lines As New List(Of Line)
        Dim ST1 As Point3d = ST
        Dim EN1 As Point3d = EN
        For Lnum As Integer = 0 To 3
            Select Case Lnum
                Case 0
                    Dim L As Double
                    ' The strip is narrowed by 2CC when another strip follows and by CC when it is
                    ' the last. With CC 1, value1 50 and value2 20, L is 2 and the strip line
                    ' moves from x = -149 to x = -197.
                    If value2 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If

                    ST1 = New Point3d(ST1.X - value1 + L, ST1.Y, 0)
                    EN1 = New Point3d(EN1.X - value1 + L, EN1.Y, 0)
                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    ' The strip lines here always get an explicit colour and linetype, whatever
                    ' Bylayer1 and Bylayer2 hold.
                    If value2 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    Dim L0 As Double
                    If value2 > 0 Then
                        L0 = CC * 2
                    Else
                        L0 = CC
                    End If
                    ' Connecting lines join the previous ends to this strip at the same Y, for
                    ' example from (-149, 99) to (-197, 99). Their ends become the starting points
                    ' for case 1, since L0 equals L here.
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X - value1 + L0, ST.Y, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X - value1 + L0, EN.Y, 0))
                    Lines.Add(EN0Line)
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                    ST0Line.Layer = Sheet_Metal.layerName1
                    ' Connecting lines are always on layerName1, but they get an explicit colour
                    ' and linetype only when Bylayer1 is off.
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                Case 1
                    ' A zero value2 ends the left side after one strip.
                    If value2 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value3 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    ' The second strip is moved out and also pulled in by value2 - L at both ends,
                    ' giving 45-degree corners. With value2 20, value3 0 and CC 1 (L = 1), ST1
                    ' goes from (-197, 99) to (-216, 80) and EN1 from (-197, -99) to (-216, -80).
                    ST1 = New Point3d(ST1.X - value2 + L, ST1.Y - value2 + L, 0)
                    EN1 = New Point3d(EN1.X - value2 + L, EN1.Y + value2 - L, 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    If value3 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    ' The diagonals always use CC. When a third strip follows (L = 2CC), each
                    ' diagonal ends CC away from the strip line's end in both X and Y; with no
                    ' third strip the two meet exactly.
                    Dim L0 As Double
                    L0 = CC
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X - value2 + L0, ST.Y - value2 + L0, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X - value2 + L0, EN.Y + value2 - L0, 0))
                    Lines.Add(EN0Line)
                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                    ' ST and EN now sit at the diagonal ends, which case 2 starts from.
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                Case 2
                    If value3 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value4 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    ' l4 pulls the last strip's ends in vertically by CC when no fourth strip
                    ' follows. Otherwise the strip keeps the Y of the previous strip line.
                    Dim l4 As Double
                    If value4 = 0 Then
                        l4 = CC
                    Else
                        l4 = 0
                    End If
                    ST1 = New Point3d(ST1.X - value3 + L, ST1.Y - l4, 0)
                    EN1 = New Point3d(EN1.X - value3 + L, EN1.Y + l4, 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    If value4 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    Dim L0 As Double
                    If value4 > 0 Then
                        L0 = CC
                    Else
                        L0 = CC * 2
                    End If
                    ' Horizontal connecting lines run from the diagonal ends. With L0 and l4
                    ' together, the end lands on ST1.X when value4 is 0 (2CC - 2CC) or CC to the
                    ' right of it when value4 is positive (CC - 0).
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST1.X + L0 - (l4 * 2), ST.Y, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN1.X + L0 - (l4 * 2), EN.Y, 0))
                    Lines.Add(EN0Line)
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                Case 3
                    If value4 = 0 Then
                        Exit For
                    End If

                    ' The fourth strip reaches past the connecting ends by value4 vertically, from
                    ' ST.Y + value4 down to EN.Y - value4. It is therefore longer than the
                    ' previous strip and is always the final edge.
                    ST1 = New Point3d(ST1.X - value4 + CC, ST.Y + (value4), 0)
                    EN1 = New Point3d(EN1.X - value4 + CC, EN.Y - (value4), 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)

                    line.Layer = Sheet_Metal.layerName1
                    line.ColorIndex = Sheet_Metal.acColor_JG
                    line.Linetype = "Continuous"


                    Dim L0 As Double
                    L0 = CC
                    ' These connecting lines run diagonally from ST and EN to the ends of the
                    ' final strip line, not horizontally as in case 2.
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST1.X, ST.Y + (value4), 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN1.X, EN.Y - (value4), 0))
                    Lines.Add(EN0Line)

                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
            End Select

        Next
        ' None of the returned lines is in the database yet; the caller must append them and add
        ' them to its transaction.
        Return Lines
    End Function
    ''' <summary>
    ''' Top-side counterpart of ty1_leftandright for type1. Each strip moves up by its value less L,
    ''' with the same stop rule, layer choice and CC handling. ST and EN start at the left and right
    ''' ends of the inner top line.
    ''' </summary>
    Function ty1_upandlower(ByVal ST As Point3d, ByVal EN As Point3d) As List(Of Line)
        Dim Lines As New List(Of Line)
        Dim ST1 As Point3d = ST
        Dim EN1 As Point3d = EN
        For Lnum As Integer = 0 To 3
            Select Case Lnum
                Case 0
                    Dim L As Double
                    If value2 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If

                    ' With CC 1, value1 50 and value2 20, the first strip line moves from y = 99
                    ' to y = 147 across the full top width.
                    ST1 = New Point3d(ST1.X, ST1.Y + value1 - L, 0)
                    EN1 = New Point3d(EN1.X, EN1.Y + value1 - L, 0)
                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    If value2 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    Dim L0 As Double
                    If value2 > 0 Then
                        L0 = CC * 2
                    Else
                        L0 = CC
                    End If
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X, ST.Y + value1 - L0, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X, EN.Y + value1 - L0, 0))
                    Lines.Add(EN0Line)
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                Case 1
                    If value2 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value3 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    ' The second strip moves up by value2 - L and in along X by the same amount at
                    ' each end, ST1 to the right and EN1 to the left, forming the 45-degree
                    ' corners.
                    ST1 = New Point3d(ST1.X + value2 - L, ST1.Y + value2 - L, 0)
                    EN1 = New Point3d(EN1.X - value2 + L, EN1.Y + value2 - L, 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    If value3 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    Dim L0 As Double
                    L0 = CC
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X + value2 - L0, ST.Y + value2 - L0, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X - value2 + L0, EN.Y + value2 - L0, 0))
                    Lines.Add(EN0Line)
                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                Case 2
                    If value3 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value4 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    Dim l4 As Double
                    If value4 = 0 Then
                        l4 = CC
                    Else
                        l4 = 0
                    End If
                    ' l4 pulls both ends in along X by CC when no fourth strip follows. The
                    ' vertical connecting lines then end at ST1.Y when value4 is 0, or CC below it
                    ' when value4 is positive.
                    ST1 = New Point3d(ST1.X + l4, ST1.Y + value3 - L, 0)
                    EN1 = New Point3d(EN1.X - l4, EN1.Y + value3 - L, 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)
                    If value4 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If

                    Dim L0 As Double
                    If value4 > 0 Then
                        L0 = CC
                    Else
                        L0 = CC * 2
                    End If
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X, ST1.Y - L0 + (l4 * 2), 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X, EN1.Y - L0 + (l4 * 2), 0))
                    Lines.Add(EN0Line)
                    ST = ST0Line.EndPoint
                    EN = EN0Line.EndPoint
                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
                Case 3
                    If value4 = 0 Then
                        Exit For
                    End If

                    ' The fourth top strip is wider than the connecting ends by value4 on each
                    ' side, from ST.X - value4 to EN.X + value4, and rises by value4 - CC.
                    ST1 = New Point3d(ST.X - value4, ST1.Y + value4 - CC, 0)
                    EN1 = New Point3d(EN.X + value4, EN1.Y + value4 - CC, 0)

                    Dim line As Line = New Line(ST1, EN1)
                    Lines.Add(line)

                    line.Layer = Sheet_Metal.layerName1
                    line.ColorIndex = Sheet_Metal.acColor_JG
                    line.Linetype = "Continuous"


                    Dim L0 As Double
                    L0 = CC
                    ' The connecting lines run diagonally from ST and EN out to the ends of the
                    ' final strip line.
                    Dim ST0Line As Line = New Line(ST, New Point3d(ST.X - value4, ST1.Y, 0))
                    Lines.Add(ST0Line)

                    Dim EN0Line As Line = New Line(EN, New Point3d(EN.X + value4, EN1.Y, 0))
                    Lines.Add(EN0Line)

                    ST0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        ST0Line.ColorIndex = Sheet_Metal.acColor_JG
                        ST0Line.Linetype = "Continuous"
                    End If
                    EN0Line.Layer = Sheet_Metal.layerName1
                    If Not Sheet_Metal.Bylayer1 Then
                        EN0Line.ColorIndex = Sheet_Metal.acColor_JG
                        EN0Line.Linetype = "Continuous"
                    End If
            End Select

        Next
        Return Lines
    End Function

    '-------------------------------------------------------
    Public Sub type_R(ByVal db As Database, ByVal startPoint As Point3d)
        ' Rounded-corner layout, used when R is positive and value2 does not exceed R. Structured
        ' like type1, but the inner side lines stop R short of each corner so that GEILeftandRight
        ' and GEIupandlower can fill the corners with arcs and relief lines.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim database As Database = doc.Database
        Using Trans As Transaction = db.TransactionManager.StartTransaction()
            Dim blockTable As BlockTable = Trans.GetObject(database.BlockTableId, OpenMode.ForRead)
            Dim blockTableRecord As BlockTableRecord = Trans.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Lfilet As Double
            Dim Wfilet As Double
            ' Lfilet and Wfilet are the straight lengths left after removing R at each end; Length
            ' 300, width 200 and R 10 give 280 and 180.
            Lfilet = Length - R * 2
            Wfilet = width - R * 2
            Dim STL As Point3d
            Dim ENL As Point3d
            ' The left inner line stays CC inside the outline but spans only Wfilet. With
            ' startPoint at the origin and CC 1 it runs at x = -149 from y = 90 to -90.
            STL = New Point3d(startPoint.X - Length / 2 + CC, startPoint.Y + Wfilet / 2, 0)
            ENL = New Point3d(startPoint.X - Length / 2 + CC, startPoint.Y - Wfilet / 2, 0)
            Dim leftline As Line = New Line(STL, ENL)
            leftline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                leftline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    leftline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    leftline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(leftline)
            Trans.AddNewlyCreatedDBObject(leftline, True)


            Dim STR As Point3d
            Dim ENR As Point3d
            STR = New Point3d(startPoint.X + Length / 2 - CC, startPoint.Y + Wfilet / 2, 0)
            ENR = New Point3d(startPoint.X + Length / 2 - CC, startPoint.Y - Wfilet / 2, 0)
            Dim rightline As Line = New Line(STR, ENR)
            rightline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                rightline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    rightline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    rightline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(rightline)
            Trans.AddNewlyCreatedDBObject(rightline, True)
            Dim STU As Point3d
            Dim ENU As Point3d
            ' The top inner line spans only Lfilet, at y = 99 from x = -140 to 140 in the example.
            STU = New Point3d(startPoint.X - Lfilet / 2, startPoint.Y + width / 2 - CC, 0)
            ENU = New Point3d(startPoint.X + Lfilet / 2, startPoint.Y + width / 2 - CC, 0)
            Dim Upline As Line = New Line(STU, ENU)
            Upline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                Upline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    Upline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    Upline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(Upline)
            Trans.AddNewlyCreatedDBObject(Upline, True)
            Dim STD As Point3d
            Dim ENDown As Point3d
            STD = New Point3d(startPoint.X - Lfilet / 2, startPoint.Y - width / 2 + CC, 0)
            ENDown = New Point3d(startPoint.X + Lfilet / 2, startPoint.Y - width / 2 + CC, 0)
            Dim Downline As Line = New Line(STD, ENDown)
            Downline.Layer = Sheet_Metal.layerName2
            If Not Sheet_Metal.Bylayer2 Then
                Downline.ColorIndex = Sheet_Metal.acColor_PC
                If Sheet_Metal.Dash Then
                    Downline.Linetype = "ACAD_ISO03W100"
                End If
                If Not Sheet_Metal.Dash Then
                    Downline.Linetype = "Continuous"
                End If
            End If
            blockTableRecord.AppendEntity(Downline)
            Trans.AddNewlyCreatedDBObject(Downline, True)
            '(左右两边的线)
            Dim Listleft As List(Of Entity) = GEILeftandRight(startPoint, STL, ENL)
            ' Each left-side strip and corner piece is added and mirrored across x = startPoint.X
            ' to form the right side, as in type1.
            For Each line As Entity In Listleft
                blockTableRecord.AppendEntity(line)
                Trans.AddNewlyCreatedDBObject(line, True)
                Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(startPoint.X, 0, 0), Vector3d.XAxis))
                Dim clones As Entity = line.Clone()
                clones.TransformBy(mt)
                blockTableRecord.AppendEntity(clones)
                Trans.AddNewlyCreatedDBObject(clones, True)
            Next
            '上侧边
            Dim ListupandLower As List(Of Entity) = GEIupandlower(startPoint, STU, ENU)
            ' Top-side entities are mirrored across y = startPoint.Y. GEIupandlower has already
            ' mirrored its corner lines left to right, so this yields all four corners.
            For Each Line As Entity In ListupandLower
                blockTableRecord.AppendEntity(Line)
                Trans.AddNewlyCreatedDBObject(Line, True)
                Dim py As Double = startPoint.Y
                Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(0, py, 0), Vector3d.YAxis))
                Dim clones As Entity = Line.Clone()
                clones.TransformBy(mt)
                blockTableRecord.AppendEntity(clones)
                Trans.AddNewlyCreatedDBObject(clones, True)
            Next
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Left side for type_R. Up to four straight strip lines, each shifted further left by its
    ''' value less L, all keep the Y span of the shortened inner line. They are followed by the
    ''' top-left and bottom-left corner arcs and their connectors. The stop rule and layer choice
    ''' match ty1_leftandright, and the pieces for the second bend are added only when value2 is
    ''' positive.
    ''' </summary>
    Private Function GEILeftandRight(ByVal startPoint As Point3d, ByVal st As Point3d, ByVal en As Point3d) As List(Of Entity)
        Dim Entitys As New List(Of Entity)
        For Lnum As Integer = 0 To 3
            Select Case Lnum
                Case 0
                    Dim L As Double
                    L = CC * 2
                    If value2 = 0 Then
                        L = CC
                    End If
                    ' With STL at (-149, 90), value1 50, value2 4 and CC 1, L is 2 and the first
                    ' line runs at x = -197 from y = 90 to -90.
                    st = New Point3d(st.X - value1 + L, st.Y, 0)
                    en = New Point3d(en.X - value1 + L, en.Y, 0)

                    Dim line As Line = New Line(st, en)
                    If value2 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"

                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 1
                    If value2 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    L = CC * 2
                    If value3 = 0 Then
                        L = CC
                    End If
                    ' Unlike type1, later strips here are not pulled in; they keep the same Y
                    ' span.
                    st = New Point3d(st.X - value2 + L, st.Y, 0)
                    en = New Point3d(en.X - value2 + L, en.Y, 0)
                    Dim line As Line = New Line(st, en)
                    If value3 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 2
                    If value3 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    L = CC * 2
                    If value4 = 0 Then
                        L = CC
                    End If
                    st = New Point3d(st.X - value3 + L, st.Y, 0)
                    en = New Point3d(en.X - value3 + L, en.Y, 0)
                    Dim line As Line = New Line(st, en)
                    If value4 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 3
                    If value4 = 0 Then
                        Exit For
                    End If
                    st = New Point3d(st.X - value4 + CC, st.Y, 0)
                    en = New Point3d(en.X - value4 + CC, en.Y, 0)
                    Dim line As Line = New Line(st, en)
                    line.Layer = Sheet_Metal.layerName1
                    line.ColorIndex = Sheet_Metal.acColor_JG
                    line.Linetype = "Continuous"
                    Entitys.Add(line)
            End Select
        Next
        Dim stc As Point3d
        ' stc is the centre of the outline's top-left corner, (-140, 90) for a 300 by 200 box at
        ' the origin with R 10. The arc from 90 to 180 degrees runs from (-140, 100) to (-150,
        ' 90), ending level with the top of the shortened inner line.
        stc = New Point3d(startPoint.X - Length / 2 + R, startPoint.Y + width / 2 - R, 0)

        Dim leftUp As Arc = New Arc(stc, R, Math.PI / 2, Math.PI)
        Entitys.Add(leftUp)
        Dim pys As Double
        pys = startPoint.Y
        ' Mirroring across y = startPoint.Y gives the bottom-left arc. Its StartPoint is the
        ' mirror of leftUp.EndPoint, (-150, -90) in the example.
        Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(0, pys, 0), Vector3d.YAxis))
        Dim clones As Arc = leftUp.Clone()
        clones.TransformBy(mt)
        Entitys.Add(clones)
        Dim Pysx As Double
        ' Pysx places a second mirror line to the left of the corner, so the mirrored arc clonesx
        ' starts value1 - 4CC further left. With value1 50 and CC 1, Pysx = -150 - 23 = -173,
        ' clonesx is centred at (-206, 90) and starts at (-196, 90).
        Pysx = leftUp.EndPoint.X - (value1 - CC * 4) / 2
        Dim mtx As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(Pysx, 0, 0), Vector3d.XAxis))
        Dim clonesx As Arc = leftUp.Clone()
        clonesx.TransformBy(mtx)
        Dim pys2 As Double
        pys2 = startPoint.Y
        Dim mty As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(0, pys2, 0), Vector3d.YAxis))
        ' clonesy is clonesx mirrored down to the bottom. Its EndPoint, (-196, -90) in the
        ' example, is the target of the lower joining line.
        Dim clonesy As Arc = clonesx.Clone()
        clonesy.TransformBy(mty)
        ' The second pair of arcs is kept only when a second strip exists.
        If value2 > 0 Then
            Entitys.Add(clonesx)
            Entitys.Add(clonesy)
        End If

        Dim clonesx2 As Point3d
        clonesx2 = clonesx.StartPoint
        Dim clonesy2 As Point3d
        clonesy2 = clonesy.EndPoint
        ' Without a second strip, the joining lines run straight to the end of the last strip line
        ' instead of to clonesx and clonesy.
        If value2 = 0 Then
            clonesx2 = st
            clonesy2 = en
        End If
        ' Lefttopline joins the top-left arc to clonesx at the same Y. Righttopline does the same
        ' for the bottom-left pair, for example from (-150, -90) to (-196, -90).
        Dim Lefttopline As Line = New Line(leftUp.EndPoint, clonesx2)
        Entitys.Add(Lefttopline)
        Dim Righttopline As Line = New Line(clones.StartPoint, clonesy2)
        Entitys.Add(Righttopline)
        ' From the outer end of clonesx comes a vertical drop of value2, then an arc of radius R -
        ' value2; type_R's precondition value2 <= R keeps that radius at zero or more. With value2
        ' 4 the drop ends at (-206, 96), and the arc is centred at (-206, 90) with radius 6,
        ' starting at (-200, 90).
        Dim LeftUpArcEnLine As Line = New Line(clonesx.EndPoint, New Point3d(clonesx.EndPoint.X, clonesx.EndPoint.Y - value2, 0))
        Dim RightUpArcEnline As Line = New Line(clonesy.StartPoint, New Point3d(clonesy.StartPoint.X, clonesy.StartPoint.Y + value2, 0))
        Dim Lc1 As Point3d = New Point3d(LeftUpArcEnLine.EndPoint.X, LeftUpArcEnLine.EndPoint.Y - (R - value2), 0)
        Dim LeftUpArcEnArc As Arc = New Arc(Lc1, R - value2, 0, Math.PI / 2)
        Dim Rc1 As Point3d = New Point3d(RightUpArcEnline.EndPoint.X, RightUpArcEnline.EndPoint.Y + (R - value2), 0)
        Dim RightUpArcEnArc As Arc = New Arc(Rc1, R - value2, -Math.PI / 2, 0)
        ' The lower connectors run from the small arcs to st and en, which after the loop hold the
        ' ends of the last strip line drawn.
        Dim LeftDowmLine As Line = New Line(LeftUpArcEnArc.StartPoint, st)
        Dim RightDowmLine As Line = New Line(RightUpArcEnArc.EndPoint, en)
        If value2 > 0 Then
            Entitys.Add(LeftUpArcEnLine)
            Entitys.Add(RightUpArcEnline)
            Entitys.Add(LeftDowmLine)
            Entitys.Add(RightDowmLine)
            Entitys.Add(LeftUpArcEnArc)
            Entitys.Add(RightUpArcEnArc)
        End If
        ' Styling covers all twelve corner pieces, including those not added when value2 is 0;
        ' only the pieces in Entitys reach the drawing.
        For Each piece As Entity In New Entity() {leftUp, clones, clonesx, clonesy, Lefttopline, Righttopline, LeftUpArcEnLine, RightUpArcEnline, LeftUpArcEnArc, RightUpArcEnArc, LeftDowmLine, RightDowmLine}
            piece.Layer = Sheet_Metal.layerName1
            piece.ColorIndex = Sheet_Metal.acColor_JG
            piece.Linetype = "Continuous"
        Next
        Return Entitys
    End Function
    ''' <summary>
    ''' Top side for type_R. Straight strip lines step up, then a corner relief outline follows
    ''' whose horizontal runs use quarter-circle arc lengths of R and R - value2. That outline is
    ''' mirrored left to right inside this method, before the caller mirrors everything downward.
    ''' </summary>
    Private Function GEIupandlower(ByVal startPoint As Point3d, ByVal st As Point3d, ByVal en As Point3d) As List(Of Entity)
        Dim Entitys As New List(Of Entity)
        ' st1 and en1 lift the inner top line by CC back onto the outline's top edge, (-140, 100)
        ' and (140, 100) in the example.
        Dim st1 As Point3d = New Point3d(st.X, st.Y + CC, 0)
        Dim en1 As Point3d = New Point3d(en.X, en.Y + CC, 0)
        For Lnum As Integer = 0 To 3
            Select Case Lnum
                Case 0
                    Dim L As Double
                    L = CC * 2
                    If value2 = 0 Then
                        L = CC
                    End If
                    ' Each strip keeps the full Lfilet width and rises by its value less L. With
                    ' value1 50, value2 4 and CC 1, the first line is at y = 99 + 48 = 147.
                    st = New Point3d(st.X, st.Y + value1 - L, 0)
                    en = New Point3d(en.X, en.Y + value1 - L, 0)

                    Dim line As Line = New Line(st, en)
                    If value2 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 1
                    If value2 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value3 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    st = New Point3d(st.X, st.Y + value2 - L, 0)
                    en = New Point3d(en.X, en.Y + value2 - L, 0)
                    Dim line As Line = New Line(st, en)
                    If value3 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 2
                    If value3 = 0 Then
                        Exit For
                    End If
                    Dim L As Double
                    If value4 > 0 Then
                        L = CC * 2
                    Else
                        L = CC
                    End If
                    st = New Point3d(st.X, st.Y + value3 - L, 0)
                    en = New Point3d(en.X, en.Y + value3 - L, 0)
                    Dim line As Line = New Line(st, en)
                    If value4 = 0 Then
                        line.Layer = Sheet_Metal.layerName1
                        line.ColorIndex = Sheet_Metal.acColor_JG
                        line.Linetype = "Continuous"
                    Else
                        line.Layer = Sheet_Metal.layerName2
                        line.ColorIndex = Sheet_Metal.acColor_PC
                        If Sheet_Metal.Dash Then
                            line.Linetype = "ACAD_ISO03W100"
                        End If
                        If Not Sheet_Metal.Dash Then
                            line.Linetype = "Continuous"
                        End If
                    End If
                    Entitys.Add(line)
                Case 3
                    If value4 = 0 Then
                        Exit For
                    End If
                    st = New Point3d(st.X, st.Y + value4 - CC, 0)
                    en = New Point3d(en.X, en.Y + value4 - CC, 0)
                    Dim line As Line = New Line(st, en)
                    line.Layer = Sheet_Metal.layerName1
                    line.ColorIndex = Sheet_Metal.acColor_JG
                    line.Linetype = "Continuous"
                    Entitys.Add(line)
            End Select
        Next

        ' arclong is a quarter of the circumference of radius R, about 15.71 for R 10. arclong2
        ' uses R - value2 instead, giving about 9.42 for a radius of 6, and the clamp keeps it
        ' from going negative.
        Dim arclong As Double = R * Math.PI * 2 / 4
        Dim arclong2 As Double = (R - value2) * Math.PI * 2 / 4
        If arclong2 < 0 Then
            arclong2 = 0
        End If
        '上面的R线
        Dim LineR1 As Line
        ' LineR1 sits thickness - 2CC above the outline edge and extends left by arclong. With
        ' thickness 1.5 and CC 1 it runs at y = 100.5 from x = -140 to about -155.71; LineR3 joins
        ' it to st1.
        LineR1 = New Line(New Point3d(st1.X, st1.Y + (thickness - CC * 2), 0), New Point3d(st1.X - arclong, st1.Y + (thickness - CC * 2), 0))
        Entitys.Add(LineR1)
        Dim LineR3 As Line = New Line(st1, LineR1.StartPoint)
        Entitys.Add(LineR3)
        Dim R3Hei As Double
        R3Hei = thickness
        ' R3Hei doubles when a second strip exists. LineR2UP rises by value1 - R3Hei, 50 - 3 = 47
        ' in the example, to y = 147.5, and LineR2 returns right to x = st1.X.
        If value2 > 0 Then
            R3Hei = thickness * 2
        End If
        Dim LineR2UP As Line = New Line(LineR1.EndPoint, New Point3d(LineR1.EndPoint.X, LineR1.EndPoint.Y + (value1 - R3Hei), 0))
        Entitys.Add(LineR2UP)
        Dim LineR2 As Line = New Line(LineR2UP.EndPoint, New Point3d(LineR1.StartPoint.X, LineR2UP.EndPoint.Y, 0))
        Entitys.Add(LineR2)
        ' LineR3_2 starts above LineR2's end by value2 - 2CC + 2(thickness - CC), which is 4 - 2 +
        ' 1 = 3 in the example, and runs left by arclong2.
        Dim LineR3_2 As Line = New Line(New Point3d(LineR2.EndPoint.X, LineR2.EndPoint.Y + (value2 - CC * 2 + (thickness - CC) * 2), 0), New Point3d(LineR2.EndPoint.X - arclong2, LineR2.EndPoint.Y + (value2 - CC * 2 + (thickness - CC) * 2), 0))
        Dim R4Hei As Double
        R4Hei = thickness
        If value4 > 0 Then
            R4Hei = thickness * 2
        End If
        ' LineR4UP rises by value3 less thickness, with thickness doubled when a fourth strip
        ' exists. LineR4 then runs across to st.X, the end of the last strip line drawn.
        Dim LineR4UP As Line = New Line(LineR3_2.EndPoint, New Point3d(LineR3_2.EndPoint.X, LineR3_2.EndPoint.Y + (value3 - R4Hei), 0))
        Dim LineR4 As Line = New Line(LineR4UP.EndPoint, New Point3d(st.X, LineR4UP.EndPoint.Y, 0))
        Dim LineR4_1 As Line = New Line(LineR2.EndPoint, LineR3_2.StartPoint)
        ' The second relief step is drawn only when a third strip exists.
        If value3 > 0 Then
            Entitys.Add(LineR3_2)
            Entitys.Add(LineR4UP)
            Entitys.Add(LineR4)
            Entitys.Add(LineR4_1)
        End If

        Dim LineHX As Point3d
        LineHX = LineR4.EndPoint
        ' LineHXline closes the outline to st from whichever step was drawn last.
        If value3 = 0 Then
            LineHX = LineR2.EndPoint
        End If
        Dim LineHXline As Line = New Line(LineHX, st)
        Entitys.Add(LineHXline)
        ' Styling runs over all nine lines, even when the four value3 pieces are not added.
        For Each piece As Entity In New Entity() {LineR1, LineR3, LineR2UP, LineR2, LineR3_2, LineR4UP, LineR4, LineR4_1, LineHXline}
            piece.Layer = Sheet_Metal.layerName1
            piece.ColorIndex = Sheet_Metal.acColor_JG
            piece.Linetype = "Continuous"
        Next

        ' Mirrors the relief lines across x = startPoint.X to form the top-right corner. Cases 4
        ' to 7 skip the value3 pieces when value3 is 0, so no mirrored copy appears without its
        ' original.
        For Lcum As Integer = 0 To 8
            Dim linex As Line
            Select Case Lcum
                Case 0
                    linex = LineR3
                Case 1
                    linex = LineR1
                Case 2
                    linex = LineR2UP
                Case 3
                    linex = LineR2
                Case 4
                    If value3 = 0 Then
                        Continue For
                    End If
                    linex = LineR3_2
                Case 5
                    If value3 = 0 Then
                        Continue For
                    End If
                    linex = LineR4UP
                Case 6
                    If value3 = 0 Then
                        Continue For
                    End If
                    linex = LineR4
                Case 7
                    If value3 = 0 Then
                        Continue For
                    End If
                    linex = LineR4_1
                Case 8
                    linex = LineHXline
            End Select
            Dim pys As Double
            pys = startPoint.X
            Dim mt As Matrix3d = Matrix3d.Mirroring(New Plane(New Point3d(pys, 0, 0), Vector3d.XAxis))
            Dim clones As Line = linex.Clone()
            clones.TransformBy(mt)
            Entitys.Add(clones)
        Next

        ' Holds the straight strips, the left relief lines and their mirrored right copies; the
        ' caller adds them and mirrors them to the bottom.
        Return Entitys
    End Function
End Class
