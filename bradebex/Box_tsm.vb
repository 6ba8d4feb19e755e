' Builds outline lines in model space from a selected cross-section drawing. GetSm and
' GetThickness pair each colour-1 polyline with its nearest partner of another colour into a
' section. GetTWOSm and GetSegmentIndexAtPoint then pair sections whose polylines cross on a
' horizontal and a vertical segment. For each crossing pair, Getline sizes a rectangle at the
' picked point from the two crossing segments plus bend allowances from the four Get*cc helpers.
' It draws each side as a full line or as two short pieces, styled by GEIlinetype. The Get_*_op
' methods describe walks outward from the crossing, which OpLeft and OpenTMOP with GETYlenght and
' GETpcbuzheng consume; all of them share the Sheet_Metal parameters, which start loads first.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Public Class Box_tsm
    ''' <summary>
    ''' Handed to FindD8 and not read anywhere else in this class.
    ''' </summary>
    Dim KeyPath As String
    Dim mD8 As New SoftKey.D8
    ''' <summary>
    ''' Shared parameter object: start calls parameter() on it first, every helper reads its flags,
    ''' layers, colours and allowances from it, and GetTWOSm sets M201 and M304 on it when NOpc is
    ''' on.
    ''' </summary>
    Public Sheet_Metal As New valrirel.Sheet_Metal
    Public Sub start()
        ' The command continues only when FindD8 returns 0; any other result shows the error box,
        ' asks the Windows Forms application to exit and returns before the drawing is touched.
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then   '检测加密锁特征字符串如果和SOFTKEY生成器中不一致则返回
            System.Windows.Forms.MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If


        ' 获取当前文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        ' Must run before everything below, because GetTWOSm, Getline, GEIlinetype and the
        ' allowance helpers all read values from Sheet_Metal.
        Sheet_Metal.parameter()


        '获取截面图形部分
        Dim selectionOptions As New PromptSelectionOptions()
        selectionOptions.MessageForAdding = "请选择材料截面图 "
        Dim selectionResult As PromptSelectionResult = ed.GetSelection(selectionOptions)
        ' Cancelling the pick leaves a status other than OK, so the command ends with a message.
        If selectionResult.Status <> PromptStatus.OK Then

            ed.WriteMessage("未选择截面图形")
            Exit Sub
        End If
        Dim polylineList As New List(Of Polyline)()
        Dim mtextlist As New List(Of MText)()
        Dim Linelist As New List(Of Line)()

        Using tr As Transaction = doc.TransactionManager.StartTransaction()

            ' Only Polyline, MText and Line entities are kept; anything else in the selection is
            ' ignored.
            For Each objId As ObjectId In selectionResult.Value.GetObjectIds()
                Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)

                If TypeOf ent Is Polyline Then
                    ' Clones are stored rather than the opened objects, so the lists stay usable
                    ' after this read-only transaction is disposed; the clones are not added to
                    ' the database.
                    polylineList.Add(DirectCast(ent.Clone(), Polyline))
                ElseIf TypeOf ent Is MText Then
                    mtextlist.Add(DirectCast(ent.Clone(), MText))
                ElseIf TypeOf ent Is Line Then
                    Linelist.Add(DirectCast(ent.Clone(), Line))
                End If
            Next
        End Using
        ' GetSm joins two polylines into one section and GetTWOSm joins two sections into one
        ' crossing pair, so fewer than four polylines can never give a result.
        If polylineList.Count < 4 Then
            ed.WriteMessage("未找到截面图")
            Exit Sub
        End If
        ' GetTWOSm removes each paired section from Smpoly as it goes.
        Dim Smpoly = GetSm(polylineList)
        Dim TSplist As List(Of TWOsmpoly) = GetTWOSm(Smpoly)
        If TSplist.Count = 0 Then
            ed.WriteMessage("未找到截面，请合理绘制")
            Exit Sub
        End If
        ' All crossing pairs are drawn around this one picked point.
        Dim pointOptions As New PromptPointOptions("请选择放置位置: ")
        Dim pointResult As PromptPointResult = ed.GetPoint(pointOptions)

        ' 检查点击是否成功
        If pointResult.Status = PromptStatus.OK Then
            Dim userClickedPoint As Point3d = pointResult.Value

            Dim db1 As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' The transaction starts from db but the block table is read through db1; both come
            ' from the active document.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(db1.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Each crossing pair gets its own TMpt, filled by Getline with the four rectangle
                ' sides and their allowances, and those sides then seed the four walk
                ' descriptions.
                For Each a As TWOsmpoly In TSplist

                    Dim mo As New TMpt
                    Dim sslist = Getline(a, userClickedPoint, Linelist, mo)
                    For Each s2 As Entity In sslist
                        ' New lines must be appended to model space and registered with the
                        ' transaction before Commit, or they are discarded.
                        btr.AppendEntity(s2)
                        tr.AddNewlyCreatedDBObject(s2, True)
                    Next
                    ' Left and right walk TPoly outward from the crossing, up and lower walk
                    ' VPoly; each starts from the matching rectangle side.
                    Dim Lft = Get_Left_op(a, mo.left)
                    Dim Rit = Get_Right_op(a, mo.right)
                    Dim Uop = Get_up_op(a, mo.up)
                    Dim Lop = Get_lower_op(a, mo.lower)

                    Dim OL As New OpLeft
                    ' Only the left walk is handed to OpLeft; the up and lower sides contribute
                    ' just their ENcc values.
                    OL.left(Lft, Linelist, db1, tr, Sheet_Metal, Uop.ENcc, Lop.ENcc)


                Next

                ' 提交事务
                tr.Commit()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Walks TPoly's red polyline from ST to EN in steps of SP, skipping arc segments, and emits
    ''' one PCline per straight segment. The strip width is the segment length plus PRcc (as it
    ''' stands after GETcc at the far bend) plus PBcc (carried from the previous straight segment).
    ''' The heights come from GETYlenght's side offsets, adjusted by GETpcbuzheng's corner trims,
    ''' while ThereMax and ThereMin track the running top and bottom corners. The back polyline is
    ''' read at the same indices, so both must have equal vertex counts, which GetThickness checks.
    ''' </summary>
    Public Function OpenTMOP(ByVal TMop As TMop, Deepen As List(Of Line)) As List(Of PCline)
        Dim poly As Polyline = TMop.poly.TPoly.Red
        Dim backpoly = TMop.poly.TPoly.back
        Dim PRcc As Double
        Dim PBcc As Double
        Dim ThereMax As Point3d = TMop.DTpt.max
        Dim ThereMin As Point3d = TMop.DTpt.min

        Dim PClist As New List(Of PCline)

        For i As Integer = TMop.ST To TMop.EN Step TMop.SP

            Dim startPoint As Point3d = poly.GetPoint3dAt(i)
            Dim nextPoint As Point3d = poly.GetPoint3dAt(i + TMop.SP)
            ' A segment's bulge is stored on its lower-index vertex, so Math.Min picks the right
            ' one in both walking directions; arc segments yield no strip and leave PBcc
            ' unchanged.
            If poly.GetBulgeAt(Math.Min(i, i + TMop.SP)) = 0 Then
                Dim segmentLine As New Line(startPoint, nextPoint)

                '-------------------------------------计算焊缝------------------------------------
                Dim length As Double = segmentLine.Length

                Dim ANgle As Double = 0.0
                Dim Direction As String = "无"
                ' Walking forward, the bend at nextPoint needs vertex i+2, which exists only while
                ' i+1 ≤ NumberOfVertices-2; otherwise ANgle stays 0 and Direction keeps its "none"
                ' value.
                If TMop.SP = 1 And i + 1 <= poly.NumberOfVertices - 2 Then '滑槽正向可用点
                    Sheet_Metal.direction(startPoint, nextPoint, poly.GetPoint3dAt(i + 2), ANgle, Direction)
                End If
                ' Walking backward, vertex i-2 exists only when i > 1, so the segment ending at
                ' vertex 0 has no following bend.
                If TMop.SP = -1 And i > 1 Then '滑槽反向可用点
                    Sheet_Metal.direction(startPoint, nextPoint, poly.GetPoint3dAt(i - 2), ANgle, Direction)
                End If
                Dim EGT As Integer = 0
                Sheet_Metal.GETcc(Direction, ANgle, PRcc, TMop.poly.Thickness, TMop.poly.RMThickness, Deepen, nextPoint, backpoly.GetPoint3dAt(i + TMop.SP), EGT)

                '-------------------------------------计算焊缝----------
                Dim Ylenght1 As Double = 0.0
                Dim Ylenght2 As Double = 0.0

                Dim NEXTYlenght1 As Double = 0.0
                Dim NEXTYlenght2 As Double = 0.0
                Dim NEXTlenght As Double = 0

                Dim PluSThermax As Point3d = ThereMax
                Dim PluSTheremin As Point3d = ThereMin
                ' Offsets of the current segment; the next segment's offsets are filled only when
                ' a following vertex exists, otherwise they stay 0, which GETpcbuzheng treats as a
                ' straight neighbour.
                GETYlenght(startPoint, nextPoint, TMop, Ylenght1, Ylenght2)
                If TMop.SP = 1 And i < poly.NumberOfVertices - 2 Then '正向可用点
                    Dim Next1Point As Point3d = poly.GetPoint3dAt(i + 2)
                    GETYlenght(nextPoint, Next1Point, TMop, NEXTYlenght1, NEXTYlenght2)
                    NEXTlenght = New Line(nextPoint, Next1Point).Length
                End If
                If TMop.SP = -1 And i > 1 Then '滑槽反向可用点
                    Dim Next1Point As Point3d = poly.GetPoint3dAt(i - 2)
                    GETYlenght(nextPoint, Next1Point, TMop, NEXTYlenght1, NEXTYlenght2)
                    NEXTlenght = New Line(nextPoint, Next1Point).Length
                End If

                Dim YS1 As Double = 0.0
                Dim YS2 As Double = 0.0
                Sheet_Metal.GETYstart(Ylenght1, NEXTYlenght1, Ylenght2, NEXTYlenght2, PBcc, PRcc, YS1, YS2, ThereMax, ThereMin, PluSThermax, 0)
                Dim PCup As Double = 0.0
                Dim PClo As Double = 0.0
                GETpcbuzheng(TMop, Ylenght1, Ylenght2, NEXTYlenght1, NEXTYlenght2, length, NEXTlenght, PCup, PClo, PRcc)

                ' Example: length 100, PRcc 1.5, PBcc 1 and Ylenght1 10 move ThereMax by (102.5,
                ' -10); the bottom corner moves up by Ylenght2 instead.
                ThereMax = New Point3d(ThereMax.X + length + PRcc + PBcc, ThereMax.Y - Ylenght1, 0)
                ThereMin = New Point3d(ThereMin.X + length + PRcc + PBcc, ThereMin.Y + Ylenght2, 0)

                '测试用代码用于标注
                Dim ShowREmax As New Point3d(ThereMax.X, ThereMax.Y + PCup, 0)
                Dim ShowREMin As New Point3d(ThereMin.X, ThereMin.Y - PClo, 0)
                ' PCup is added to the top height and PClo subtracted from the bottom one.
                Dim PCline2 As New PCline(length + PRcc + PBcc, Ylenght1 + PCup, Ylenght2 - PClo)

                PClist.Add(PCline2)

                ' This bend's allowance becomes the near-bend allowance of the next straight
                ' segment; PBcc starts at 0, so the first strip has none.
                PBcc = PRcc
            End If


        Next


        Return PClist
    End Function

    ''' <summary>
    ''' Describes the walk over the part of TPoly left of the crossing. TDt 1 means the crossing
    ''' segment starts left of the point, so the walk steps down from TstPt to vertex 1. TDt -1
    ''' means its end vertex TstPt+1 is on the left, so the walk steps up to the second-last vertex.
    ''' TDt must be 1 or -1; otherwise alist stays Nothing.
    ''' </summary>
    Public Function Get_Left_op(ByVal TSP As TWOsmpoly, DTpt As DTpt) As TMop
        ' The fixed 45, 45 and the codes 3, 3 are shared with the lower walk; right and up use 4,
        ' 4.
        Dim DTpt1 As New DTpt(DTpt.min, DTpt.max, 45, 45, 3, 3)
        Dim alist As TMop
        If TSP.TDt = 1 Then
            alist = New TMop(TSP, DTpt1, TSP.TstPt, 1, -1, DTpt.ENcc)
        End If
        If TSP.TDt = -1 Then
            alist = New TMop(TSP, DTpt1, TSP.TstPt + 1, TSP.TPoly.Red.NumberOfVertices - 2, 1, DTpt.ENcc)
        End If

        Dim REENcc As Double = alist.ENcc


        Return alist
    End Function

    ''' <summary>
    ''' Mirror of Get_Left_op for the part right of the crossing: TDt 1 steps up from the end vertex
    ''' TstPt+1, and TDt -1 steps down from TstPt.
    ''' </summary>
    Public Function Get_Right_op(ByVal TSP As TWOsmpoly, DTpt As DTpt) As TMop
        Dim DTpt1 As New DTpt(DTpt.min, DTpt.max, 45, 45, 4, 4)
        Dim alist As TMop
        If TSP.TDt = 1 Then
            alist = New TMop(TSP, DTpt1, TSP.TstPt + 1, TSP.TPoly.Red.NumberOfVertices - 2, 1, DTpt.ENcc)
        End If
        If TSP.TDt = -1 Then
            alist = New TMop(TSP, DTpt1, TSP.TstPt, 1, -1, DTpt.ENcc)
        End If

        Return alist
    End Function

    ''' <summary>
    ''' Same scheme on VPoly for the part above the crossing: VDt 2 means the segment starts below
    ''' the point, so the walk steps up from VstPt+1, while VDt -2 steps down from VstPt; VDt must
    ''' be 2 or -2.
    ''' </summary>
    Public Function Get_up_op(ByVal TSP As TWOsmpoly, DTpt As DTpt) As TMop
        Dim DTpt1 As New DTpt(DTpt.min, DTpt.max, 45, 45, 4, 4)
        Dim alist As TMop
        If TSP.VDt = 2 Then
            alist = New TMop(TSP, DTpt1, TSP.VstPt + 1, TSP.VPoly.Red.NumberOfVertices - 2, 1, DTpt.ENcc)
        End If
        If TSP.VDt = -2 Then
            alist = New TMop(TSP, DTpt1, TSP.VstPt, 1, -1, DTpt.ENcc)
        End If


        Return alist
    End Function

    ''' <summary>
    ''' Part of VPoly below the crossing, reversing Get_up_op: VDt 2 walks down from VstPt, and VDt
    ''' -2 walks up from VstPt+1.
    ''' </summary>
    Public Function Get_lower_op(ByVal TSP As TWOsmpoly, DTpt As DTpt) As TMop
        Dim DTpt1 As New DTpt(DTpt.min, DTpt.max, 45, 45, 3, 3)
        Dim alist As TMop
        If TSP.VDt = 2 Then
            alist = New TMop(TSP, DTpt1, TSP.VstPt, 1, -1, DTpt.ENcc)
        End If
        If TSP.VDt = -2 Then
            alist = New TMop(TSP, DTpt1, TSP.VstPt + 1, TSP.VPoly.Red.NumberOfVertices - 2, 1, DTpt.ENcc)
        End If


        Return alist
    End Function

    ''' <summary>
    ''' Computes corner trims PCup (top) and PClo (bottom) where a slanted segment meets a straight
    ''' one, only when ENcc is negative and the side angle is not 90. Each trim is ENcc times the
    ''' slanted segment's slope, signed opposite for slanted-then-straight and
    ''' straight-then-slanted; offsets under 0.1 count as straight. When no case matches, the ByRef
    ''' outputs keep their incoming values (0 from OpenTMOP), and the function itself returns
    ''' nothing.
    ''' </summary>
    Public Function GETpcbuzheng(ByVal poly As TMop, ByVal Ylenght1 As Double, ByVal Ylenght2 As Double, ByVal NEXTYlenght1 As Double, ByVal NEXTYlenght2 As Double, length As Double, nextlenght As Double, ByRef PCup As Double, ByRef PClo As Double, ByVal ENcc As Double)

        If Math.Abs(Ylenght1) > 0.1 And Math.Abs(NEXTYlenght1) < 0.1 And ENcc < 0 Then
            ' 弧段的起点Y值大于结束点Y值，需要将跟弯处向上切割
            If poly.DTpt.Angle_max <> 90 Then

                ' Example: Ylenght1 10, length 100 and ENcc -2 give a tangent of 0.1, Ylenght -0.2
                ' and PCup 0.2.
                Dim ANGLE1 As Double = Math.Atan(Ylenght1 / length)


                Dim Ylenght As Double = ENcc * Math.Tan(ANGLE1)
                PCup = -Ylenght

            End If
        End If
        ' Excludes the previous case; the slope now comes from the next segment, so NEXTYlenght1
        ' 10, nextlenght 100 and ENcc -2 give PCup -0.2.
        If Math.Abs(Ylenght1) < 0.1 And Math.Abs(NEXTYlenght1) > 0.1 And ENcc < 0 Then
            ' 弧段的起点Y值大于结束点Y值，需要将跟弯处向上切割
            If poly.DTpt.Angle_max <> 90 Then

                Dim ANGLE1 As Double = Math.Atan(NEXTYlenght1 / nextlenght)


                Dim Ylenght As Double = ENcc * Math.Tan(ANGLE1)
                PCup = Ylenght

            End If

        End If

        ' The same two cases for the bottom edge, gated by Angle_min and written to PClo.
        If Math.Abs(Ylenght2) > 0.1 And Math.Abs(NEXTYlenght2) < 0.1 And ENcc < 0 Then
            ' 弧段的起点Y值大于结束点Y值，需要将跟弯处向上切割
            If poly.DTpt.Angle_min <> 90 Then

                Dim ANGLE1 As Double = Math.Atan(Ylenght2 / length)


                Dim Ylenght As Double = ENcc * Math.Tan(ANGLE1)
                PClo = -Ylenght

            End If
        End If
        If Math.Abs(Ylenght2) < 0.1 And Math.Abs(NEXTYlenght2) > 0.1 And ENcc < 0 Then
            ' 弧段的起点Y值大于结束点Y值，需要将跟弯处向上切割
            If poly.DTpt.Angle_min <> 90 Then

                Dim ANGLE1 As Double = Math.Atan(NEXTYlenght2 / nextlenght)


                Dim Ylenght As Double = ENcc * Math.Tan(ANGLE1)
                PClo = Ylenght

            End If
        End If


    End Function


    ''' <summary>
    ''' Turns a coordinate difference of the segment into an offset along each slanted side by
    ''' dividing it by the tangent of the side angle (degrees converted to radians). Codes 1 and 2
    ''' use Y differences (ST-EN, EN-ST) and codes 3 and 4 use X differences (EN-ST, ST-EN); any
    ''' other code leaves that output untouched. Example: angle 45, code 3, ST.X 0 and EN.X 20 give
    ''' 20, while an angle of 90 gives a tangent so large the offset is practically 0.
    ''' </summary>
    Public Function GETYlenght(ByVal ST As Point3d, ByVal EN As Point3d, poly As TMop, ByRef Ylenght1 As Double, ByRef Ylenght2 As Double)
        Dim ANGLE1 As Double = poly.DTpt.Angle_min * (Math.PI / 180)
        Dim ANGLE2 As Double = poly.DTpt.Angle_max * (Math.PI / 180)

        If poly.DTpt.AngleDT_min = 1 Then
            Ylenght1 = (ST.Y - EN.Y) / Math.Tan(ANGLE1)
        End If
        If poly.DTpt.AngleDT_max = 1 Then
            Ylenght2 = (ST.Y - EN.Y) / Math.Tan(ANGLE2)
        End If

        If poly.DTpt.AngleDT_min = 2 Then
            Ylenght1 = (EN.Y - ST.Y) / Math.Tan(ANGLE1)
        End If
        If poly.DTpt.AngleDT_max = 2 Then
            Ylenght2 = (EN.Y - ST.Y) / Math.Tan(ANGLE2)
        End If
        If poly.DTpt.AngleDT_min = 3 Then
            Ylenght1 = (EN.X - ST.X) / Math.Tan(ANGLE1)
        End If

        If poly.DTpt.AngleDT_max = 3 Then
            Ylenght2 = (EN.X - ST.X) / Math.Tan(ANGLE2)
        End If
        If poly.DTpt.AngleDT_min = 4 Then
            Ylenght1 = (ST.X - EN.X) / Math.Tan(ANGLE1)
        End If
        If poly.DTpt.AngleDT_max = 4 Then
            Ylenght2 = (ST.X - EN.X) / Math.Tan(ANGLE2)
        End If
    End Function

    ''' <summary>
    ''' Builds the rectangle for one crossing pair, centred on startPoint. Its length is TPoly's
    ''' crossing segment plus the left and right allowances, and its width is VPoly's crossing
    ''' segment plus the up and lower ones. The four sides go back through TMpt as DTpt values
    ''' carrying their allowance. The drawn entities are returned in a new list that is not yet in
    ''' the database.
    ''' </summary>
    Public Function Getline(ByVal TSP As TWOsmpoly, startPoint As Point3d, Deepen As List(Of Line), ByRef TMpt As TMpt) As List(Of Entity)
        Dim Linelist As New List(Of Entity)
        Dim lengh As Double = New Line(TSP.TPoly.Red.GetPoint3dAt(TSP.TstPt), TSP.TPoly.Red.GetPoint3dAt(TSP.TstPt + 1)).Length
        Dim width As Double = New Line(TSP.VPoly.Red.GetPoint3dAt(TSP.VstPt), TSP.VPoly.Red.GetPoint3dAt(TSP.VstPt + 1)).Length
        Dim lengpoly = TSP.TPoly.Red
        Dim widPoly = TSP.VPoly.Red
        Dim LeftEGT As Integer = 0
        Dim RIght1EGT As Integer = 0
        Dim UPEGT As Integer = 0
        Dim LOwEGT As Integer = 0


        ' Each helper returns 0 and leaves its flag 0 when that side has no bend.
        Dim LcC As Double = GetLeftcc(TSP, Deepen, LeftEGT)
        Dim RIghtcC As Double = GetRightcc(TSP, Deepen, RIght1EGT)
        Dim UPcC As Double = GetUPcc(TSP, Deepen, UPEGT)
        Dim LOwcC As Double = GetLowercc(TSP, Deepen, LOwEGT)

        ' Example: crossing segments 200 and 100 with 1.5 on every side give 203 × 103, so the
        ' left side sits 101.5 left of the picked point.
        lengh = lengh + LcC + RIghtcC
        width = width + UPcC + LOwcC


        Dim leftline As New DTpt(New Point3d(startPoint.X - lengh / 2, startPoint.Y - width / 2, 0), New Point3d(startPoint.X - lengh / 2, startPoint.Y + width / 2, 0), LcC)
        Dim rightline As New DTpt(New Point3d(startPoint.X + lengh / 2, startPoint.Y - width / 2, 0), New Point3d(startPoint.X + lengh / 2, startPoint.Y + width / 2, 0), RIghtcC)
        Dim upline As New DTpt(New Point3d(startPoint.X - lengh / 2, startPoint.Y + width / 2, 0), New Point3d(startPoint.X + lengh / 2, startPoint.Y + width / 2, 0), UPcC)
        Dim lowerline As New DTpt(New Point3d(startPoint.X - lengh / 2, startPoint.Y - width / 2, 0), New Point3d(startPoint.X + lengh / 2, startPoint.Y - width / 2, 0), LOwcC)

        TMpt = New TMpt(leftline, rightline, upline, lowerline)

        ' The two tests on each side are complements, so each side is drawn once: whole when NOpc
        ' is off or the side has no bend, otherwise as two pieces.
        If Sheet_Metal.NOpc = False Or LeftEGT = 0 Then
            Dim LeftLineA As New Line(leftline.min, leftline.max)
            GEIlinetype(LeftLineA, LeftEGT)
            Linelist.Add(LeftLineA)
        End If
        If Sheet_Metal.NOpc = True And LeftEGT <> 0 Then
            Dim ddnum As Double
            Dim dblength As Double
            ' A flag of -1 takes the FDB gap and length, 1 the ZDB pair; ddnum is the gap from
            ' each corner and dblength the piece length.
            If LeftEGT = -1 Then
                ddnum = Sheet_Metal.FDBbj
                dblength = Sheet_Metal.FDBlength
            End If
            If LeftEGT = 1 Then
                ddnum = Sheet_Metal.ZDBbj
                dblength = Sheet_Metal.ZDBlength
            End If
            ' Example: width 100, ddnum 5, dblength 20 and startPoint.Y 0 put the pieces from Y
            ' -45 to -25 and from 45 to 25, one near each corner.
            Dim LeftLineDB1 As New Line(New Point3d(startPoint.X - lengh / 2, startPoint.Y - width / 2 + ddnum, 0), New Point3d(startPoint.X - lengh / 2, startPoint.Y - width / 2 + ddnum + dblength, 0))
            Dim LeftLineDB2 As New Line(New Point3d(startPoint.X - lengh / 2, startPoint.Y + width / 2 - ddnum, 0), New Point3d(startPoint.X - lengh / 2, startPoint.Y + width / 2 - ddnum - dblength, 0))
            GEIlinetype(LeftLineDB1, LeftEGT)
            GEIlinetype(LeftLineDB2, LeftEGT)
            Linelist.Add(LeftLineDB1)
            Linelist.Add(LeftLineDB2)
        End If
        If Sheet_Metal.NOpc = False Or RIght1EGT = 0 Then
            Dim RightLineA As New Line(rightline.min, rightline.max)
            GEIlinetype(RightLineA, RIght1EGT)
            Linelist.Add(RightLineA)
        End If
        If Sheet_Metal.NOpc = True And RIght1EGT <> 0 Then
            Dim ddnum As Double
            Dim dblength As Double
            If RIght1EGT = -1 Then
                ddnum = Sheet_Metal.FDBbj
                dblength = Sheet_Metal.FDBlength
            End If
            If RIght1EGT = 1 Then
                ddnum = Sheet_Metal.ZDBbj
                dblength = Sheet_Metal.ZDBlength
            End If
            Dim RightLineDB1 As New Line(New Point3d(startPoint.X + lengh / 2, startPoint.Y + width / 2 - ddnum, 0), New Point3d(startPoint.X + lengh / 2, startPoint.Y + width / 2 - ddnum - dblength, 0))
            Dim RightLineDB2 As New Line(New Point3d(startPoint.X + lengh / 2, startPoint.Y - width / 2 + ddnum, 0), New Point3d(startPoint.X + lengh / 2, startPoint.Y - width / 2 + ddnum + dblength, 0))
            GEIlinetype(RightLineDB1, RIght1EGT)
            GEIlinetype(RightLineDB2, RIght1EGT)
            Linelist.Add(RightLineDB1)
            Linelist.Add(RightLineDB2)
        End If
        If Sheet_Metal.NOpc = False Or UPEGT = 0 Then
            Dim UPLineA As New Line(upline.min, upline.max)
            GEIlinetype(UPLineA, UPEGT)
            Linelist.Add(UPLineA)
        End If
        If Sheet_Metal.NOpc = True And UPEGT <> 0 Then
            Dim ddnum As Double
            Dim dblength As Double
            If UPEGT = -1 Then
                ddnum = Sheet_Metal.FDBbj
                dblength = Sheet_Metal.FDBlength
            End If
            If UPEGT = 1 Then
                ddnum = Sheet_Metal.ZDBbj
                dblength = Sheet_Metal.ZDBlength
            End If
            ' Horizontal sides use the same corner gaps, measured along X.
            Dim UPLineDB1 As New Line(New Point3d(startPoint.X - lengh / 2 + ddnum, startPoint.Y + width / 2, 0), New Point3d(startPoint.X - lengh / 2 + ddnum + dblength, startPoint.Y + width / 2, 0))
            Dim UPLineDB2 As New Line(New Point3d(startPoint.X + lengh / 2 - ddnum, startPoint.Y + width / 2, 0), New Point3d(startPoint.X + lengh / 2 - ddnum - dblength, startPoint.Y + width / 2, 0))
            GEIlinetype(UPLineDB1, UPEGT)
            GEIlinetype(UPLineDB2, UPEGT)
            Linelist.Add(UPLineDB1)
            Linelist.Add(UPLineDB2)
        End If
        If Sheet_Metal.NOpc = False Or LOwEGT = 0 Then
            Dim LOWLineA As New Line(lowerline.min, lowerline.max)
            GEIlinetype(LOWLineA, LOwEGT)
            Linelist.Add(LOWLineA)
        End If
        If Sheet_Metal.NOpc = True And LOwEGT <> 0 Then
            Dim ddnum As Double
            Dim dblength As Double
            If LOwEGT = -1 Then
                ddnum = Sheet_Metal.FDBbj
                dblength = Sheet_Metal.FDBlength
            End If
            If LOwEGT = 1 Then
                ddnum = Sheet_Metal.ZDBbj
                dblength = Sheet_Metal.ZDBlength
            End If
            Dim LOWLineDB1 As New Line(New Point3d(startPoint.X + lengh / 2 - ddnum, startPoint.Y - width / 2, 0), New Point3d(startPoint.X + lengh / 2 - ddnum - dblength, startPoint.Y - width / 2, 0))
            Dim LowerLineDB2 As New Line(New Point3d(startPoint.X - lengh / 2 + ddnum, startPoint.Y - width / 2, 0), New Point3d(startPoint.X - lengh / 2 + ddnum + dblength, startPoint.Y - width / 2, 0))
            GEIlinetype(LOWLineDB1, LOwEGT)
            GEIlinetype(LowerLineDB2, LOwEGT)
            Linelist.Add(LOWLineDB1)
            Linelist.Add(LowerLineDB2)
        End If

        Return Linelist
    End Function


    ''' <summary>
    ''' Styles a side line in place from its bend flag. Flag 0 gets layerName1 and, unless Bylayer1,
    ''' colour acColor_JG with Continuous. Flags 1 and -1 get layerName2 or layerName3 and, unless
    ''' Bylayer2, acColor_PC or acColor_PC_fan. Any other flag only gets the linetype.
    ''' </summary>
    Public Function GEIlinetype(ByRef Line As Line, TYPE As Integer)
        If TYPE = 0 Then
            Line.Layer = Sheet_Metal.layerName1
            If Sheet_Metal.Bylayer1 = False Then
                Line.ColorIndex = Sheet_Metal.acColor_JG
                Line.Linetype = "Continuous"

            End If
        End If

        If TYPE <> 0 Then
            If TYPE = 1 Then
                Line.Layer = Sheet_Metal.layerName2
            End If
            If TYPE = 1 Then
                Line.Layer = Sheet_Metal.layerName2
            End If
            If TYPE = -1 Then
                Line.Layer = Sheet_Metal.layerName3
            End If
            If TYPE = -1 Then
                Line.Layer = Sheet_Metal.layerName3
            End If
            If Sheet_Metal.Bylayer2 = False Then

                If TYPE = 1 Then
                    Line.ColorIndex = Sheet_Metal.acColor_PC
                End If
                If TYPE = -1 Then
                    Line.ColorIndex = Sheet_Metal.acColor_PC_fan
                End If
                Line.Linetype = "Continuous"
                Line.Linetype = "Continuous"
            End If

            ' Runs even when Bylayer2 is on and after the Continuous above, so every bend line
            ' ends with an explicit linetype chosen by Dash.
            If Sheet_Metal.Dash = True Then
                Line.Linetype = "ACAD_ISO03W100"
            End If
            If Sheet_Metal.Dash = False Then
                Line.Linetype = "Continuous"
            End If
        End If


    End Function

    ''' <summary>
    ''' Finds the bend at the left end of TPoly's crossing segment and returns PRcc as left by
    ''' GETcc, or 0 when there is no bend. With TDt 1 that end is TstPt with neighbour TstPt-1; with
    ''' TDt -1 it is TstPt+1 with TstPt+2. Each branch runs only when the neighbour exists. EGTin
    ''' becomes 1 for a left fold and -1 for a right fold, taken from the direction string rather
    ''' than GETcc's own EGT.
    ''' </summary>
    Public Function GetLeftcc(ByVal TSP As TWOsmpoly, Deepen As List(Of Line), ByRef EGTin As Integer) As Double
        Dim angle As Double
        Dim direction As String = ""
        Dim polylen = TSP.TPoly.Red
        Dim backpoly = TSP.TPoly.back
        Dim EGT As Integer
        Dim PRcc As Double = 0
        If TSP.TDt = 1 And TSP.TstPt > 0 Then

            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.TstPt), polylen.GetPoint3dAt(TSP.TstPt - 1), angle, direction)

            Dim rePdirection = direction
            ' The direction is measured from the crossing point Xpt; this side flips it for QDT 1
            ' or 2, while right flips for 3 or 4, up for 1 or 4 and lower for 2 or 3.
            If TSP.QDT = 1 Or TSP.QDT = 2 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If
            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If

            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.TstPt), backpoly.GetPoint3dAt(TSP.TstPt), EGT)
        End If
        If TSP.TDt = -1 And TSP.TstPt + 1 < polylen.NumberOfVertices - 1 Then

            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.TstPt + 1), polylen.GetPoint3dAt(TSP.TstPt + 2), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 1 Or TSP.QDT = 2 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If
            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If
            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.TstPt + 1), backpoly.GetPoint3dAt(TSP.TstPt + 1), EGT)
        End If

        Return PRcc
    End Function
    ''' <summary>
    ''' Same as GetLeftcc for the right end: TDt 1 uses TstPt+1 with TstPt+2, TDt -1 uses TstPt with
    ''' TstPt-1.
    ''' </summary>
    Public Function GetRightcc(ByVal TSP As TWOsmpoly, Deepen As List(Of Line), ByRef EGTin As Integer) As Double
        Dim angle As Double
        Dim direction As String = ""
        Dim polylen = TSP.TPoly.Red
        Dim backpoly = TSP.TPoly.back
        Dim EGT As Integer
        Dim PRcc As Double = 0
        If TSP.TDt = 1 And TSP.TstPt + 1 < polylen.NumberOfVertices - 1 Then

            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.TstPt + 1), polylen.GetPoint3dAt(TSP.TstPt + 2), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 3 Or TSP.QDT = 4 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If

            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If


            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.TstPt + 1), backpoly.GetPoint3dAt(TSP.TstPt + 1), EGT)
        End If

        If TSP.TDt = -1 And TSP.TstPt > 0 Then


            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.TstPt), polylen.GetPoint3dAt(TSP.TstPt - 1), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 3 Or TSP.QDT = 4 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If

            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If

            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.TstPt), backpoly.GetPoint3dAt(TSP.TstPt), EGT)

        End If
        Return PRcc
    End Function
    ''' <summary>
    ''' Bend at the upper end of VPoly's crossing segment: VDt 2 uses VstPt+1 with VstPt+2, and VDt
    ''' -2 uses VstPt with VstPt-1.
    ''' </summary>
    Public Function GetUPcc(ByVal TSP As TWOsmpoly, Deepen As List(Of Line), ByRef EGTin As Integer) As Double
        Dim angle As Double
        Dim direction As String = ""
        Dim polylen = TSP.VPoly.Red
        Dim backpoly = TSP.VPoly.back
        Dim EGT As Integer
        Dim PRcc As Double = 0
        ' VstPt+2 must be a valid vertex, which VstPt+1 < NumberOfVertices-1 ensures.
        If TSP.VDt = 2 And TSP.VstPt + 1 < polylen.NumberOfVertices - 1 Then

            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.VstPt + 1), polylen.GetPoint3dAt(TSP.VstPt + 2), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 1 Or TSP.QDT = 4 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If

            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If

            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.VstPt + 1), backpoly.GetPoint3dAt(TSP.VstPt + 1), EGT)
        End If

        If TSP.VDt = -2 And TSP.VstPt > 0 Then


            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.VstPt), polylen.GetPoint3dAt(TSP.VstPt - 1), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 1 Or TSP.QDT = 4 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If

            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If
            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.VstPt), backpoly.GetPoint3dAt(TSP.VstPt), EGT)
        End If
        Return PRcc
    End Function
    ''' <summary>
    ''' Bend at the lower end: VDt 2 uses VstPt with VstPt-1, and VDt -2 uses VstPt+1 with VstPt+2.
    ''' </summary>
    Public Function GetLowercc(ByVal TSP As TWOsmpoly, Deepen As List(Of Line), ByRef EGTin As Integer) As Double
        Dim angle As Double
        Dim direction As String = ""
        Dim polylen = TSP.VPoly.Red
        Dim backpoly = TSP.VPoly.back
        Dim EGT As Integer
        Dim PRcc As Double = 0
        If TSP.VDt = 2 And TSP.VstPt > 0 Then


            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.VstPt), polylen.GetPoint3dAt(TSP.VstPt - 1), angle, direction)

            Dim rePdirection = direction
            If TSP.QDT = 2 Or TSP.QDT = 3 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If
            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If
            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.VstPt), backpoly.GetPoint3dAt(TSP.VstPt), EGT)
        End If


        If TSP.VDt = -2 And TSP.VstPt + 1 < polylen.NumberOfVertices - 1 Then

            Sheet_Metal.direction(TSP.Xpt, polylen.GetPoint3dAt(TSP.VstPt + 1), polylen.GetPoint3dAt(TSP.VstPt + 2), angle, direction)
            Dim rePdirection = direction


            If TSP.QDT = 2 Or TSP.QDT = 3 Then
                If direction = "右折" Then
                    rePdirection = "左折"
                ElseIf direction = "左折" Then
                    rePdirection = "右折"
                End If
            End If

            If rePdirection = "左折" Then
                EGTin = 1
            End If
            If rePdirection = "右折" Then
                EGTin = -1
            End If
            Sheet_Metal.GETcc(rePdirection, angle, PRcc, TSP.Thickness, TSP.RMThickness, Deepen, polylen.GetPoint3dAt(TSP.VstPt + 1), backpoly.GetPoint3dAt(TSP.VstPt + 1), EGT)
        End If
        Return PRcc
    End Function

    ''' <summary>
    ''' Pairs sections whose red polylines cross and whose back polylines also cross. A pair is
    ''' accepted only if the red crossing lies on a horizontal segment of one and a vertical segment
    ''' of the other, with equal thickness. The section with the horizontal segment is always passed
    ''' first, with the quadrant code, segment indices, orientation codes, crossing point, thickness
    ''' and ccs. Matched sections are removed from polylist, the caller's list, so each section
    ''' joins at most one pair.
    ''' </summary>
    Public Function GetTWOSm(ByVal polylist As List(Of Smpoly)) As List(Of TWOsmpoly)
        Dim result As New List(Of TWOsmpoly)()
        ' Iterates from the end so removals do not shift indices still to be visited.
        For i As Integer = polylist.Count - 1 To 0 Step -1
            Dim polyline1 As Polyline = polylist(i).Red
            Dim polyline1back As Polyline = polylist(i).back
            For j As Integer = i - 1 To 0 Step -1
                Dim polyline2 As Polyline = polylist(j).Red
                Dim polyline2back As Polyline = polylist(j).back


                ' 使用 Point3dCollection 存储交点
                Dim intersectionPoints As New Point3dCollection()

                polyline1.IntersectWith(polyline2, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero)

                ' 检查是否有交点
                If intersectionPoints.Count > 0 Then


                    Dim intersectionPoints1 As New Point3dCollection()
                    ' Only the first crossing of each pair of curves is used below.
                    polyline1back.IntersectWith(polyline2back, Intersect.OnBothOperands, intersectionPoints1, IntPtr.Zero, IntPtr.Zero)
                    If intersectionPoints1.Count = 0 Then
                        Continue For
                    End If
                    Dim A As Point3d = intersectionPoints(0)
                    Dim B As Point3d = intersectionPoints1(0)
                    Dim DT As Integer = 0
                    ' Quadrant of B around A: (2,3) from (0,0) gives 1, (-2,3) 2, (-2,-3) 3,
                    ' (2,-3) 4; if B shares A's X or Y, DT stays 0.
                    If B.X > A.X And B.Y > A.Y Then
                        DT = 1
                    End If
                    If B.X < A.X And B.Y > A.Y Then
                        DT = 2
                    End If
                    If B.X < A.X And B.Y < A.Y Then
                        DT = 3
                    End If
                    If B.X > A.X And B.Y < A.Y Then
                        DT = 4
                    End If
                    Dim APt As Integer = 0
                    Dim BPt As Integer = 0
                    ' ±1 means horizontal and ±2 vertical at A; 0 means A lies on no such segment,
                    ' which fails both pairing tests.
                    Dim TDT As Integer = GetSegmentIndexAtPoint(polyline1, A, APt)
                    Dim VDT As Integer = GetSegmentIndexAtPoint(polyline2, A, BPt)

                    If (TDT = 1 Or TDT = -1) And (VDT = 2 Or VDT = -2) Then
                        If polylist(i).Thickness = polylist(j).Thickness Then
                            Dim cc = polylist(i).Thickness
                            ' ccs defaults to paoyu. With NOpc on, the K rule gives cc -
                            ' cc·value_K (2 and 0.4 give 1.2) and the TH rule gives cc·NOpc_TH (2
                            ' and 0.5 give 1.0); if both flags are set, TH wins because it runs
                            ' last.
                            Dim ccs = Sheet_Metal.paoyu
                            If Sheet_Metal.NOpc = True Then
                                Sheet_Metal.M201 = True
                                Sheet_Metal.M304 = False
                                If Sheet_Metal.KorTH_K = True Then
                                    ccs = cc - (cc * Sheet_Metal.value_K)
                                End If
                                If Sheet_Metal.KorTH_TH = True Then
                                    ccs = cc * Sheet_Metal.NOpc_TH
                                End If

                            End If
                            result.Add(New TWOsmpoly(polylist(i), polylist(j), DT, APt, BPt, TDT, VDT, A, cc, ccs))
                            ' Removing index i before j keeps j valid, since j < i and only later
                            ' items shift.
                            polylist.Remove(polylist(i))
                            polylist.Remove(polylist(j))
                            ' Together with the loop's own step this moves i down by two, landing
                            ' on the item just below the removed i.
                            i = i - 1
                            Exit For
                        End If


                    End If
                    If (TDT = 2 Or TDT = -2) And (VDT = 1 Or VDT = -1) Then
                        If polylist(i).Thickness = polylist(j).Thickness Then
                            Dim cc = polylist(i).Thickness
                            Dim ccs = Sheet_Metal.paoyu
                            If Sheet_Metal.NOpc = True Then
                                Sheet_Metal.M201 = True
                                Sheet_Metal.M304 = False
                                If Sheet_Metal.KorTH_K = True Then
                                    ccs = cc - (cc * Sheet_Metal.value_K)
                                End If
                                If Sheet_Metal.KorTH_TH = True Then
                                    ccs = cc * Sheet_Metal.NOpc_TH
                                End If

                            End If
                            ' The vertical section was at i here, so indices and codes are swapped
                            ' to keep the horizontal one first.
                            result.Add(New TWOsmpoly(polylist(j), polylist(i), DT, BPt, APt, VDT, TDT, A, cc, ccs))
                            polylist.Remove(polylist(i))
                            polylist.Remove(polylist(j))
                            i = i - 1
                            Exit For
                        End If


                    End If


                End If

            Next
            ' Below 2, at most index 0 is left unvisited and it has no lower partner, so the
            ' search stops.
            If i < 2 Then
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Finds the first segment, taken as a straight chord, that passes within 0.001 of point. INPt
    ''' receives its start index. The return value is 1 or -1 for a horizontal segment starting left
    ''' or right of the point, 2 or -2 for a vertical one starting below or above, and 0 if none
    ''' qualifies. Example: segment i from (0,0) to (10,0) and point (4,0) give INPt i and 1.
    ''' </summary>
    Public Function GetSegmentIndexAtPoint(ByVal polyline As Polyline, ByVal point As Point3d, ByRef INPt As Integer) As Integer
        Dim tolerance As Double = 0.001 ' 设置一个合适的容差值
        For i As Integer = 0 To polyline.NumberOfVertices - 2
            Dim startPoint As Point3d = polyline.GetPoint3dAt(i)
            Dim endpoointt As Point3d = polyline.GetPoint3dAt(i + 1)
            Dim sg As New LineSegment3d(startPoint, endpoointt)
            If sg.IsOn(point, tolerance) Then


                ' Horizontal and vertical mean a coordinate difference under 0.01; a point exactly
                ' on the start vertex matches neither comparison and the search moves to the next
                ' segment.
                If Math.Abs(startPoint.Y - endpoointt.Y) < 0.01 Then
                    INPt = i
                    If startPoint.X < point.X Then
                        Return 1
                    End If
                    If startPoint.X > point.X Then
                        Return -1
                    End If

                End If
                If Math.Abs(startPoint.X - endpoointt.X) < 0.01 Then
                    INPt = i
                    If startPoint.Y < point.Y Then
                        Return 2
                    End If
                    If startPoint.Y > point.Y Then
                        Return -2
                    End If
                End If
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The point lies on the segment when its distances to both ends add up to the segment length
    ''' within tolerance; (0,0)-(10,0) and (3,4) give 5 + 8.06 against 10, so false.
    ''' </summary>
    Public Function IsPointOnSegment(ByVal startPt As Point3d, ByVal endPt As Point3d, ByVal point As Point3d, ByVal tolerance As Double) As Boolean
        Dim dist1 As Double = point.DistanceTo(startPt)
        Dim dist2 As Double = point.DistanceTo(endPt)
        Dim segmentLength As Double = startPt.DistanceTo(endPt)

        Return Math.Abs(dist1 + dist2 - segmentLength) < tolerance
    End Function


    ''' <summary>
    ''' For each polyline, takes its nearest later polyline by closest vertex pair and keeps the
    ''' pair only if exactly one has colour index 1. That polyline becomes the first member of the
    ''' Smpoly, and GetThickness supplies the thickness and aligned copies. The chosen partner is
    ''' removed from polylist, the caller's list, even when GetThickness rejects the pair for
    ''' unequal vertex counts.
    ''' </summary>
    Public Function GetSm(ByVal polylist As List(Of Polyline)) As List(Of Smpoly)
        Dim result As New List(Of Smpoly)()

        ' The bound is fixed on entry; after removals i can pass the end, but then the inner loop
        ' is empty and nothing is read.
        For i As Integer = 0 To polylist.Count - 2

            Dim shortestDistance As Double = Double.MaxValue
            Dim shortestPolyline As Polyline = Nothing

            ' 寻找距离polylist最短的polyline
            For j As Integer = i + 1 To polylist.Count - 1
                Dim distance As Double = FindMinDistanceBetweenPolylines(polylist(i), polylist(j))

                If distance < shortestDistance Then
                    shortestDistance = distance
                    shortestPolyline = polylist(j)
                End If
            Next

            ' 如果找到了最短距离的polyline，并且符合你的要求，则存储它们
            If shortestPolyline IsNot Nothing Then
                ' This is an exclusive-or on colour index 1: two colour-1 polylines, or two of
                ' other colours, are skipped.
                If Not ((polylist(i).ColorIndex <> 1 And shortestPolyline.ColorIndex <> 1) Or
                       (polylist(i).ColorIndex = 1 And shortestPolyline.ColorIndex = 1)) Then
                    Dim REpoly1 As Polyline = Nothing
                    Dim REpoly2 As Polyline = Nothing


                    Dim POLYthick As Double = GetThickness(polylist(i), shortestPolyline, REpoly1, REpoly2)


                    If polylist(i).ColorIndex = 1 And REpoly1 IsNot Nothing Then

                        result.Add(New Smpoly(REpoly1, REpoly2, POLYthick))
                    End If
                    If shortestPolyline.ColorIndex = 1 And REpoly1 IsNot Nothing Then

                        result.Add(New Smpoly(REpoly2, REpoly1, POLYthick))
                    End If
                    polylist.Remove(shortestPolyline)
                End If


            End If
        Next

        Return result
    End Function


    ''' <summary>
    ''' Passes both polylines through RDVpolyline and checks that corresponding straight segments
    ''' run the same way; if any does not, the first is reversed with ReversePolyline. The thickness
    ''' is the distance between the two first vertices, rounded to 3 decimals, so the pair must
    ''' start at opposite points. Unequal vertex counts return 0 and leave both outputs unset.
    ''' </summary>
    Private Function GetThickness(poly1 As Polyline, poly2 As Polyline, ByRef REpoly1 As Polyline, ByRef REpoly2 As Polyline) As Double
        Dim [GET] As New valrirel.Sheet_Metal
        Dim Poly11 = [GET].RDVpolyline(poly1)
        Dim Poly22 = [GET].RDVpolyline(poly2)
        Dim correctoredir = True
        If Poly11.NumberOfVertices = Poly22.NumberOfVertices Then
            For i As Integer = 0 To Poly11.NumberOfVertices - 2
                Dim P1SP = Poly11.GetPoint3dAt(i)
                Dim P1EP = Poly11.GetPoint3dAt(i + 1)
                Dim P2SP = Poly22.GetPoint3dAt(i)
                Dim P2EP = Poly22.GetPoint3dAt(i + 1)
                Dim v1 As Vector3d = P1EP - P1SP
                Dim v2 As Vector3d = P2EP - P2SP
                Dim normalizedv1 = v1.GetNormal()
                Dim normalizedv2 = v2.GetNormal()
                Dim angeldir = normalizedv1 - normalizedv2
                Dim angeddirlenght = angeldir.Length

                ' Unit vectors closer than 0.1 count as the same direction, about 5.7 degrees of
                ' turn, while opposite directions differ by 2; segments with a bulge on the first
                ' polyline are not checked.
                Dim epsilon As Double = 0.1
                Dim angIsZero As Boolean = If(angeddirlenght < epsilon, True, False)
                If Poly11.GetBulgeAt(i) = 0 And angIsZero = False Then

                    correctoredir = False
                    Exit For
                End If
            Next

        Else
            Return 0
        End If
        If correctoredir = False Then
            Poly11 = [GET].ReversePolyline(Poly11)
        End If

        ' Example: first vertices (0,0) and (0,1.5) give 1.5.
        Dim thickness = Math.Round(New Line(Poly11.GetPoint3dAt(0), Poly22.GetPoint3dAt(0)).Length, 3)
        REpoly1 = Poly11
        REpoly2 = Poly22
        Return thickness

    End Function


    ''' <summary>
    ''' Compares every vertex of one polyline with every vertex of the other, n×m checks, ignoring
    ''' points along segments; if either has no vertices the result stays Double.MaxValue.
    ''' </summary>
    Private Function FindMinDistanceBetweenPolylines(poly1 As Polyline, poly2 As Polyline) As Double
        Dim minDistance As Double = Double.MaxValue

        For i As Integer = 0 To poly1.NumberOfVertices - 1
            Dim ptA As Point3d = poly1.GetPoint3dAt(i)

            For j As Integer = 0 To poly2.NumberOfVertices - 1
                Dim ptB As Point3d = poly2.GetPoint3dAt(j)

                Dim distance As Double = ptA.DistanceTo(ptB)

                If distance < minDistance Then
                    minDistance = distance
                End If
            Next
        Next

        Return minDistance
    End Function


End Class
