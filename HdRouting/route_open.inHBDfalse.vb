' Draws a row of separate outline pieces into model space. Each piece has two splines traced from
' the left and right profile lists, closed at both ends by a straight chord or an arc. Optional
' closing pieces can be added before the first piece and after the last, followed by two
' dimensions and a label. One transaction covers every entity, so nothing is kept unless the run
' reaches the commit. The piece loop records the first piece's corner points and a shifted copy of
' the right profile, which the closing pieces and dimensions read afterwards, and two ByRef bounds
' are widened as entities are placed.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class route_open



    ''' <summary>
    ''' ARCstartpoint is ByRef and is moved before drawing, so the caller gets back the shifted
    ''' origin. leftSPpt and rightSPpt are offsets from each piece's origin and need at least one
    ''' point each: their first points form the start edge and their last points the end edge. This
    ''' method only widens minpointHBD and maxpointHBD and never resets them, so they build up
    ''' across calls.
    ''' </summary>
    Public Sub inHBDfalse(ByVal db As Database, ByRef ARCstartpoint As Point3d, ByVal hhhh As Double, ByVal RedARClth As Double, ByVal ARCpt As List(Of Point3d), ByVal leftSPpt As List(Of Point3d), ByVal rightSPpt As List(Of Point3d), ByVal routePT As obmelia.PrileNor.routePT, ByVal poly As Polyline, ByVal RopieceAngle As Double, ByVal Ropiece As Integer, ByVal stFDag As Double, ByVal enFDag As Double, ByVal st As Point3d, ByVal en As Point3d, ByVal stfd As Boolean, ByVal enfd As Boolean, ByVal MAXlength As Double, ByVal TXvalue As String, ByVal biao As Double, ByRef minpointHBD As Double, ByRef maxpointHBD As Double, ByVal STradiu As Double, ByVal ENradiu As Double)
        Using trans As Transaction = db.TransactionManager.StartTransaction()

            Dim acBlkTbl As BlockTable
            acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Shifts left by half of hhhh and up by RedARClth plus five times biao. For example,
            ' start (0,0), hhhh 40, RedARClth 20 and biao 2 give (-20, 30).
            ARCstartpoint = New Point3d(ARCstartpoint.X - hhhh / 2, ARCstartpoint.Y + RedARClth + biao * 5, 0) '移动


            ' pp is the origin of the current piece and is moved on at the end of each pass.
            Dim pp As Point3d = ARCstartpoint


            ' STtrue and the j = 0 test both pick out the first pass only.
            Dim STtrue As Boolean = True
            Dim ptpt As New List(Of Point3d)


            ' leftZ refers to the same list object as leftSPpt; it is not a copy.
            Dim leftZ As List(Of Point3d) = leftSPpt


            ' Corner points of the first piece, filled when j = 0 and read by the two dimensions.
            ' If Ropiece is 0 they stay at the origin.
            Dim pplineT As Point3d = New Point3d()
            Dim pplineJ As Point3d = New Point3d()
            Dim pplineL As Point3d = New Point3d() '另一
            Dim pplineZY As Point3d = New Point3d()
            '循环
            For j As Integer = 0 To Ropiece - 1

                ' Each pass draws one piece at pp: the left spline, the right spline, then the
                ' start and end closures.
                Dim PP1 As New Point3dCollection
                Dim PP2 As New Point3dCollection

                For Each pp0 As Point3d In leftSPpt
                    PP1.Add(New Point3d(pp.X + pp0.X, pp.Y + pp0.Y, 0))
                Next
                ' Builds a spline through each offset point with zero fit tolerance. When Bylayer1
                ' is false, colour and the Continuous linetype are set explicitly; otherwise they
                ' come from the layer. The same pattern is used for the entities below.
                Using acSpline As New Spline(PP1, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                For Each pp0 As Point3d In rightSPpt
                    PP2.Add(New Point3d(pp.X + pp0.X, pp.Y + pp0.Y, 0))
                Next
                Using acSpline As New Spline(PP2, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                '连线
                Dim leftP11 As Point3d = New Point3d(pp.X + leftSPpt(0).X, pp.Y + leftSPpt(0).Y, 0)
                ' The start edge joins the first left and first right profile points. The line is
                ' always built so its length can serve as the chord, but it is added to the
                ' drawing only when STradiu is zero.
                Dim rightP22 As Point3d = New Point3d(pp.X + rightSPpt(0).X, pp.Y + rightSPpt(0).Y, 0)
                Dim acLine As New Line(leftP11, rightP22)
                If STradiu = 0 Then
                    acLine.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acLine.ColorIndex = Sheet_Metal.acColor_JG
                        acLine.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acLine)
                    trans.AddNewlyCreatedDBObject(acLine, True)
                End If


                If STradiu > 0 Then

                    ' ffi1 is the included angle 2·asin(L/2R) and R1 is the distance from the
                    ' centre to the chord. For example, chord 10 with STradiu 13 gives R1 = 12 and
                    ' ffi1 ≈ 0.79 rad, so the arc dips 1 below the chord. A chord longer than
                    ' twice the radius makes Asin return NaN.
                    Dim ffi1 As Double = Math.Asin(acLine.Length / (2.0 * STradiu)) * 2.0
                    Dim R1 As Double = STradiu * Math.Cos(ffi1 / 2.0)
                    Dim AA1 As Double = (-Math.PI) / 2.0 - ffi1 / 2.0
                    Dim AA2 As Double = (-Math.PI) / 2.0 + ffi1 / 2.0
                    ' The centre sits half the chord length right of the left point and R1 above
                    ' it. Angles centred on -π/2 put the arc under its centre, so a positive
                    ' STradiu bows the start edge downward; this lands on the chord when both
                    ' endpoints share a Y.
                    Dim acArc As Arc = New Arc(New Point3d((leftP11.X + acLine.Length / 2.0), (leftP11.Y + R1), 0), STradiu, AA1, AA2)

                    Dim startpt As Double = acArc.StartAngle
                    Dim ends As Double = acArc.EndAngle
                    acArc.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acArc.ColorIndex = Sheet_Metal.acColor_JG
                        acArc.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acArc)

                    trans.AddNewlyCreatedDBObject(acArc, True)

                End If

                If STradiu < 0 Then

                    ' A negative STradiu mirrors the case above: the absolute radius is used, the
                    ' centre goes R1 below the chord, and angles centred on π/2 bow the edge
                    ' upward.
                    Dim ffi1 As Double = Math.Asin(acLine.Length / (2.0 * (-STradiu))) * 2.0
                    Dim R1 As Double = (-STradiu) * Math.Cos(ffi1 / 2.0)
                    Dim AA1 As Double = (Math.PI) / 2.0 - ffi1 / 2.0
                    Dim AA2 As Double = (Math.PI) / 2.0 + ffi1 / 2.0
                    Dim acArc As Arc = New Arc(New Point3d((leftP11.X + acLine.Length / 2.0), (leftP11.Y - R1), 0), -STradiu, AA1, AA2)

                    Dim startpt As Double = acArc.StartAngle
                    Dim ends As Double = acArc.EndAngle
                    acArc.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acArc.ColorIndex = Sheet_Metal.acColor_JG
                        acArc.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acArc)

                    trans.AddNewlyCreatedDBObject(acArc, True)

                End If


                ' The end edge joins the last left and last right points, with the same choice
                ' between a line at zero and a signed arc otherwise, driven by ENradiu.
                Dim leftRP1 As Point3d = New Point3d(pp.X + leftSPpt(leftSPpt.Count - 1).X, pp.Y + leftSPpt(leftSPpt.Count - 1).Y, 0)
                Dim rightRP2 As Point3d = New Point3d(pp.X + rightSPpt(rightSPpt.Count - 1).X, pp.Y + rightSPpt(rightSPpt.Count - 1).Y, 0)
                Dim acLine2 As New Line(leftRP1, rightRP2)
                If ENradiu = 0 Then
                    acLine2.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acLine2.ColorIndex = Sheet_Metal.acColor_JG
                        acLine2.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acLine2)
                    trans.AddNewlyCreatedDBObject(acLine2, True)
                End If


                If ENradiu > 0 Then

                    Dim ffi1 As Double = Math.Asin(acLine2.Length / (2.0 * ENradiu)) * 2.0
                    Dim R1 As Double = ENradiu * Math.Cos(ffi1 / 2.0)
                    ' For the end edge the sign rule is the reverse of the start edge: a positive
                    ' ENradiu puts the centre below the chord and bows the edge upward.
                    Dim AA1 As Double = (Math.PI) / 2.0 - ffi1 / 2.0
                    Dim AA2 As Double = (Math.PI) / 2.0 + ffi1 / 2.0
                    Dim acArc As Arc = New Arc(New Point3d((leftRP1.X + acLine2.Length / 2.0), (leftRP1.Y - R1), 0), ENradiu, AA1, AA2)

                    Dim startpt As Double = acArc.StartAngle
                    Dim ends As Double = acArc.EndAngle
                    acArc.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acArc.ColorIndex = Sheet_Metal.acColor_JG
                        acArc.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acArc)

                    trans.AddNewlyCreatedDBObject(acArc, True)

                End If


                If ENradiu < 0 Then

                    ' A negative ENradiu puts the centre R1 above the chord, so the end edge bows
                    ' downward.
                    Dim ffi1 As Double = Math.Asin(acLine2.Length / (2.0 * (-ENradiu))) * 2.0
                    Dim R1 As Double = (-ENradiu) * Math.Cos(ffi1 / 2.0)
                    Dim AA1 As Double = (-Math.PI) / 2.0 - ffi1 / 2.0
                    Dim AA2 As Double = (-Math.PI) / 2.0 + ffi1 / 2.0
                    Dim acArc As Arc = New Arc(New Point3d((leftRP1.X + acLine2.Length / 2.0), (leftRP1.Y + R1), 0), -ENradiu, AA1, AA2)

                    Dim startpt As Double = acArc.StartAngle
                    Dim ends As Double = acArc.EndAngle
                    acArc.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acArc.ColorIndex = Sheet_Metal.acColor_JG
                        acArc.Linetype = "Continuous"
                    End If
                    acBlkTblRec.AppendEntity(acArc)

                    trans.AddNewlyCreatedDBObject(acArc, True)

                End If

                ' Only the last piece widens maxpointHBD, compared through getmaxlineX on both
                ' edge lines. Those lines are still undisposed at this point even when arcs were
                ' drawn in their place.
                If (j = Ropiece - 1) Then
                    If (getmaxlineX(acLine, acLine2) > maxpointHBD) Then
                        maxpointHBD = getmaxlineX(acLine, acLine2)
                    End If
                End If

                ' On the first pass, records the right profile as it would sit one step (MAXlength
                ' + 10) left of the first piece. This becomes the right side of the start closing
                ' piece.
                If STtrue = True Then
                    For Each pp0 As Point3d In rightSPpt
                        ptpt.Add(New Point3d(pp.X + pp0.X - MAXlength - 10, pp.Y + pp0.Y, 0))
                    Next
                    STtrue = False
                End If
                ' From the first piece, pplineT and pplineJ take the ends of the longer edge, and
                ' pplineL takes the left point of the other edge. pplineZY takes the end edge's
                ' left point and sets the height of the width dimension's text.
                If (j = 0) Then
                    pplineZY = leftRP1
                    If (acLine.Length > acLine2.Length) Then
                        pplineT = leftP11
                        pplineJ = rightP22
                        pplineL = leftRP1
                    Else
                        pplineT = leftRP1
                        pplineJ = rightRP2
                        pplineL = leftP11
                    End If
                End If

                ' When Num is set, each piece gets a label made of Numst followed by TXvalue. It
                ' is centred one NumberHeight below the midpoint of the piece's end edge, in
                ' colour index 2.
                If Num Then
                    Dim textpt1 As Point3d = New Point3d(((acLine2.StartPoint.X + acLine2.EndPoint.X) / 2.0), ((acLine2.StartPoint.Y + acLine2.EndPoint.Y) / 2.0), 0) '中点
                    Dim mtext As New MText()
                    mtext.Location = New Point3d(textpt1.X, textpt1.Y - NumberHeight, 0)
                    mtext.TextHeight = NumberHeight
                    mtext.Contents = (Numst + TXvalue)
                    mtext.Attachment = AttachmentPoint.MiddleCenter
                    mtext.ColorIndex = 2
                    acBlkTblRec.AppendEntity(mtext)
                    trans.AddNewlyCreatedDBObject(mtext, True)
                End If

                ' Edge lines that were never appended, because an arc replaced them, are not owned
                ' by the database and are disposed here. Appended lines belong to the transaction.
                If STradiu <> 0 Then acLine.Dispose()
                If ENradiu <> 0 Then acLine2.Dispose()
                ' Lays pieces out in a row with a gap of 10 beyond MAXlength; MAXlength 100 puts
                ' origins at x, x+110, x+220. Y goes back to the start row each time. After the
                ' loop, pp is the slot just past the last piece, which the end closing piece uses.
                pp = New Point3d(pp.X + MAXlength + 10, ARCstartpoint.Y, 0)

            Next

            ' getpt_st receives the shifted right profile collected on the first pass, while
            ' getpt_en receives the left profile list.
            Dim leftPT As List(Of Point3d) = getpt_st(ARCpt, routePT, poly, stFDag, st, ptpt)
            Dim rightPT As List(Of Point3d) = getpt_en(ARCpt, routePT, poly, enFDag, en, leftZ)


            ' Start closing piece: ptpt and leftPT are drawn as absolute points. This needs ptpt
            ' to be non-empty, so Ropiece must be at least 1.
            If (stfd = True) Then
                Dim polylinept As New Point3dCollection
                For Each pp0 As Point3d In ptpt
                    polylinept.Add(pp0)
                Next
                Using acSpline As New Spline(polylinept, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                Dim polylinept2 As New Point3dCollection
                For Each pp0 As Point3d In leftPT
                    polylinept2.Add(pp0)
                Next
                Using acSpline As New Spline(polylinept2, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                ' The closing edges join first point to first point and last to last, matching how
                ' the regular pieces are closed.
                Dim p1 As Point3d = ptpt(0)
                Dim p2 As Point3d = leftPT(0)
                Dim acLine As New Line(p1, p2)
                acLine.Layer = Sheet_Metal.layerName1
                If Sheet_Metal.Bylayer1 = False Then
                    acLine.ColorIndex = Sheet_Metal.acColor_JG
                    acLine.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)

                Dim p11 As Point3d = ptpt(ptpt.Count - 1)
                Dim p22 As Point3d = leftPT(leftPT.Count - 1)
                Dim acLine2 As New Line(p11, p22)
                acLine2.Layer = Sheet_Metal.layerName1
                If Sheet_Metal.Bylayer1 = False Then
                    acLine2.ColorIndex = Sheet_Metal.acColor_JG
                    acLine2.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(acLine2)
                trans.AddNewlyCreatedDBObject(acLine2, True)

            End If

            '加点 封口 ENfd

            If (enfd = True) Then
                ' End closing piece at the slot after the last piece. Here leftZ and rightPT are
                ' treated as offsets from pp, unlike the start piece, whose points are used as
                ' given.
                Dim polylinept As New Point3dCollection
                For Each pp0 As Point3d In leftZ
                    polylinept.Add(New Point3d(pp.X + pp0.X, pp.Y + pp0.Y, 0))
                Next
                Using acSpline As New Spline(polylinept, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                Dim polylinept2 As New Point3dCollection
                For Each pp0 As Point3d In rightPT
                    polylinept2.Add(New Point3d(pp.X + pp0.X, pp.Y + pp0.Y, 0))
                Next
                Using acSpline As New Spline(polylinept2, 0, 0.0)
                    acSpline.Layer = Sheet_Metal.layerName1
                    If Sheet_Metal.Bylayer1 = False Then
                        acSpline.ColorIndex = Sheet_Metal.acColor_JG
                        acSpline.Linetype = "Continuous"
                    End If

                    acBlkTblRec.AppendEntity(acSpline)
                    trans.AddNewlyCreatedDBObject(acSpline, True)
                End Using

                Dim p1 As Point3d = New Point3d(pp.X + leftZ(0).X, pp.Y + leftZ(0).Y, 0)
                Dim p2 As Point3d = New Point3d(pp.X + rightPT(0).X, pp.Y + rightPT(0).Y, 0)
                Dim acLine As New Line(p1, p2)
                acLine.Layer = Sheet_Metal.layerName1
                If Sheet_Metal.Bylayer1 = False Then
                    acLine.ColorIndex = Sheet_Metal.acColor_JG
                    acLine.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(acLine)
                trans.AddNewlyCreatedDBObject(acLine, True)

                Dim p11 As Point3d = New Point3d(pp.X + leftZ(leftZ.Count - 1).X, pp.Y + leftZ(leftZ.Count - 1).Y, 0)
                Dim p22 As Point3d = New Point3d(pp.X + rightPT(rightPT.Count - 1).X, pp.Y + rightPT(rightPT.Count - 1).Y, 0)
                Dim acLine2 As New Line(p11, p22)
                acLine2.Layer = Sheet_Metal.layerName1
                If Sheet_Metal.Bylayer1 = False Then
                    acLine2.ColorIndex = Sheet_Metal.acColor_JG
                    acLine2.Linetype = "Continuous"
                End If
                acBlkTblRec.AppendEntity(acLine2)
                trans.AddNewlyCreatedDBObject(acLine2, True)

                ' The end closing edges also widen maxpointHBD, so with enfd set the bound can
                ' pass beyond the last regular piece.
                If (getmaxlineX(acLine, acLine2) > maxpointHBD) Then
                    maxpointHBD = getmaxlineX(acLine, acLine2)
                End If

            End If


            ' Width dimension between pplineT and pplineJ, with text centred between them and two
            ' text heights above pplineZY. Settings made after GETdimStyle_Layer take precedence
            ' over what it applied. Arrows are half the text height, and extension lines extend
            ' and offset by one text height. Dimtad 2 places the text on the side away from the
            ' defining points.
            Dim acRotDim As New RotatedDimension()
            Sheet_Metal.GETdimStyle_Layer(acRotDim, trans, db, 1)

            acRotDim.Dimtxt = biao
            acRotDim.XLine1Point = pplineT
            acRotDim.XLine2Point = pplineJ
            acRotDim.TextPosition = New Point3d(pplineT.X + (pplineJ.X - pplineT.X) / 2, pplineZY.Y + acRotDim.Dimtxt * 2, 0)
            acRotDim.DimLinePoint = acRotDim.TextPosition
            acRotDim.Dimasz = acRotDim.Dimtxt / 2
            acRotDim.Dimexe = acRotDim.Dimtxt
            acRotDim.Dimexo = acRotDim.Dimtxt
            acRotDim.Layer = Sheet_Metal.layerName3
            acRotDim.Dimtad = 2
            acRotDim.Dimgap = 1.0

            acBlkTblRec.AppendEntity(acRotDim)
            trans.AddNewlyCreatedDBObject(acRotDim, True)

            ' Vertical dimension, rotated π/2, from pplineT to pplineL, giving the vertical
            ' spacing of the first piece's two edges. Its text is two-thirds the size of the width
            ' dimension's and sits left of pplineT at mid height.
            Dim acRotDim2 As New RotatedDimension()
            Sheet_Metal.GETdimStyle_Layer(acRotDim2, trans, db, 1)

            acRotDim2.Dimtxt = biao / 1.5
            acRotDim2.XLine1Point = pplineT
            acRotDim2.XLine2Point = pplineL
            acRotDim2.TextPosition = New Point3d(pplineT.X - acRotDim2.Dimtxt * 2, (pplineT.Y - (pplineT.Y - pplineL.Y) / 2), 0)
            acRotDim2.DimLinePoint = acRotDim2.TextPosition
            acRotDim2.Dimasz = acRotDim2.Dimtxt / 2
            acRotDim2.Dimexe = acRotDim2.Dimtxt
            acRotDim2.Dimexo = acRotDim2.Dimtxt
            acRotDim2.Layer = Sheet_Metal.layerName3
            acRotDim2.Rotation = Math.PI / 2.0
            acBlkTblRec.AppendEntity(acRotDim2)
            trans.AddNewlyCreatedDBObject(acRotDim2, True)


            ' Label showing TXvalue, twice biao high, placed four biao left of pplineT and level
            ' with the vertical dimension's text.
            Dim mtextMM As New MText()
            mtextMM.Location = New Point3d(pplineT.X - biao * 4, acRotDim2.TextPosition.Y, 0)
            mtextMM.TextHeight = biao * 2
            mtextMM.Contents = (TXvalue)
            mtextMM.Attachment = AttachmentPoint.MiddleCenter
            mtextMM.ColorIndex = 2
            acBlkTblRec.AppendEntity(mtextMM)
            trans.AddNewlyCreatedDBObject(mtextMM, True)

            ' Widens minpointHBD using the label's location X, which with middle-centre attachment
            ' is the centre of the text.
            If (mtextMM.Location.X < minpointHBD) Then
                minpointHBD = mtextMM.Location.X
            End If

            ' Commit makes every appended entity permanent. If anything above throws, the Using
            ' block disposes the transaction without a commit and none of the entities are kept.
            trans.Commit()
        End Using

    End Sub



End Class
