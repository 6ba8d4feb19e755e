' Reads settings from ValueReader section "Page18" into class members, then takes a selection of
' exactly two section polylines plus one path, which is either a polyline or circles marked with
' color index 3. A circle path is passed whole to CircleRouteBuilder. A polyline path is split
' into segments lettered from "A": straight segments become PolyPT entries passed to OPEN1, OPEN2
' or OPEN3, and arc segments become routePT entries passed to Open. Start begins at a picked point
' and is moved as the parts are placed. The path letters are then drawn as MText, and with
' Rendering on, a sweep surface of the section is added near the final Start before
' valrirel.one.Calculate runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports obmelia.PrileNor

Partial Public Class route_open

    Public Sub getpolyortext()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        For Each fi As System.Reflection.FieldInfo In Me.GetType().GetFields(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
            If fi.FieldType Is GetType(Boolean) Then fi.SetValue(Me, False)
        Next

        Sheet_Metal.parameter()
        Dim ROcase As String = ValueReader.GETstring("Page18", "", "Tal")
        ' A value of "1" sets InRoute and "2" sets OutRo; any other value leaves both as they are
        ' after the reset above.
        If ROcase = "1" Then InRoute = True Else If ROcase = "2" Then OutRo = True
        CIRbend = ValueReader.GETBoolean("Page18", "", "CIRbend")
        CIRbend_Section = ValueReader.GETdouble("Page18", "", "CIRbend_Section")


        ' EXarc and EXvalue (read below) decide the trimming further down: a straight segment that
        ' meets an arc at exactly 90 degrees is shortened by EXvalue when more than 100 would
        ' remain.
        EXarc = ValueReader.GETBoolean("Page18", "", "EX")


        Num = ValueReader.GETBoolean("Page18", "", "NUM")
        Numst = ValueReader.GETstring("Page18", "", "Prefix")
        CTcolor = ValueReader.GETdouble("Page18", "", "Alcor")
        InHoleBend = ValueReader.GETBoolean("Page18", "", "Cnt")

        Link = ValueReader.GETBoolean("Page18", "", "Link")
        Rendering = ValueReader.GETBoolean("Page18", "", "Rendering")

        LenAndSet = ValueReader.GETdouble("Page18", "", "LenAndSet")
        ArcLenght = ValueReader.GETdouble("Page18", "", "ArcLenght")
        ' Every read and geometry step from here on is inside this Try, so an exception is
        ' reported as an editor message instead of leaving the command.
        Try
            NumberHeight = ValueReader.GETdouble("Page18", "", "Texthight")
            EXvalue = ValueReader.GETdouble("Page18", "", "EXvalue")


            Dim pso As New PromptSelectionOptions()
            pso.MessageForAdding = "请选择截面与路径"

            '选择对象
            Dim Ostate As PromptSelectionResult = ed.GetSelection(pso)
            ' A cancelled or empty selection ends the command here, before any transaction is
            ' opened.
            If Ostate.Status <> PromptStatus.OK Then
                ed.WriteMessage("未选择截面与路径")
                Exit Sub
            End If
            CIRsegmentation = ValueReader.GETdouble("Page18", "", "CIRsegmentation")
            Join = ValueReader.GETBoolean("Page18", "", "ROJoin")
            JoinPC = ValueReader.GETBoolean("Page18", "", "ROJoinPC")
            CornerNeighbor = ValueReader.GETBoolean("Page18", "", "CNCN")
            Dim polys As New List(Of Polyline)
            Dim path As Polyline = Nothing
            Dim cirpath As Circle = Nothing
            Dim cirs As New List(Of Circle)
            Dim linesCT As New List(Of Line)
            Dim linesOR As New List(Of Line)
            ' Entities are opened for read only and cloned, so the copies can still be used after
            ' this transaction is disposed without a commit.
            Using tr As Transaction = doc.TransactionManager.StartTransaction
                For Each obj As ObjectId In Ostate.Value.GetObjectIds
                    Dim ent As Entity = TryCast(tr.GetObject(obj, OpenMode.ForRead), Entity)

                    ' Sorting rule: a color-3 polyline becomes the path (if there are several, the
                    ' last one read wins), color-3 circles are path candidates, and other
                    ' polylines are section candidates. Lines go to linesCT when their color index
                    ' equals CTcolor and to linesOR otherwise.
                    If TypeOf (ent) Is Polyline Or TypeOf (ent) Is Circle Then
                        If ent.ColorIndex = 3 Then
                            If TypeOf (ent) Is Polyline Then
                                path = DirectCast(ent.Clone(), Polyline)
                            End If
                            '找到路径后，用最长的圆识别作为圆弧起点,但不影响过程
                            If TypeOf (ent) Is Circle Then
                                cirs.Add(DirectCast(ent.Clone(), Circle))
                            End If
                        Else
                            If TypeOf (ent) Is Polyline Then polys.Add(DirectCast(ent.Clone(), Polyline))
                        End If
                    End If
                    '线作为过渡方向示意线
                    If TypeOf (ent) Is Line Then
                        If ent.ColorIndex = CTcolor Then
                            linesCT.Add(DirectCast(ent.Clone(), Line))
                        Else
                            linesOR.Add(DirectCast(ent.Clone(), Line))
                        End If
                    End If
                Next
            End Using
            '找圆，但不影响过程
            If cirs.Count > 0 Then
                ' Keeps the circle with the largest radius as the circular path; on equal radii
                ' the first one found is kept.
                Dim MaxNUMC As Double = Double.MinValue
                For Each cir In cirs
                    If cir.Radius > MaxNUMC Then
                        MaxNUMC = cir.Radius
                        cirpath = cir
                    End If
                Next
            End If

            ' A polyline path and a circle path in the same selection are refused, so at most one
            ' of the two branches below runs.
            If path IsNot Nothing And cirpath IsNot Nothing Then
                ed.WriteMessage("识别到多条路径，圆与多段线" & vbCrLf)
                Exit Sub
            End If
            ' Layout mode 3 needs at least one linesCT line; without one, mode 1 is used and the
            ' user is told.
            If along = 3 And linesCT.Count = 0 Then
                ed.WriteMessage("未找到搭边示意线，已使用JMK1搭边方式" & vbCrLf)
                along = 1
            End If

            ' Exactly two non-path polylines are required as the section pair; more or fewer ends
            ' the command.
            If polys.Count > 2 Then
                ed.WriteMessage("无法确定截面" & vbCrLf)
                Exit Sub
            End If
            If polys.Count < 2 Then
                ed.WriteMessage("未识别到截面,请根据规则绘制截面" & vbCrLf)
                Exit Sub
            End If

            If path Is Nothing And cirpath Is Nothing Then
                ed.WriteMessage("未识别到路径" & vbCrLf)
                Exit Sub
            End If

            ' The two section polylines are cloned again and paired with an empty MText.
            ' GETopenPOLY is called with mode 2, and only the first result is used as OB, which
            ' supplies the section geometry, thickness and angles used below.
            Dim twP As New List(Of twoPoly)
            twP.Add(New twoPoly(DirectCast(polys(0).Clone, Polyline), DirectCast(polys(1).Clone, Polyline), New MText))
            Dim OB = Sheet_Metal.GETopenPOLY(New List(Of MText), twP, ed, 2)(0)
            ' The command stops when Thickness is smaller than RMthickness.
            If OB.Thickness < OB.RMthickness Then
                ed.WriteMessage("材料厚度不合理")
                Exit Sub
            End If
            Dim PPO1 As New PromptPointOptions("请选择放置位置: ")
            Dim ptres As PromptPointResult = ed.GetPoint(PPO1)
            ' Cancelling the point prompt leaves the method right away, so the Calculate call at
            ' the end is skipped.
            If ptres.Status <> PromptStatus.OK Then Return
            Dim Start = ptres.Value


            '圆截面路径
            If cirpath IsNot Nothing Then
                Dim CIR As New CircleRouteBuilder
                ' The circle branch places everything through CircleRouteBuilder. Because path is
                ' Nothing here, the polyline branch below is skipped.
                CIR.OpenrouteCir(OB, cirpath, Start, Me, linesCT)
            End If


            If path IsNot Nothing Then
                Dim CTst As Boolean = False
                Dim P1 As Polyline = Nothing
                Dim P2 As Polyline = Nothing
                Dim ndt As Integer
                Dim CNC As Boolean
                Dim dt As Line = Nothing

                ' The checks below read P1, P2, ndt and CTst after this call, and the rendering
                ' step reads dt, so this call is relied on to set them.
                ComputeOffsetDirection(OB.Poly_red, path, ed, P1, P2, ndt, CNC, CTst, dt)

                ' The loop below reads P2 at the same vertex index as P1, which is why the two
                ' vertex counts must match.
                If P1 Is Nothing Or P2 Is Nothing Or ndt = 0 Then Exit Sub
                If P1.NumberOfVertices <> P2.NumberOfVertices Then Exit Sub
                If CTst = False Then Exit Sub
                Dim listaaa As New List(Of PolyPT)
                Dim cl As New List(Of routePT)
                Dim EXstp As Boolean = False
                Dim Exend As Boolean = False
                Dim Exap As Boolean = False

                Dim Listed As New List(Of String)
                ' Each i is the segment from vertex i to vertex i+1. The closing segment of a
                ' closed path is handled after the loop.
                For i As Integer = 0 To P1.NumberOfVertices - 2
                    Dim pfrist = P1.GetPoint3dAt(i)
                    Dim psencod = P1.GetPoint3dAt(i + 1)
                    Dim vfrost = P2.GetPoint3dAt(i)
                    Dim vend = P2.GetPoint3dAt(i + 1)
                    ' The label is a letter counted from "A": i=0 gives "A" and i=2 gives "C".
                    ' Listed keeps the labels in segment order for the MText step.
                    Dim LNnum As String = Chr(65 + i)
                    Listed.Add(LNnum)

                    ' Straight segments (bulge 0) go to listaaa with their own length and end
                    ' angles. Arc segments go to cl.
                    If P1.GetBulgeAt(i) = 0 Then

                        Dim segLine As New Line(pfrist, psencod)
                        Dim angstA As Double
                        Dim strA As String
                        ' Each end angle is taken at one end of the segment, using the other end
                        ' and the matching P2 vertex as the other two points. PolyPT receives 180
                        ' minus each angle.
                        Sheet_Metal.direction(pfrist, psencod, vend, angstA, strA)

                        Dim angend As Double
                        Sheet_Metal.direction(psencod, pfrist, vfrost, angend, strA)
                        Dim linelength = segLine.Length

                        ' On a closed path whose closing segment is an arc, the first straight
                        ' segment is checked against that arc. Exap records the result for the
                        ' closing segment, and Exend trims this segment.
                        If P1.Closed And i = 0 And P1.GetBulgeAt(P1.NumberOfVertices - 1) <> 0 Then
                            Dim arrs = P1.GetArcSegment2dAt(P1.NumberOfVertices - 1)
                            Dim angle As Double
                            Sheet_Metal.direction(New Point3d(arrs.Center.X, arrs.Center.Y, 0), pfrist, psencod, angle, "")
                            If EXarc = True And angle = 90 Then
                                If linelength - EXvalue > 100 Then
                                    Exap = True
                                    Exend = True
                                End If
                            End If
                        End If
                        ' Exend can also still be set by the previous arc iteration, which leaves
                        ' it for the straight segment that follows. The 100 check is repeated
                        ' against the current length. Resetting Exend afterwards stops the trim
                        ' from reaching later segments.
                        If Exend = True Then
                            If linelength - EXvalue > 100 Then
                                linelength = linelength - EXvalue

                            End If
                        End If
                        Exend = False


                        ' When the next segment is an arc at 90 degrees, this segment loses
                        ' EXvalue at its far end, and EXstp passes the flag to that arc's routePT.
                        ' Example: length 500 with EXvalue 50 becomes 450; if the start trim above
                        ' also applied, 450 becomes 400.
                        If P1.GetBulgeAt(i + 1) <> 0 Then
                            Dim Arcs = P1.GetArcSegment2dAt(i + 1)
                            Dim Arcangle As Double
                            Sheet_Metal.direction(pfrist, psencod, New Point3d(Arcs.Center.X, Arcs.Center.Y, 0), Arcangle, "")
                            If EXarc = True And Arcangle = 90 Then
                                If linelength - EXvalue > 100 Then
                                    linelength = linelength - EXvalue
                                    EXstp = True
                                End If
                            End If
                        End If
                        listaaa.Add(New PolyPT(OB.Poly_red, OB.Poly_white, OB.Thickness, OB.RMthickness, linelength, 180 - angstA, 180 - angend, ndt, OB.K, 1, LNnum, Nothing))
                    Else


                        ' An arc followed by a straight segment sets Exend when their angle is 90
                        ' degrees. Exend is not cleared after this arc's routePT is built, so the
                        ' next straight iteration trims itself.
                        If i < P1.NumberOfVertices - 2 AndAlso P1.GetBulgeAt(i + 1) = 0 Then

                            Dim ex As New Line(psencod, P1.GetPoint3dAt(i + 2))
                            Dim arcs = P1.GetArcSegment2dAt(i)
                            Dim angst As Double
                            Sheet_Metal.direction(New Point3d(arcs.Center.X, arcs.Center.Y, 0), psencod, P1.GetPoint3dAt(i + 2), angst, "")
                            If EXarc = True And angst = 90 Then
                                If ex.Length - EXvalue > 100 Then
                                    Exend = True
                                End If
                            End If
                        End If
                        ' For the first segment of a closed path, the closing segment is checked
                        ' against this arc. EXstp marks this arc, and Exap makes the straight
                        ' closing segment lose EXvalue later.
                        If P1.Closed And i = 0 Then
                            Dim ex As New Line(P1.GetPoint3dAt(P1.NumberOfVertices - 1), pfrist)
                            Dim arcs = P1.GetArcSegment2dAt(i)
                            Dim angend As Double
                            Sheet_Metal.direction(New Point3d(arcs.Center.X, arcs.Center.Y, 0), pfrist, P1.GetPoint3dAt(P1.NumberOfVertices - 1), angend, "")
                            If EXarc = True And angend = 90 Then
                                If ex.Length - EXvalue > 100 Then
                                    EXstp = True
                                    Exap = True
                                End If
                            End If
                        End If
                        ' The last loop segment of a closed path compares its arc with the closing
                        ' segment, so that segment can be trimmed through Exend.
                        If i = P1.NumberOfVertices - 2 And P1.Closed Then
                            Dim ex As New Line(psencod, P1.GetPoint3dAt(0))
                            Dim arcs = P1.GetArcSegment2dAt(i)
                            Dim angtEX As Double
                            Sheet_Metal.direction(New Point3d(arcs.Center.X, arcs.Center.Y, 0), psencod, P1.GetPoint3dAt(0), angtEX, "")
                            If EXarc = True And angtEX = 90 Then
                                If ex.Length - EXvalue > 100 Then
                                    Exend = True
                                End If
                            End If
                        End If

                        ' Arc parts take length and angles from OB rather than from the segment.
                        ' The segment itself is described by P1, P2 and the two vertex indexes.
                        Dim LintPT = New PolyPT(OB.Poly_red, OB.Poly_white, OB.Thickness, OB.RMthickness, OB.Lenght, OB.Angle1, OB.Angle2, ndt, OB.K, 1, LNnum, Nothing)
                        cl.Add(New routePT(P1, P2, LintPT, i, i + 1, CNC, EXstp, Exend, LNnum))

                        ' Only EXstp is cleared here. Exend is kept for the next straight segment.
                        EXstp = False
                    End If

                Next
                '单独创建路径最后一条线
                Dim Lst As Double = P1.GetBulgeAt(P1.NumberOfVertices - 1)
                If P1.Closed Then
                    ' The closing label follows the loop's last letter: a closed path with 4
                    ' vertices has loop labels A to C, and the closing segment is "D".
                    Dim LNnum As String = Chr(65 + P1.NumberOfVertices - 1)

                    If Lst = 0 Then
                        Dim pst As Point3d = P1.GetPoint3dAt(P1.NumberOfVertices - 1)
                        Dim pen As Point3d = P1.GetPoint3dAt(0)
                        Dim vst As Point3d = P2.GetPoint3dAt(P2.NumberOfVertices - 1)
                        Dim ven As Point3d = P2.GetPoint3dAt(0)

                        Dim li As New Line(pst, pen)
                        Dim angst As Double
                        Dim stra As String
                        Sheet_Metal.direction(pst, pen, ven, angst, stra)
                        Dim angend As Double
                        Sheet_Metal.direction(pen, pst, vst, angend, stra)
                        Dim ld = li.Length
                        ' Both trims can apply here and neither checks the 100 limit again: a 600
                        ' segment with EXvalue 50 becomes 500.
                        If Exap = True Then
                            ld = ld - EXvalue

                        End If


                        '处理起点或终点是否是圆弧
                        If Exend = True Then
                            ld = ld - EXvalue


                        End If
                        listaaa.Add(New PolyPT(OB.Poly_red, OB.Poly_white, OB.Thickness, OB.RMthickness, ld, 180 - angst, 180 - angend, ndt, OB.K, 1, LNnum, Nothing))


                    Else
                        ' A closing arc takes Exap as its Exend flag. EXstp still holds the value
                        ' set by the last loop segment, if that segment was straight and met this
                        ' arc at 90 degrees.
                        If Exap = True Then
                            Exend = True
                        End If
                        Dim layt = (New PolyPT(OB.Poly_red, OB.Poly_white, OB.Thickness, OB.RMthickness, OB.Lenght, OB.Angle1, OB.Angle2, ndt, OB.K, 1, LNnum, Nothing))

                        cl.Add(New routePT(P1, P2, layt, P1.NumberOfVertices - 1, 0, CNC, EXstp, Exend, LNnum))
                    End If
                End If
                '--------------------------------------添加线上线段标记---------------------------------------------------------
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' Labels are drawn for loop segments only, so the closing segment of a closed
                    ' path gets no MText.
                    For i As Integer = 0 To P1.NumberOfVertices - 2
                        Dim ptst = P1.GetPoint3dAt(i)
                        Dim pten = P1.GetPoint3dAt(i + 1)
                        Dim ptap = P1.GetBulgeAt(i)

                        Dim txx As New MText()

                        If ptap = 0 Then
                            ' A straight label sits at the chord midpoint, e.g. (0,0) to (100,0)
                            ' gives (50,0). An arc label uses the point from getARCcenter.
                            txx.Location = New Point3d((ptst.X + pten.X) / 2, (ptst.Y + pten.Y) / 2, 0)
                        Else

                            Dim arcs = P1.GetArcSegment2dAt(i)
                            Dim fri As New dalbeno.LengthHelpers.ArcCenterHelper
                            txx.Location = fri.getARCcenter(arcs, ptst, pten)

                        End If
                        txx.TextHeight = 50
                        txx.Contents = Listed(i)
                        txx.Attachment = AttachmentPoint.MiddleCenter
                        txx.ColorIndex = 1
                        btr.AppendEntity(txx)
                        trans.AddNewlyCreatedDBObject(txx, True)
                    Next

                    trans.Commit()
                End Using
                ' pointf keeps the picked Y so that rows of parts can return to it.
                Dim pointf = Start
                Dim ro As New valrirel.ROandSM '路径ro
                Dim RO0 = 0
                ''-----------------------------------

                If ValueReader.GETBoolean("Page18", "", "Start") Then
                    ro.CT_st = True
                    ro.CT_en = True
                Else
                    ro.CT_st = False
                    ro.CT_en = False
                End If

                For i = 0 To listaaa.Count - 1
                    ' Each straight part is given the current Start, which changes between parts
                    ' when a run ends and after each arc part.
                    listaaa(i).StartPoint = Start
                    Dim RON = listaaa(i).SN

                    '木桶
                    If RO0 = 0 Then
                        For ii = i To listaaa.Count - 1
                            If ii < listaaa.Count - 1 Then
                                If listaaa(ii + 1).SN = Chr(Asc(listaaa(ii).SN) + 1) Then
                                    If RO0 = 0 Then
                                        RO0 = RO0 + 2
                                    Else
                                        RO0 = RO0 + 1
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                        ' A part with no consecutive successor still counts as a run of one.
                        If RO0 = 0 Then RO0 = 1 '单件
                    End If

                    If i < listaaa.Count - 1 Then
                        ro.lastp = False
                    Else
                        ro.lastp = True
                    End If
                    '拼接角度
                    If Join = True Or CornerNeighbor = True Then
                        If ro.CT_st = True Then
                            ro.CT_st = False
                        Else
                            If ro.CT_st = False Then
                                ro.CT_st = True
                            End If
                        End If
                        If ro.CT_en = True Then
                            ro.CT_en = False
                        Else
                            If ro.CT_en = False Then
                                ro.CT_en = True
                            End If

                        End If
                    End If
                    ' For straight parts Angle1 was stored as 180 minus the end angle, so this
                    ' gets the end angle back. Example: end angle 60 gives AL = |90-60|×2 = 60,
                    ' and the thickness value is Thickness×sin 60° ≈ 0.866×Thickness. At exactly
                    ' 90 the value from an earlier part is left unchanged in ro.
                    Dim ANGLM = 180 - listaaa(i).Angle1
                    Dim ANGLM1 = 180 - listaaa(i).Angle2
                    If ANGLM <> 90 Then
                        Dim AL = Math.Abs((90 - ANGLM) * 2)
                        Dim rad = AL * Math.PI / 180
                        ro.Thinckness_CT_st = listaaa(i).Thickness * Math.Sin(rad)
                    End If
                    If ANGLM1 <> 90 Then
                        Dim AL = Math.Abs((90 - ANGLM1) * 2)
                        Dim rad = AL * Math.PI / 180
                        ro.Thinckness_CT_en = listaaa(i).Thickness * Math.Sin(rad)
                    End If


                    ' Neither option gives OPEN1 per part. Join gives OPEN3 over each run of
                    ' consecutively lettered parts, a lone part being a run of one. CornerNeighbor
                    ' alone gives OPEN2.
                    If listaaa(i).Poly_red IsNot Nothing Then
                        If Join = False And CornerNeighbor = False Then
                            OPEN1(listaaa(i), linesOR, Start)
                        End If


                        If Join = True And RO0 > 0 Then
                            OPEN3(listaaa, i, ro, linesOR, Start, RO0)
                        End If

                        If Join = False And CornerNeighbor = True Then
                            OPEN2(listaaa(i), linesOR, Start, ro)
                        End If

                    End If
                    ' With Join on, Y returns to the picked point's Y when a run ends.
                    If Join = True And RO0 = 0 Then '木桶
                        Start = New Point3d(Start.X, pointf.Y, 0)
                    End If
                Next


                '拼接角度
                For Each la As routePT In cl
                    Open(la, Start, linesCT)
                    Start = New Point3d(ArcSpacing.X + 100, Start.Y, 0)
                Next

                If Rendering = True Then
                    Dim td As New SweepSurfaceBuilder
                    Dim polyre As New Polyline
                    Dim polySE = OB.Poly_red
                    ' A closed path is copied vertex by vertex, with its bulges, into a new
                    ' polyline whose Closed flag is not set. An open path is used directly.
                    If path.Closed = True Then
                        For i = 0 To path.NumberOfVertices - 1
                            polyre.AddVertexAt(i, New Point2d(path.GetPoint3dAt(i).X, path.GetPoint3dAt(i).Y), path.GetBulgeAt(i), 0, 0)
                        Next
                    Else
                        polyre = path


                    End If
                    ' The section is turned about Z around its first vertex by the difference
                    ' between the dt line's angle and the path's starting direction. For an arc
                    ' start, that direction is the tangent from GetStartTangentLine.
                    Dim hu0 = dt.Angle
                    Dim hu As Double
                    If polyre.GetBulgeAt(0) = 0 Then
                        hu = New Line(polyre.GetPoint3dAt(0), polyre.GetPoint3dAt(1)).Angle
                    Else
                        Dim arcs = polyre.GetArcSegment2dAt(0)
                        hu = GetStartTangentLine(arcs).Angle
                    End If


                    If hu0 <> hu Then
                        Dim matrix = Matrix3d.Rotation((hu - hu0), Vector3d.ZAxis, polySE.GetPoint3dAt(0))
                        polySE.TransformBy(matrix)
                    End If

                    ' A quarter turn about the path's starting direction, at the section's first
                    ' vertex, takes the section out of the XY plane before it is moved and swept.
                    If polyre.GetBulgeAt(0) = 0 Then
                        Dim LL = CLine(New Line(polyre.GetPoint3dAt(0), polyre.GetPoint3dAt(1)))

                        Dim HL3 = (LL.EndPoint - LL.StartPoint).GetNormal()
                        Dim matrix As Matrix3d = Matrix3d.Rotation(-Math.PI / 2, HL3, polySE.GetPoint3dAt(0))
                        polySE.TransformBy(matrix)
                    Else
                        Dim arcs = polyre.GetArcSegment2dAt(0)

                        Dim LL = CLine(GetStartTangentLine(arcs))

                        Dim HL3 = (LL.EndPoint - LL.StartPoint).GetNormal()
                        Dim matrix As Matrix3d = Matrix3d.Rotation(-Math.PI / 2, HL3, polySE.GetPoint3dAt(0))
                        polySE.TransformBy(matrix)
                    End If


                    ' The section's first vertex is moved onto the path's first vertex so the
                    ' sweep starts at the path start.
                    Dim matrixmove As Matrix3d = Matrix3d.Displacement(polyre.GetPoint3dAt(0) - polySE.GetPoint3dAt(0))
                    polySE.TransformBy(matrixmove)
                    Dim obeu = td.CreateSweepSurface(polySE, polyre)

                    ' Three fixed rotations about the Y, X and Z axes through the path start are
                    ' applied to the surface in that order. The surface is then moved so the path
                    ' start lands on the final Start.
                    Dim matrix1 As Matrix3d = Matrix3d.Rotation(-35.0 / 180.0 * Math.PI, Vector3d.YAxis, path.GetPoint3dAt(0))
                    obeu.TransformBy(matrix1)
                    Dim matrix2 As Matrix3d = Matrix3d.Rotation(45 / 180.0 * Math.PI, Vector3d.XAxis, path.GetPoint3dAt(0))
                    obeu.TransformBy(matrix2)

                    Dim matrix3 As Matrix3d = Matrix3d.Rotation(50 / 180.0 * Math.PI, Vector3d.ZAxis, path.GetPoint3dAt(0))
                    obeu.TransformBy(matrix3)

                    Dim ps As Point3d = path.GetPoint3dAt(0)
                    Dim ps1 As Point3d = Start
                    Dim matrixstart As Matrix3d = Matrix3d.Displacement(ps1 - ps)
                    obeu.TransformBy(matrixstart)

                    Using transs As Transaction = db.TransactionManager.StartTransaction
                        Dim bt As BlockTable = DirectCast(transs.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        Dim btr As BlockTableRecord = DirectCast(transs.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                        ' The surface gets color index 9 and is appended to model space in its own
                        ' transaction.
                        obeu.ColorIndex = 9
                        btr.AppendEntity(obeu)
                        transs.AddNewlyCreatedDBObject(obeu, True)

                        transs.Commit()
                    End Using
                End If

            End If
        Catch ex As Exception
            ' Errors are only reported to the editor; entities already committed in earlier
            ' transactions stay in the drawing.
            ed.WriteMessage(vbLf & "发生错误: " & ex.Message & vbCrLf)
        End Try
        '载入变量D8
        Dim LOADVAR = New valrirel.one
        ' This runs after the Try finishes or an exception is caught. The Exit Sub and Return
        ' paths inside the Try leave the method before reaching it.
        LOADVAR.Calculate(KeyPath, _softKey)

    End Sub
End Class
