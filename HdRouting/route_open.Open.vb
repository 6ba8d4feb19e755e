' Builds an unfolded layout of a routed sheet-metal part in the active AutoCAD document's model
' space. It works through the segments of routePT.poly.Poly_red inside one transaction that is
' committed only at the end. Straight segments become either a flat rectangular strip stacked
' downward from StartPoint, or a sector between two concentric arcs stacked upward from PT1.
' Bulged segments are measured here and then drawn by inHBDtrue or inHBDfalse. The running
' extremes in MINptX and MAXptX size a frame drawn around everything, and a scaled copy of the red
' and white polylines, with the collected lines and segment numbers, is placed below as a welding
' schematic. The method reads members declared elsewhere (along, EXvalue, Num, InHoleBend and
' others), may clear InHoleBend, and sets ArcSpacing.
Imports System.Data.OleDb
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports valrirel.Sheet_Metal
Imports dalbeno.LengthHelpers
Imports obmelia.PrileNor

Partial Public Class route_open



    ''' <summary>
    ''' StartPoint is passed ByVal and is moved down as flat strips are stacked, so the caller's
    ''' point does not change. CMline is only forwarded to the start/end and width helpers.
    ''' </summary>
    Sub Open(ByVal routePT As routePT, ByVal StartPoint As Point3d, ByVal CMline As List(Of Line))
        Dim F As New dalbeno.LengthHelpers.ArcCenterHelper
        ' Uses whichever document is active at call time, and every entity goes into its model
        ' space.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim acEd As Editor = acDoc.Editor

        ' MINptX starts at the lowest possible values and is only ever raised, so it ends as the
        ' top-right extreme (largest X and Y) of what was drawn. MAXptX starts at the highest
        ' values and is only lowered, so it ends as the bottom-left. The sentinels make the first
        ' comparison always replace them.
        Dim MINptX As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim MAXptX As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)

        ' Nothing is committed until the very end. If any step throws, disposing the uncommitted
        ' transaction discards every entity added so far.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Opened for write because every drawn entity is appended here.
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim poly As Polyline = routePT.poly.Poly_red
            ' Only the chord of this arc, at index routePT.Pst of route1, is used below.
            Dim HYarc As CircularArc2d = routePT.route1.GetArcSegment2dAt(routePT.Pst)

            ' biaoTouH scales text heights, dimension sizes and spacing throughout, and it comes
            ' from the shortest segment of poly.
            Dim biaoTouH As Double = MinSegmentLength(poly)
            Dim exOffset As Double = 0
            ' exOffset lifts the first PT1 by EXvalue when either end extension is on.
            If routePT.EXst = True Or routePT.EXen = True Then
                exOffset = EXvalue
            End If

            ' Chord length of HYarc: endpoints (0,0) and (30,40) give 50. Half of it shifts PT1
            ' right here, and each bend later moves PT1 right by lenAn / 2 - 1.
            Dim lenAn As Double = Sqrt((HYarc.EndPoint.X - HYarc.StartPoint.X) * (HYarc.EndPoint.X - HYarc.StartPoint.X) + (HYarc.EndPoint.Y - HYarc.StartPoint.Y) * (HYarc.EndPoint.Y - HYarc.StartPoint.Y))
            ' PT1 anchors the arc-type pieces, which stack upward from here, while flat strips
            ' stack downward from StartPoint.
            Dim PT1 As New Point3d(StartPoint.X + lenAn / 2, StartPoint.Y + biaoTouH * 5 + exOffset, 0)

            ' lineList is handed to the start/end and width helpers and later drawn onto the
            ' schematic. mtextList collects segment numbers that are appended only after being
            ' moved onto the schematic.
            Dim lineList As New List(Of Line)
            Dim mtextList As New List(Of MText)
            ' i is the running piece number shown in labels. It rises by one per piece, or by two
            ' when a bend absorbs the following straight segment.
            Dim i As Integer = 1
            Dim along1 As Boolean
            ' along values 1 and 2 pick the start or end normal. Any other value, including 3,
            ' leaves along1 at its default False.
            If CType(along, Double) = 1 Then '始端法线
                along1 = True
            End If
            If CType(along, Double) = 2 Then '末端法线
                along1 = False
            End If
            ' lian is set by a bend that absorbed the next straight segment (hbdali = 2), so that
            ' the next pass is skipped.
            Dim lian As Boolean = False
            ' entlist holds the entities of a flat strip whose drawing is deferred because an
            ' in-hole bend follows it. veNum records that strip's segment index.
            Dim entlist As New List(Of Entity)
            Dim lastHBD As Boolean = False

            Dim veNum As Integer

            ' st_b carries the previous segment's bulge into the next pass. It starts at 0, so the
            ' first segment is treated as following a straight one.
            Dim st_b As Double

            ' The width and height of the straight neighbour that matched an in-hole bend;
            ' declared outside the loop, they survive between passes.
            Dim lefthbdU As Double
            Dim lefthbdw As Double

            ' Visits each segment of the open polyline (NumberOfVertices - 1 of them).
            ' GetBulgeAt(jj + 1) reads the following segment's bulge.
            For jj = 0 To poly.NumberOfVertices - 2
                ' A skipped pass does not reach the st_b update at the end, so st_b is set here
                ' to the bulge of the skipped segment.
                If lian = True Then
                    lian = False
                    st_b = poly.GetBulgeAt(jj)
                Else

                    Dim ysPt As Point3d = poly.GetPoint3dAt(jj)
                    Dim ynext As Point3d = poly.GetPoint3dAt(jj + 1)

                    Dim b1 As Double = poly.GetBulgeAt(jj)
                    Dim b2 As Double = poly.GetBulgeAt(jj + 1)
                    ' A zero bulge means a straight segment; the Else branch handles a bend.
                    If b1 = 0 Then
                        ' The segment's direction angle, rounded to five places, is passed to the
                        ' helpers and used in the radius projection below.
                        Dim ang As Double = Round(GETAngle(ysPt, ynext), 5)

                        Dim stspt As New Point3d
                        Dim enspt As New Point3d
                        ' along = 3 selects the GETnewSTEN1 variant. Both variants fill stspt and
                        ' enspt by reference.
                        If CType(along, Double) = 3 Then
                            GETnewSTEN1(poly, routePT.poly.Poly_white, stspt, enspt, jj, ang, along1, routePT.poly.Thickness, lineList, CMline)
                        Else
                            GETnewSTEN(poly, routePT.poly.Poly_white, stspt, enspt, jj, ang, along1, routePT.poly.Thickness, lineList, CMline)
                        End If

                        ' When the previous segment was an arc, the piece starts exactly at the
                        ' shared vertex instead of the helper's point. Likewise, an arc after the
                        ' segment pins the end to the next vertex.
                        If st_b <> 0 Then
                            stspt = ysPt
                        End If

                        If b2 <> 0 Then
                            enspt = ynext
                        End If
                        ' wh is the straight length between the chosen start and end, and it
                        ' becomes the height of a flat strip.
                        Dim wh As Double = F.lineL(New Line(stspt, enspt))


                        Dim Polyxs1 As New Polyline
                        Dim Polyxs2 As New Polyline
                        Dim ofcK1 As Double
                        Dim ofcK2 As Double
                        ' Produces two offset polylines for this segment. Their arcs at index Pst
                        ' are compared below to choose between a flat strip and a sector.
                        GETofcPoly(routePT, poly, stspt, enspt, Polyxs1, Polyxs2, ofcK1, ofcK2, ang)


                        Dim ss As Double = Polyxs2.NumberOfVertices

                        ' Both offset polylines are read at routePT.Pst, so that index must hold
                        ' an arc segment in each of them.
                        Dim Arc1 As CircularArc2d = Polyxs1.GetArcSegment2dAt(routePT.Pst)
                        Dim Arc2 As CircularArc2d = Polyxs2.GetArcSegment2dAt(routePT.Pst)

                        ' The points at Pst and Pen on each offset polyline are the end pairs
                        ' handed to GETCA.
                        Dim arcpt1 As Point3d = Polyxs1.GetPoint3dAt(routePT.Pst)
                        Dim arcpt2 As Point3d = Polyxs1.GetPoint3dAt(routePT.Pen)
                        Dim arcpt3 As Point3d = Polyxs2.GetPoint3dAt(routePT.Pst)
                        Dim arcpt4 As Point3d = Polyxs2.GetPoint3dAt(routePT.Pen)


                        Dim st1 As Double
                        Dim en1 As Double
                        Dim st2 As Double
                        Dim en2 As Double
                        Dim st3 As Double
                        Dim en3 As Double
                        Dim st4 As Double
                        Dim en4 As Double
                        ' From GETCA, en1 is used as the developed length, en2/en4 or st2/st4 are
                        ' compared as angles, and st1 divides their difference.
                        GETCA(Arc1, arcpt1, arcpt2, st1, en1, st2, en2)
                        GETCA(Arc2, arcpt3, arcpt4, st3, en3, st4, en4)

                        ' Equal radii (within 0.01) mean the segment unfolds to a rectangle,
                        ' provided en1 also exceeds 5. Otherwise the piece is drawn as a sector
                        ' between two arcs.
                        If Abs(Arc1.Radius - Arc2.Radius) < 0.01 And en1 > 5 Then

                            ' When the next segment is a bend and in-hole bends are on, this strip
                            ' is held in entlist so the bend handling decides whether it is drawn
                            ' on its own.
                            If b2 <> 0 And InHoleBend = True Then
                                lastHBD = True
                                veNum = jj
                            Else
                                lastHBD = False
                            End If
                            ' Each active extension lengthens the strip by EXvalue: en1 = 200 with
                            ' both on and EXvalue = 10 gives 220.
                            If routePT.EXst = True Then en1 += EXvalue
                            If routePT.EXen = True Then en1 += EXvalue
                            ' A rectangle hanging down from StartPoint, with vertices top-left,
                            ' bottom-left, bottom-right, top-right, width en1 and height wh.
                            Dim wt As New Polyline
                            wt.AddVertexAt(0, New Point2d(StartPoint.X, StartPoint.Y), 0, 0, 0)
                            wt.AddVertexAt(1, New Point2d(StartPoint.X, StartPoint.Y - wh), 0, 0, 0)
                            wt.AddVertexAt(2, New Point2d(StartPoint.X + en1, StartPoint.Y - wh), 0, 0, 0)
                            wt.AddVertexAt(3, New Point2d(StartPoint.X + en1, StartPoint.Y), 0, 0, 0)

                            Dim cornerPt As Point3d = wt.GetPoint3dAt(2)
                            ' The bottom-right corner's X pushes the right extreme, and the top
                            ' edge's Y pushes the top extreme.
                            If cornerPt.X > MINptX.X Then
                                cornerPt = wt.GetPoint3dAt(2)
                                MINptX = New Point3d(cornerPt.X, MINptX.Y, 0)
                            End If
                            If wt.GetPoint3dAt(0).Y > MINptX.Y Then
                                MINptX = New Point3d(MINptX.X, wt.GetPoint3dAt(0).Y, 0)
                            End If
                            wt.Closed = True
                            wt.Layer = Sheet_Metal.layerName1
                            If Sheet_Metal.Bylayer1 = False Then
                                wt.ColorIndex = Sheet_Metal.acColor_JG
                                wt.Linetype = "Continuous"
                            End If
                            ' Deferred strips are not appended now; they go in when entlist is
                            ' flushed after the following bend.
                            If lastHBD = False Then

                                acBlkTblRec.AppendEntity(wt)

                                acTrans.AddNewlyCreatedDBObject(wt, True)
                            Else
                                entlist.Add(wt)
                            End If

                            ' Piece number placed left of the strip, centred on its height.
                            Dim txt As New MText
                            txt.Location = New Point3d(StartPoint.X - biaoTouH * 4, StartPoint.Y - wh / 2, 0)
                            txt.TextHeight = biaoTouH * 2
                            txt.Contents = i
                            txt.Attachment = AttachmentPoint.MiddleCenter
                            txt.ColorIndex = 2
                            If lastHBD = False Then

                                acBlkTblRec.AppendEntity(txt)

                                acTrans.AddNewlyCreatedDBObject(txt, True)
                                ' Only labels actually appended update the left extreme here.
                                ' Deferred ones are checked when entlist is flushed.
                                If txt.Location.X < MAXptX.X Then
                                    MAXptX = New Point3d(txt.Location.X, MAXptX.Y, 0)
                                End If
                            Else
                                entlist.Add(txt)
                            End If


                            ' A second copy of the number sits at the segment midpoint in route
                            ' coordinates; it is kept in mtextList and moved onto the schematic at
                            ' the end.
                            Dim ptc As New Point3d((ysPt.X + ynext.X) / 2, (ysPt.Y + ynext.Y) / 2, 0)
                            Dim txt8 As New MText
                            txt8.Location = ptc
                            txt8.TextHeight = routePT.poly.Thickness * 2
                            txt8.Contents = i
                            txt8.Attachment = AttachmentPoint.MiddleCenter
                            txt8.ColorIndex = 2
                            mtextList.Add(txt8)

                            '梁编号
                            If CBool(Num) Then
                                Dim line1 As Line = New Line(wt.GetPoint3dAt(0), wt.GetPoint3dAt(1))
                                Dim pts As Point3d = New Point3d((line1.StartPoint.X + line1.EndPoint.X) / 2, (line1.StartPoint.Y + line1.EndPoint.Y) / 2, 0)
                                Dim txt1 As New MText
                                txt1.Location = New Point3d(pts.X + NumberHeight * 3, pts.Y, 0)
                                txt1.TextHeight = NumberHeight
                                txt1.Contents = Numst & i
                                txt1.Attachment = AttachmentPoint.MiddleCenter
                                txt1.ColorIndex = Sheet_Metal.SNcolor
                                If lastHBD = False Then

                                    acBlkTblRec.AppendEntity(txt1)

                                    acTrans.AddNewlyCreatedDBObject(txt1, True)
                                Else
                                    entlist.Add(txt1)
                                End If
                            End If


                            ' The next strip goes below this one with a gap of 50 plus twice
                            ' biaoTouH: wh = 120 and biaoTouH = 10 move StartPoint down by 190.
                            StartPoint = New Point3d(StartPoint.X, StartPoint.Y - wh - 50 - biaoTouH * 2, 0)

                            '标注
                            Dim acRotDim As New RotatedDimension
                            Sheet_Metal.GETdimStyle_Layer(acRotDim, acTrans, acCurDb, 1)
                            acRotDim.Dimtxt = biaoTouH
                            acRotDim.XLine1Point = wt.GetPoint3dAt(0)
                            acRotDim.XLine2Point = wt.GetPoint3dAt(3)
                            acRotDim.TextPosition = New Point3d(wt.GetPoint3dAt(0).X + (wt.GetPoint3dAt(3).X - wt.GetPoint3dAt(0).X) / 2, wt.GetPoint3dAt(0).Y + acRotDim.Dimtxt * 2, 0)
                            acRotDim.DimLinePoint = wt.GetPoint3dAt(0)
                            acRotDim.Dimasz = acRotDim.Dimtxt / 2
                            acRotDim.Dimexe = acRotDim.Dimtxt
                            acRotDim.Dimexo = acRotDim.Dimtxt
                            acRotDim.Layer = Sheet_Metal.layerName3
                            If lastHBD = False Then

                                acBlkTblRec.AppendEntity(acRotDim)

                                acTrans.AddNewlyCreatedDBObject(acRotDim, True)
                            Else
                                entlist.Add(acRotDim)
                            End If

                            '标注2
                            Dim acRotDim2 As New RotatedDimension
                            Sheet_Metal.GETdimStyle_Layer(acRotDim2, acTrans, acCurDb, 1)
                            acRotDim2.Dimtxt = biaoTouH / 1.5
                            acRotDim2.XLine1Point = wt.GetPoint3dAt(0)
                            acRotDim2.XLine2Point = wt.GetPoint3dAt(1)
                            acRotDim2.TextPosition = New Point3d(wt.GetPoint3dAt(0).X - acRotDim2.Dimtxt * 2, wt.GetPoint3dAt(0).Y - (wt.GetPoint3dAt(0).Y - wt.GetPoint3dAt(1).Y) / 2, 0)
                            acRotDim2.DimLinePoint = wt.GetPoint3dAt(0)
                            acRotDim2.Dimasz = acRotDim2.Dimtxt / 2
                            acRotDim2.Dimexe = acRotDim2.Dimtxt
                            acRotDim2.Dimexo = acRotDim2.Dimtxt
                            acRotDim2.Layer = Sheet_Metal.layerName3
                            acRotDim2.Rotation = PI / 2
                            If lastHBD = False Then

                                acBlkTblRec.AppendEntity(acRotDim2)

                                acTrans.AddNewlyCreatedDBObject(acRotDim2, True)
                            Else
                                entlist.Add(acRotDim2)
                            End If


                            i = i + 1
                        Else

                            ' FA1 is the angle difference between the two offset arcs per unit of
                            ' st1. End angles are used for clockwise arcs and start angles
                            ' otherwise.
                            Dim FA1 As Double = (en2 - en4) / st1
                            If Arc1.IsClockWise = True Then
                                Dim d1 As Double = en2
                                Dim d2 As Double = en4
                                ' Brings both angles onto the same turn before subtracting. With
                                ' en2 = 3.0 and en4 = -3.0 the gap of 6.0 exceeds PI, so d2
                                ' becomes -3.0 + 2PI ≈ 3.283, and d1 - d2 ≈ -0.283 instead of 6.0.
                                If Abs(en2 - en4) > PI And en4 > 0 Then
                                    d2 = d2 - 2 * PI
                                End If
                                If Abs(en2 - en4) > PI And en4 < 0 Then
                                    d2 = d2 + 2 * PI
                                End If
                                FA1 = (d1 - d2) / st1
                            End If

                            If Arc1.IsClockWise = False Then
                                Dim d1 As Double = st2
                                Dim d2 As Double = st4
                                If Abs(st2 - st4) > PI And st4 > 0 Then
                                    d2 = d2 - 2 * PI
                                End If
                                If Abs(st2 - st4) > PI And st4 < 0 Then
                                    d2 = d2 + 2 * PI
                                End If
                                FA1 = (d1 - d2) / st1
                            End If

                            Dim angDeg As Double = ang

                            ' With AngleDT = 1 the segment angle is taken from the other axis, so
                            ' 90 is added before projecting.
                            If routePT.poly.AngleDT = 1 Then
                                angDeg = ang + 90
                            End If

                            ' Projects the radius by the cosine of the angle in degrees: radius
                            ' 100 at 60 degrees gives r1 = 200. Near 90 degrees the cosine
                            ' approaches zero and r1 grows very large.
                            Dim r1 As Double = Abs(Arc1.Radius / Cos(Abs(angDeg) * PI / 180))
                            ' FA2 is the sector angle that gives arc length en1 at radius r1.
                            Dim FA2 As Double = en1 / r1

                            Dim en As Double
                            Dim st As Double
                            ' The sector is centred on the vertical: en1 = 314.16 and r1 = 200
                            ' give FA2 = PI/2, so the arc runs from PI/4 to 3PI/4.
                            en = 90 * PI / 180 - FA2 / 2
                            st = 90 * PI / 180 + FA2 / 2


                            Dim en_j As Double '角度值

                            ' en_j rotates the inner arc's start by FA1 scaled with FA2. The inner
                            ' arc then spans FA3 = en3 / r2 from there.
                            en_j = FA1 * FA2


                            Dim r2 As Double = Abs(Arc2.Radius / Cos(Abs(angDeg) * PI / 180))

                            Dim FA3 As Double = en3 / r2

                            Dim en11 As Double = en - en_j
                            Dim st11 As Double = FA3 + en11

                            Dim r3 As Double

                            ' r3 is the smaller radius. With r1 equal to r2 neither branch runs,
                            ' r3 stays 0, and h is 0.
                            If r2 > r1 Then
                                r3 = r1
                            End If
                            If r2 < r1 Then
                                r3 = r2
                            End If

                            Dim h As Double = r3 * Sin(en11)

                            ' Moves the centre down by the height of the inner arc's start and up
                            ' by five biaoTouH, so each sector sits above the previous piece.
                            PT1 = New Point3d(PT1.X, PT1.Y - h + biaoTouH * 5, 0)

                            ' The outer arc (r1) and inner arc (r2) share centre PT1, with angles
                            ' in counter-clockwise radians.
                            Dim arc000 As New Arc(PT1, r1, en, st)
                            arc000.Layer = Sheet_Metal.layerName1
                            If Sheet_Metal.Bylayer1 = False Then
                                arc000.ColorIndex = Sheet_Metal.acColor_JG
                                arc000.Linetype = "Continuous"
                            End If

                            acBlkTblRec.AppendEntity(arc000)

                            acTrans.AddNewlyCreatedDBObject(arc000, True)

                            Dim arc008 As New Arc(PT1, r2, en11, st11)
                            arc008.Layer = Sheet_Metal.layerName1
                            If Sheet_Metal.Bylayer1 = False Then
                                arc008.ColorIndex = Sheet_Metal.acColor_JG
                                arc008.Linetype = "Continuous"
                            End If

                            acBlkTblRec.AppendEntity(arc008)

                            acTrans.AddNewlyCreatedDBObject(arc008, True)

                            ' Closing edges join the matching ends of the two arcs. Each is
                            ' replaced below when its end's extension lines are drawn.
                            Dim line1 As New Line(arc000.StartPoint, arc008.StartPoint)
                            Dim line2 As New Line(arc000.EndPoint, arc008.EndPoint)


                            '延伸线
                            Dim L11, L12, L21, L22 As Line
                            ' GETline fills four extension lines from the two arcs. Only the pairs
                            ' whose extension flag is on are drawn, and then the closing edge
                            ' joins their far ends instead.
                            GETline(arc000, arc008, L11, L12, L21, L22)
                            If routePT.EXen = True Then
                                L11.Layer = Sheet_Metal.layerName1
                                L12.Layer = Sheet_Metal.layerName1
                                If Sheet_Metal.Bylayer1 = False Then
                                    L11.ColorIndex = Sheet_Metal.acColor_JG
                                    L11.Linetype = "Continuous"
                                    L12.ColorIndex = Sheet_Metal.acColor_JG
                                    L12.Linetype = "Continuous"
                                End If

                                acBlkTblRec.AppendEntity(L11)

                                acTrans.AddNewlyCreatedDBObject(L11, True)

                                acBlkTblRec.AppendEntity(L12)

                                acTrans.AddNewlyCreatedDBObject(L12, True)
                                line1 = New Line(L11.EndPoint, L12.EndPoint)
                            End If

                            If routePT.EXst = True Then
                                L21.Layer = Sheet_Metal.layerName1
                                L22.Layer = Sheet_Metal.layerName1
                                If Sheet_Metal.Bylayer1 = False Then
                                    L21.ColorIndex = Sheet_Metal.acColor_JG
                                    L21.Linetype = "Continuous"
                                    L22.ColorIndex = Sheet_Metal.acColor_JG
                                    L22.Linetype = "Continuous"
                                End If

                                acBlkTblRec.AppendEntity(L21)

                                acTrans.AddNewlyCreatedDBObject(L21, True)

                                acBlkTblRec.AppendEntity(L22)

                                acTrans.AddNewlyCreatedDBObject(L22, True)
                                line2 = New Line(L21.EndPoint, L22.EndPoint)
                            End If


                            line1.Layer = Sheet_Metal.layerName1
                            If Sheet_Metal.Bylayer1 = False Then
                                line1.ColorIndex = Sheet_Metal.acColor_JG
                                line1.Linetype = "Continuous"
                            End If

                            acBlkTblRec.AppendEntity(line1)

                            acTrans.AddNewlyCreatedDBObject(line1, True)

                            line2.Layer = Sheet_Metal.layerName1
                            If Sheet_Metal.Bylayer1 = False Then
                                line2.ColorIndex = Sheet_Metal.acColor_JG
                                line2.Linetype = "Continuous"
                            End If

                            acBlkTblRec.AppendEntity(line2)

                            acTrans.AddNewlyCreatedDBObject(line2, True)


                            ' The right-most X of the two closing edges pushes the right extreme.
                            Dim max_x As Double = getmaxlineX(line1, line2)
                            If max_x > MINptX.X Then
                                MINptX = New Point3d(max_x, MINptX.Y, 0)
                            End If

                            Dim pt4 As New Point3d

                            ' pt4 sits above the larger arc. With equal radii neither branch runs
                            ' and pt4 stays at the origin.
                            If r1 > r2 Then
                                pt4 = New Point3d(PT1.X, PT1.Y + r1 + biaoTouH * 2, 0)
                            End If
                            If r1 < r2 Then
                                pt4 = New Point3d(PT1.X, PT1.Y + r2 + biaoTouH * 2, 0)
                            End If
                            ' Vertical dimension of the radial gap between the two arcs, measured
                            ' on the line through PT1.
                            Dim rotDim As New RotatedDimension
                            Sheet_Metal.GETdimStyle_Layer(rotDim, acTrans, acCurDb, 1)
                            rotDim.Dimtxt = biaoTouH
                            rotDim.XLine1Point = New Point3d(PT1.X, PT1.Y + r1, 0)
                            rotDim.XLine2Point = New Point3d(PT1.X, PT1.Y + r2, 0)
                            rotDim.TextPosition = pt4
                            rotDim.DimLinePoint = rotDim.XLine1Point
                            rotDim.Dimasz = rotDim.Dimtxt / 2
                            rotDim.Dimexe = rotDim.Dimtxt
                            rotDim.Dimexo = rotDim.Dimtxt
                            rotDim.Layer = Sheet_Metal.layerName3
                            rotDim.Rotation = PI / 2

                            acBlkTblRec.AppendEntity(rotDim)

                            acTrans.AddNewlyCreatedDBObject(rotDim, True)

                            If pt4.Y > MINptX.Y Then
                                MINptX = New Point3d(MINptX.X, pt4.Y, 0)
                            End If

                            ' The piece number goes left of the point returned by getminlineX for
                            ' the two edges.
                            Dim pthbd As Point3d = getminlineX(line1, line2)

                            Dim txt8 As New MText
                            txt8.Location = New Point3d(pthbd.X - biaoTouH * 2, pthbd.Y, 0)
                            txt8.TextHeight = biaoTouH * 2
                            txt8.Contents = i
                            txt8.Attachment = AttachmentPoint.MiddleCenter
                            txt8.ColorIndex = 2

                            acBlkTblRec.AppendEntity(txt8)

                            acTrans.AddNewlyCreatedDBObject(txt8, True)
                            If txt8.Location.X < MAXptX.X Then
                                MAXptX = New Point3d(txt8.Location.X, MAXptX.Y, 0)
                            End If

                            Dim ptc As New Point3d((ysPt.X + ynext.X) / 2, (ysPt.Y + ynext.Y) / 2, 0)
                            Dim txt9 As New MText
                            txt9.Location = ptc
                            txt9.TextHeight = routePT.poly.Thickness * 2
                            txt9.Contents = i
                            txt9.Attachment = AttachmentPoint.MiddleCenter
                            txt9.ColorIndex = 2
                            mtextList.Add(txt9)

                            ' hBBgao is the larger radius (0 when equal). PT1 is raised by it,
                            ' plus EXvalue when an extension is on, to clear room for the next
                            ' sector.
                            Dim hBBgao As Double
                            If r2 > r1 Then
                                hBBgao = r2
                            End If
                            If r2 < r1 Then
                                hBBgao = r1
                            End If
                            Dim hb_EXvalue As Double = 0
                            If routePT.EXst = True Or routePT.EXen = True Then
                                hb_EXvalue = EXvalue
                            End If
                            '梁编号
                            If CBool(Num) Then
                                Dim pts As Point3d = getcenlineX(line1, line2)
                                Dim txt1 As New MText
                                txt1.Location = New Point3d(pts.X, pts.Y + NumberHeight * 2, 0)
                                txt1.TextHeight = NumberHeight
                                txt1.Contents = Numst & i
                                txt1.Attachment = AttachmentPoint.MiddleCenter
                                txt1.ColorIndex = Sheet_Metal.SNcolor

                                acBlkTblRec.AppendEntity(txt1)

                                acTrans.AddNewlyCreatedDBObject(txt1, True)
                            End If

                            PT1 = New Point3d(PT1.X, PT1.Y + hBBgao + hb_EXvalue, 0)
                            i = i + 1
                        End If
                    Else '花边
                        ' For a bend, poly is offset by Thickness - K to get the arc on which
                        ' developed lengths are measured. If the offset yields no curve, poly1
                        ' remains a new empty Polyline.
                        Dim poly1 As New Polyline
                        Dim Polys As DBObjectCollection = poly.GetOffsetCurves(-(routePT.poly.Thickness - routePT.poly.K))
                        If Polys.Count > 0 Then
                            poly1 = TryCast(Polys(0), Polyline)
                        End If

                        Dim Polyxs1 As New Polyline
                        Dim Polyxs2 As New Polyline
                        Dim ofsK1 As Double
                        Dim ofsK2 As Double

                        GETofcPoly(routePT, poly, ysPt, ynext, Polyxs1, Polyxs2, ofsK1, ofsK2)


                        ' Read on every bend. Smtt divides the sweep into steps, and HbG is an
                        ' integer (1 when its switch is off) passed on to inHBDtrue.
                        Dim smtt As Integer = CInt(ValueReader.GETdouble("Page18", "", "Smtt"))
                        Dim HbG As Integer
                        If ValueReader.GETBoolean("Page18", "", "HbG") = True Then
                            HbG = CInt(ValueReader.GETdouble("Page18", "", "HbGValue"))
                        Else
                            HbG = 1
                        End If
                        Dim cssmt As Double = ValueReader.GETdouble("Page6", "", "Cssmt")

                        Dim offsetArc As CircularArc2d = poly1.GetArcSegment2dAt(jj)
                        Dim arccen As New Point3d(offsetArc.Center.X, offsetArc.Center.Y, 0)
                        ' Start and end angles of the offset arc about its centre, in radians from
                        ' Atan2 (range -PI to PI).
                        Dim anst As Double = Atan2(offsetArc.StartPoint.Y - arccen.Y, offsetArc.StartPoint.X - arccen.X)
                        Dim anen As Double = Atan2(offsetArc.EndPoint.Y - arccen.Y, offsetArc.EndPoint.X - arccen.X)

                        Dim st As Double
                        Dim en As Double
                        Sheet_Metal.GETARC1(offsetArc, anst, anen, offsetArc.Radius, st, en)

                        ' listPT1 holds positions along the offset arc, and one row of the
                        ' developed shape is computed per position below.
                        Dim listPT1 As List(Of Point3d) = Sheet_Metal.GETarcPTposition(offsetArc, anst, anen, en)

                        ' 获取前一个弧段的 Arc
                        Dim prevArc As CircularArc2d = GETofcPoly(routePT, poly, ysPt).GetArcSegment2dAt(routePT.Pst)
                        Dim prevAngSt As Double = Atan2(prevArc.StartPoint.Y - prevArc.Center.Y, prevArc.StartPoint.X - prevArc.Center.X)
                        Dim prevAngEn As Double = Atan2(prevArc.EndPoint.Y - prevArc.Center.Y, prevArc.EndPoint.X - prevArc.Center.X)

                        ' 获取后一个弧段的 Arc
                        Dim nextArc As CircularArc2d = GETofcPoly(routePT, poly, ynext).GetArcSegment2dAt(routePT.Pst)
                        Dim nextAngSt As Double = Atan2(nextArc.StartPoint.Y - nextArc.Center.Y, nextArc.StartPoint.X - nextArc.Center.X)
                        Dim nextAngEn As Double = Atan2(nextArc.EndPoint.Y - nextArc.Center.Y, nextArc.EndPoint.X - nextArc.Center.X)

                        Dim prevClockWise As Boolean = prevArc.IsClockWise

                        ' 处理前一个弧段的角点
                        Dim prevStAngle As Double
                        ' stfenduan and enfenduan pick the corner angles at the two ends and
                        ' report success in stOk and enOk. Angles are rounded to 9 places so
                        ' near-equal values compare equal.
                        Dim stOk As Boolean = stfenduan(Round(prevAngSt, 9), Round(nextAngSt, 9), prevClockWise, prevStAngle)
                        ' 处理后一个弧段的角点
                        Dim nextStAngle As Double
                        Dim enOk As Boolean = enfenduan(Round(prevAngEn, 9), Round(nextAngEn, 9), prevClockWise, nextStAngle)

                        ' endArc_Arc is the sweep from prevStAngle to nextStAngle in the previous
                        ' arc's direction, wrapped into one turn. Clockwise with prev 0.5 and next
                        ' 1.0 gives 0.5 - (1.0 - 2PI) ≈ 5.783. Equal angles match neither test and
                        ' leave it 0.
                        Dim endArc_Arc As Double '角度值
                        If prevClockWise Then
                            If prevStAngle > nextStAngle Then
                                endArc_Arc = prevStAngle - nextStAngle
                            End If
                            If prevStAngle < nextStAngle Then
                                endArc_Arc = prevStAngle - (nextStAngle - 2 * PI)
                            End If
                        Else
                            If prevStAngle > nextStAngle Then
                                endArc_Arc = nextStAngle - (prevStAngle - 2 * PI)
                            End If
                            If prevStAngle < nextStAngle Then
                                endArc_Arc = nextStAngle - prevStAngle
                            End If
                        End If


                        ' Angle of one step. The division is done in Double, so a zero Smtt gives
                        ' infinity or NaN rather than an exception.
                        Dim lenArc_Arc As Double = endArc_Arc / smtt

                        '光顺
                        Dim kptstlist As List(Of Point3d) = New List(Of Point3d)
                        Dim kptenlist As List(Of Point3d) = New List(Of Point3d)
                        Dim dis As Double = 0


                        ' At each position the local section arc is measured over one step angle,
                        ' signed by its direction. The resulting ken becomes a row centred on x =
                        ' 0.
                        For iint As Integer = 0 To listPT1.Count - 1

                            Dim cssArc1 As CircularArc2d = GETofcPoly(routePT, poly, listPT1(iint)).GetArcSegment2dAt(routePT.Pst)
                            Dim kangLen As Double
                            If cssArc1.IsClockWise = True Then
                                kangLen = -lenArc_Arc
                            Else
                                kangLen = lenArc_Arc
                            End If

                            Dim kst As Double
                            Dim ken As Double
                            Dim cssSt As Double
                            Dim cssEn As Double
                            Sheet_Metal.GETARC1(cssArc1, 0, kangLen, cssArc1.Radius, kst, ken)
                            Sheet_Metal.GETARC1(cssArc1, cssArc1.StartAngle, cssArc1.EndAngle, cssArc1.Radius, cssSt, cssEn)
                            kptstlist.Add(New Point3d(-ken / 2, dis, 0))
                            kptenlist.Add(New Point3d(ken / 2, dis, 0))
                            ' Rows sit at y = 0, 1, 2 and so on, and the last one jumps to en:
                            ' with four positions, the rows are at 0, 1, 2 and en.
                            If iint = listPT1.Count - 2 Then
                                dis = en
                            Else
                                dis = dis + 1
                            End If
                        Next
                        '找最大
                        Dim maxLen As Double = 0
                        ' Both ends of a row share a Y, so each distance is |ken|. The widest row
                        ' times smtt gives arclen, the developed width used for the bounds and the
                        ' in-hole match.
                        For index1 As Integer = 0 To kptstlist.Count - 1
                            Dim dis2 As Double = F.lineL(New Line(kptstlist(index1), kptenlist(index1)))
                            If dis2 > maxLen Then
                                maxLen = dis2
                            End If
                        Next

                        Dim arclen As Double = maxLen * smtt

                        ' For bounds, the bend is taken to reach arclen right of StartPoint and
                        ' five biaoTouH left of PT1. The drawing itself is done by inHBDtrue or
                        ' inHBDfalse.
                        If StartPoint.X + arclen > MINptX.X Then
                            MINptX = New Point3d(StartPoint.X + arclen, MINptX.Y, 0)
                        End If
                        If PT1.X - biaoTouH * 5 < MAXptX.X Then
                            MAXptX = New Point3d(PT1.X - biaoTouH * 5, MAXptX.Y, 0)
                        End If


                        ' hbdali records which straight neighbour merges into this bend: 0 for
                        ' none, 1 for the previous segment, 2 for the next. InHoleBend is declared
                        ' outside this method, so clearing it also affects all later segments.
                        Dim hbdali As Integer = 0
                        If InHoleBend = True Then
                            If jj > 0 Then
                                ' Bends on both sides leave no straight neighbour to merge with.
                                If poly.GetBulgeAt(jj - 1) <> 0 And poly.GetBulgeAt(jj + 1) <> 0 Then
                                    InHoleBend = False
                                Else

                                    Dim before As Double = poly.GetBulgeAt(jj - 1)
                                    Dim after As Double = poly.GetBulgeAt(jj + 1)
                                    Dim thsevalue As Double = poly.GetBulgeAt(jj)
                                    Dim Ux As Double
                                    Dim Uy As Double
                                    Dim Xx As Double
                                    Dim Xy As Double
                                    If poly.GetBulgeAt(jj - 1) = 0 Then
                                        If TryGetWidthHeight(routePT, poly, jj - 1, lineList, CMline, Ux, Uy) = True Then
                                            ' A neighbour matches when its width from
                                            ' TryGetWidthHeight is within one Thickness of arclen:
                                            ' arclen 150, Thickness 2 and width 151.5 match. If
                                            ' both neighbours match, the later check leaves hbdali
                                            ' = 2.
                                            If Abs(Ux - arclen) < routePT.poly.Thickness Then
                                                lefthbdU = Ux
                                                lefthbdw = Uy
                                                hbdali = 1
                                            End If
                                        End If
                                    End If

                                    If poly.GetBulgeAt(jj + 1) = 0 Then
                                        If TryGetWidthHeight(routePT, poly, jj + 1, lineList, CMline, Xx, Xy) = True Then
                                            If Abs(Xx - arclen) < routePT.poly.Thickness Then
                                                lefthbdU = Xx
                                                lefthbdw = Xy
                                                hbdali = 2
                                            End If
                                        End If
                                    End If
                                End If
                                If hbdali = 0 Then
                                    InHoleBend = False
                                End If
                            End If

                            ' On the first segment only the next neighbour can merge, and its size
                            ' is written straight into lefthbdU and lefthbdw.
                            If jj = 0 Then
                                If poly.GetBulgeAt(jj + 1) <> 0 Then
                                    InHoleBend = False
                                Else
                                    If poly.GetBulgeAt(jj + 1) = 0 Then
                                        If TryGetWidthHeight(routePT, poly, jj + 1, lineList, CMline, lefthbdU, lefthbdw) = True Then
                                            If Abs(lefthbdU - arclen) < routePT.poly.Thickness Then
                                                hbdali = 2
                                            End If
                                        End If
                                    End If
                                    If hbdali = 0 Then
                                        InHoleBend = False
                                    End If
                                End If
                            End If
                        End If


                        '构建弧
                        Dim arc_1 As New Arc(New Point3d(offsetArc.Center.X, offsetArc.Center.Y, 0), offsetArc.Radius, anst, anen)
                        ' arc_1 rebuilds the offset arc as a database Arc. GETline derives L11 and
                        ' L12 from it, with bulge -0.5 for counter-clockwise arcs and 0.5 for
                        ' clockwise ones.
                        Dim R As Double = arc_1.Radius
                        Dim L11, L12 As Line
                        Dim bulge As Double
                        If offsetArc.IsClockWise = False Then
                            bulge = -0.5
                        End If
                        If offsetArc.IsClockWise = True Then
                            bulge = 0.5
                        End If

                        GETline(arc_1, L11, L12, bulge)

                        Dim uparc1 As Polyline = New Polyline
                        Dim downarc1 As Polyline = New Polyline
                        Dim okassKK As Double
                        Dim ckassKK As Double

                        GETofcPoly(routePT, poly, L11.StartPoint, L11.EndPoint, uparc1, downarc1, okassKK, ckassKK)
                        Dim up_arc As CircularArc2d = uparc1.GetArcSegment2dAt(routePT.Pst)
                        Dim down_arc As CircularArc2d = downarc1.GetArcSegment2dAt(routePT.Pst)
                        ' REXV1 tells which offset arc is larger at L11: the upper radius when the
                        ' upper is larger, its negative when the lower is larger, and 0 when they
                        ' are equal. REXV2 does the same at L12.
                        Dim REXV1 As Double
                        If up_arc.Radius = down_arc.Radius Then
                            REXV1 = 0
                        End If
                        If up_arc.Radius > down_arc.Radius Then
                            REXV1 = up_arc.Radius
                        End If
                        If up_arc.Radius < down_arc.Radius Then
                            REXV1 = -up_arc.Radius
                        End If

                        Dim uparc2 As Polyline = New Polyline
                        Dim downarc2 As Polyline = New Polyline
                        Dim ookassKK As Double
                        Dim cckassKK As Double

                        GETofcPoly(routePT, poly, L12.StartPoint, L12.EndPoint, uparc2, downarc2, ookassKK, cckassKK)
                        Dim up_arc2 As CircularArc2d = uparc2.GetArcSegment2dAt(routePT.Pst)
                        Dim down_arc2 As CircularArc2d = downarc2.GetArcSegment2dAt(routePT.Pst)
                        Dim REXV2 As Double
                        If up_arc2.Radius = down_arc2.Radius Then
                            REXV2 = 0
                        End If
                        If up_arc2.Radius > down_arc2.Radius Then
                            REXV2 = up_arc2.Radius
                        End If
                        If up_arc2.Radius < down_arc2.Radius Then
                            REXV2 = -up_arc2.Radius
                        End If


                        ' inHBDtrue and inHBDfalse return the right-most and left-most X they
                        ' reached in maxminX and maxNCxc. The sentinels let any drawn value
                        ' replace them.
                        Dim maxminX As Double = Double.MinValue
                        Dim maxNCxc As Double = Double.MaxValue


                        ' These are two separate tests, not an Else, so the second one reads
                        ' InHoleBend again after inHBDtrue has run.
                        If InHoleBend Then
                            Call inHBDtrue(acCurDb, PT1, lenAn, en, listPT1, kptstlist, kptenlist, routePT, poly, lenArc_Arc, smtt, prevStAngle, nextStAngle, ysPt, ynext, stOk, enOk, maxLen, hbdali, lefthbdw, i, biaoTouH, HbG, maxNCxc, maxminX, REXV1, REXV2)
                        End If

                        If InHoleBend = False Then
                            Call inHBDfalse(acCurDb, PT1, lenAn, en, listPT1, kptstlist, kptenlist, routePT, poly, lenArc_Arc, smtt, prevStAngle, nextStAngle, ysPt, ynext, stOk, enOk, maxLen, i, biaoTouH, maxNCxc, maxminX, REXV1, REXV2)
                        End If

                        If maxminX > MINptX.X Then
                            MINptX = New Point3d(maxminX, MINptX.Y, 0)
                        End If
                        If maxNCxc < MAXptX.X Then
                            MAXptX = New Point3d(maxNCxc, MAXptX.Y, 0)
                        End If


                        '最后一个连接弧的右边
                        If jj = veNum + 1 And hbdali <> 1 Then
                            For Each en1 In entlist

                                acBlkTblRec.AppendEntity(en1)

                                acTrans.AddNewlyCreatedDBObject(en1, True)

                                If TypeOf (en1) Is MText Then
                                    Dim mtText As MText = CType(en1, MText)
                                    If mtText.Location.X < MAXptX.X Then
                                        MAXptX = New Point3d(mtText.Location.X, MAXptX.Y, 0)
                                    End If
                                End If
                            Next

                            ' Setting veNum to -2 makes the match impossible until a new strip is
                            ' deferred. Before any deferral veNum is 0, so the test hits at jj = 1
                            ' with entlist still empty.
                            veNum = -2
                        End If

                        '前一个弧生成的编号
                        Dim txt8 As New MText
                        ' Number for this bend, at the point getARCcenter returns for the offset
                        ' arc, in route coordinates for the schematic.
                        txt8.Location = F.getARCcenter(offsetArc, ysPt, ynext)
                        txt8.TextHeight = routePT.poly.Thickness * 2
                        txt8.Contents = i
                        txt8.Attachment = AttachmentPoint.MiddleCenter
                        txt8.ColorIndex = 2
                        mtextList.Add(txt8)
                        '当前连接弧生成的编号
                        If InHoleBend Then
                            Dim labelNum As Integer
                            Dim labelPt As Point3d
                            If hbdali = 1 Then
                                labelPt = New Point3d((ysPt.X + poly.GetPoint3dAt(jj - 1).X) / 2, (ysPt.Y + poly.GetPoint3dAt(jj - 1).Y) / 2, 0)
                                labelNum = i - 1
                            End If
                            If hbdali = 2 Then
                                labelPt = New Point3d((poly.GetPoint3dAt(jj + 2).X + ynext.X) / 2, (poly.GetPoint3dAt(jj + 2).Y + ynext.Y) / 2, 0)
                                labelNum = i + 1
                            End If

                            Dim txt88 As New MText
                            txt88.Location = labelPt
                            txt88.TextHeight = routePT.poly.Thickness * 2
                            txt88.Contents = labelNum
                            txt88.Attachment = AttachmentPoint.MiddleCenter
                            txt88.ColorIndex = 2
                            mtextList.Add(txt88)
                        End If


                        ' hbdali = 2 means the next straight segment is already part of this bend,
                        ' so the next pass is skipped and two numbers are used.
                        If hbdali = 2 Then
                            lian = True
                        End If
                        ' The next arc-type anchor moves right by lenAn / 2 - 1 and up by twice
                        ' en. The new Y also raises the top extreme.
                        PT1 = New Point3d(PT1.X + lenAn / 2 - 1, PT1.Y + en * 2, 0)
                        If PT1.Y > MINptX.Y Then
                            MINptX = New Point3d(MINptX.X, PT1.Y, 0)
                        End If
                        If hbdali = 2 Then
                            i = i + 2
                        Else
                            i = i + 1
                        End If

                    End If


                    ' Remembers this segment's bulge for the next pass.
                    st_b = b1

                End If

            Next

            ' The last collected line is dropped before the rest are drawn. This needs lineList to
            ' hold at least one line.
            lineList.Remove(lineList(lineList.Count - 1))
            ' The schematic is scaled to the laid-out width divided by 1.5 and centred under the
            ' pieces. StartPoint.X = 0 and MINptX.X = 3000 give scaleLen = 2000 and ptM at (1000,
            ' StartPoint.Y - 2000).
            Dim ptM As New Point3d(StartPoint.X + (MINptX.X - StartPoint.X) / 1.5 / 2, StartPoint.Y - (MINptX.X - StartPoint.X) / 1.5, 0)
            Dim scaleLen As Double = (MINptX.X - StartPoint.X) / 1.5

            Dim M3d1 As Matrix3d
            Dim M3d2 As Matrix3d
            Dim BL As Double
            ' GETM3D returns two transforms, applied in that order, and the ratio BL shown in the
            ' scale caption.
            Call GETM3D(poly, ptM, scaleLen, M3d1, M3d2, BL)
            ' Clones are used so the route's own polylines stay in place; the copies become the
            ' schematic.
            Dim red As Polyline = routePT.poly.Poly_red.Clone
            Dim white As Polyline = routePT.poly.Poly_white.Clone

            red.TransformBy(M3d1)
            white.TransformBy(M3d1)
            red.TransformBy(M3d2)
            white.TransformBy(M3d2)


            ' The lines and midpoint labels were made in route coordinates, so they get the same
            ' two transforms as the copies to line up with them. Lines are coloured red (index 1).
            For Each lin1 As Entity In lineList
                lin1.TransformBy(M3d1)
                lin1.TransformBy(M3d2)
                lin1.ColorIndex = 1

                acBlkTblRec.AppendEntity(lin1)

                acTrans.AddNewlyCreatedDBObject(lin1, True)
            Next

            For Each txttxt As MText In mtextList

                txttxt.TransformBy(M3d1)
                txttxt.TransformBy(M3d2)

                acBlkTblRec.AppendEntity(txttxt)

                acTrans.AddNewlyCreatedDBObject(txttxt, True)
            Next

            acBlkTblRec.AppendEntity(red)

            acTrans.AddNewlyCreatedDBObject(red, True)

            acBlkTblRec.AppendEntity(white)

            acTrans.AddNewlyCreatedDBObject(white, True)


            Dim ptMIN As New Point3d
            Dim ptmax As New Point3d
            ' GETbox gives the extents of the transformed red copy, and the caption's height and
            ' position come from that box.
            GETbox(red, ptMIN, ptmax)
            Dim mtext2 As New MText

            mtext2.Location = New Point3d(StartPoint.X + (MINptX.X - StartPoint.X) / 1.5 / 2, ptMIN.Y + ((ptMIN.X - ptmax.X) / 15) * 2, 0)
            mtext2.TextHeight = (ptMIN.X - ptmax.X) / 15
            ' The caption states the welding schematic's scale as 1 : BL, rounded to two places.
            mtext2.Contents = "焊接示意图---比例  1 : " & Math.Round(BL, 2)
            mtext2.Attachment = AttachmentPoint.MiddleCenter
            mtext2.ColorIndex = 2

            acBlkTblRec.AppendEntity(mtext2)

            acTrans.AddNewlyCreatedDBObject(mtext2, True)

            ' Earlier steps only change MAXptX.X, so the frame's bottom comes from the schematic
            ' box here.
            If ptmax.Y < MAXptX.Y Then
                MAXptX = New Point3d(MAXptX.X, ptmax.Y, 0)

            End If
            ' Frame around everything with a 100-unit margin, with its bottom-left from MAXptX and
            ' top-right from MINptX.
            Dim pline As New Polyline

            pline.AddVertexAt(0, New Point2d(MAXptX.X - 100, MAXptX.Y - 100), 0, 0, 0)
            pline.AddVertexAt(1, New Point2d(MINptX.X + 100, MAXptX.Y - 100), 0, 0, 0)
            pline.AddVertexAt(2, New Point2d(MINptX.X + 100, MINptX.Y + 100), 0, 0, 0)
            pline.AddVertexAt(3, New Point2d(MAXptX.X - 100, MINptX.Y + 100), 0, 0, 0)
            pline.Closed = True

            acBlkTblRec.AppendEntity(pline)

            acTrans.AddNewlyCreatedDBObject(pline, True)

            ' sH is one tenth of the frame width, because (MINptX.X + 100) - (MAXptX.X - 100) is
            ' the same sum. A frame 3200 wide gives text height 320.
            Dim sH As Double = (MINptX.X + 100 - MAXptX.X + 100) / 10
            ' The route's SN is centred over the frame, one text height above its top edge.
            Dim pta As Point3d = New Point3d(MAXptX.X - 100 + ((MINptX.X + 100) - (MAXptX.X - 100)) / 2, MINptX.Y + 100 + sH, 0)
            Dim txt11 As New MText
            txt11.Location = pta
            txt11.TextHeight = sH
            txt11.Contents = routePT.SN
            txt11.Attachment = AttachmentPoint.MiddleCenter
            txt11.ColorIndex = 1

            acBlkTblRec.AppendEntity(txt11)

            acTrans.AddNewlyCreatedDBObject(txt11, True)


            ' Stores a point 500 units right of the right extreme, at the top height, in
            ' ArcSpacing, which is declared outside this method.
            ArcSpacing = New Point3d(MINptX.X + 500, MINptX.Y, 0)


            ' Commit makes every appended entity permanent. Deferred entities that were never
            ' flushed were never appended, so they are not in the database.
            acTrans.Commit()

        End Using

    End Sub


End Class
