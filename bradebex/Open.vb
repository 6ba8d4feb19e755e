' Unfolds a run of polyline segments into a flat pattern laid out along +X. It draws two outline
' edges: side 1 starts at the origin and side 2 starts STlength lower. Open.open walks segments
' STi to ENi, and each step reads and advances shared local state: cursor1/cursor2,
' lineStart/lineEnd, stCC and the pending and afterArc flags. Straight segments advance the cursor
' by their length plus end compensations. Arc segments advance it by the length of an offset arc.
' The helper methods turn slope into Y drop (GETYlenght), trim edge ends (GETlineEN*), lengthen
' bend lines (GETpcbuzheng) and sample arcs (GETARCcc, GETLenghtCC, GETarcPT).
Imports System.Math
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports jaldalor.DT
Imports bradebex.Newbox

''' <summary>
''' Holds the sheet thickness data copied from a Newbox plus the DT angles, the side offset
''' STlength, the first start compensation CCst and the TMN switch; open only reads these fields, so
''' one instance can lay out several runs.
''' </summary>
Public Class Open
    Public Thickness As Double
    Public RMThickness As Double
    ''' <summary>
    ''' This is the same List object held by the Newbox, not a copy; it is only handed on to
    ''' SM.GETcc.
    ''' </summary>
    Public Deepen As List(Of Autodesk.AutoCAD.DatabaseServices.Line)
    ''' <summary>
    ''' GETYlenght reads DT1/DT2 and Angle1/Angle2 from it; wherever Angle1 or Angle2 equals exactly
    ''' 90, edge lines, arc outlines and slope adjustments for that side are left out.
    ''' </summary>
    Public DT As AngelDT
    ''' <summary>
    ''' The vertical distance between the start of side 1 (Y = 0) and the start of side 2 (Y =
    ''' -STlength).
    ''' </summary>
    Public STlength As Double

    ''' <summary>
    ''' Start compensation for the first segment of a run; later segments take theirs from the
    ''' previous segment's end compensation.
    ''' </summary>
    Public CCst As Double

    ''' <summary>
    ''' When set, the "左折" and "右折" turn strings of straight segments swap, and GETLenghtCC offsets
    ''' to the positive side instead of the negative one.
    ''' </summary>
    Public TMN As Boolean

    ''' <summary>
    ''' Copies Thickness, RMThickness and the Deepen reference from the Newbox; the other values are
    ''' stored as given.
    ''' </summary>
    Public Sub New(ByVal Newbox As Newbox, ByVal DT As AngelDT, ByVal STlength As Double, ByVal CCst As Double, ByVal TMN As Boolean)
        Thickness = Newbox.Thickness
        RMThickness = Newbox.RMThickness
        Deepen = Newbox.Deepen
        Me.DT = DT
        Me.STlength = STlength
        Me.CCst = CCst
        Me.TMN = TMN
    End Sub

    ''' <summary>
    ''' Each idx reads vertices idx and idx + 1, so ENi must not exceed NumberOfVertices - 2. Back
    ''' must have matching vertices and arcs at the same indices. Bend lines, edge lines, tick marks
    ''' and arc outlines (Point3dCollection) go into the returned list. Joining lines go into
    ''' CCline, which the caller owns and which is only appended to.
    ''' </summary>
    Function open(ByVal STi As Integer, ByVal ENi As Integer, ByVal Polyline As Autodesk.AutoCAD.DatabaseServices.Polyline,
                  ByVal Back As Autodesk.AutoCAD.DatabaseServices.Polyline, ByVal SM As valrirel.Sheet_Metal,
                  ByRef CCline As List(Of Autodesk.AutoCAD.DatabaseServices.Line)) As List(Of Object)
        ' Set after a straight segment whose next segment is an arc, cleared by the arc branch or
        ' once a back line has been drawn to prevCursor.
        Dim afterArc1, afterArc2 As Boolean
        Dim lineEnd1, lineEnd2 As Point3d
        Dim prevBulge As Double
        ' The last outline points of the most recent arc segment; the first straight segment after
        ' an arc joins its start to them.
        Dim arcEnd1, arcEnd2 As Point3d
        ' Only refreshed while idx < NumberOfVertices - 2, so on the final segment it keeps the
        ' previous segment's value (0 if none).
        Dim nextBulge As Double
        Dim offsetCurves As DBObjectCollection = Nothing
        Dim offsetPoly As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
        Dim nextAngle As Double
        Dim nextTurn As String = Nothing
        Dim dashGap, dashLength, arcValue, arcLength, startNtl, endNtl, arcYlen1, arcYlen2 As Double
        Dim result As New List(Of Object)
        Dim ccType As Integer = 0
        ' stCC is the X allowance at a segment's start. After a straight segment it becomes that
        ' segment's enCC, and after an arc GETLenghtCC writes it, so each end compensation carries
        ' over to the following segment.
        Dim stCC As Double = CCst
        Dim enCC As Double
        ' lineStart is where the edge line of the current segment begins; cursor is where its bend
        ' line sits. Both sides start STlength apart on the same X.
        Dim lineStart1 As New Point3d()
        Dim lineStart2 As New Point3d(lineStart1.X, lineStart1.Y - STlength, 0)
        Dim cursor1 As Point3d = lineStart1
        Dim cursor2 As Point3d = lineStart2
        ' Raised by GETlineEN1/2 when a segment's end was handled for a sloped-to-sloped joint;
        ' the next segment draws the join from its own start to pendEnd and clears it.
        Dim pending1 As Boolean = False
        Dim pending2 As Boolean = False
        Dim pendEnd1 As New Point3d()
        Dim pendEnd2 As New Point3d()
        Dim exLen1 As Boolean = False
        Dim exLen2 As Boolean = False
        If Not SM.NOpc Then
            SM.GETEXlen(Polyline, exLen1, exLen2)
        End If
        exLen1 = False
        exLen2 = False
        ' Straight and arc segments share lineStart/lineEnd, the cursors and stCC, so segments
        ' must be processed in vertex order.
        For idx As Integer = STi To ENi
            Dim pt1 As Point3d = Polyline.GetPoint3dAt(idx)
            Dim pt2 As Point3d = Polyline.GetPoint3dAt(idx + 1)
            Dim bulge As Double = Polyline.GetBulgeAt(idx)
            ' Guards the read of bulge idx + 1, which exists only when a vertex idx + 2 exists.
            If idx < Polyline.NumberOfVertices - 2 Then
                nextBulge = Polyline.GetBulgeAt(idx + 1)
            End If
            If bulge = 0 Then
                Dim segLength As Double = New Line(pt1, pt2).Length
                ' With PrecisionINL = -1 the length is rounded to Precision + 1 decimals, e.g.
                ' Precision 2 turns 12.34567 into 12.346.
                If SM.PrecisionINL = -1 Then
                    segLength = Round(segLength, SM.Precision + 1)
                End If
                Dim angle As Double = 0
                Dim turn As String = "无"
                ' Only a following vertex lets SM.direction measure the turn; on the last segment
                ' angle stays 0 and turn stays "无", so no turn layer or turn colour applies.
                If idx + 1 <= Polyline.NumberOfVertices - 2 Then
                    SM.direction(pt1, pt2, Polyline.GetPoint3dAt(idx + 2), angle, turn)
                End If
                If Me.TMN Then
                    If turn = "左折" Then
                        turn = "右折"
                    ElseIf turn = "右折" Then
                        turn = "左折"
                    End If
                End If
                enCC = 0
                ' Before a straight or final joint, SM.GETcc supplies enCC and ccType from the
                ' Back vertex. Before an arc, enCC is instead measured against an offset copy of
                ' the polyline, and ccType keeps its previous value.
                If nextBulge = 0 Then
                    ccType = 0
                    SM.GETcc(turn, angle, enCC, Thickness, RMThickness, Deepen, pt2, Back.GetPoint3dAt(idx + 1), ccType)
                Else
                    Dim nextArc As CircularArc2d = Polyline.GetArcSegment2dAt(idx + 1)
                    Dim backArc As CircularArc2d = Back.GetArcSegment2dAt(idx + 1)
                    Dim arcInner As Boolean = False
                    ' The arc counts as inner when the polyline's arc is tighter than the matching
                    ' arc on Back.
                    If nextArc.Radius < backArc.Radius Then
                        arcInner = True
                    End If
                    ' Offset distance: inner arcs use -RMThickness, and outer arcs use -(Thickness
                    ' - RMThickness) under M201 or -RMThickness under M304. M304 is tested last,
                    ' so it wins when both are set. With NOpc the choice is reversed: inner uses
                    ' Thickness - RMThickness. When NOpc is off, M201 or M304 must be set, or
                    ' offsetCurves stays Nothing.
                    If Not SM.NOpc Then
                        If arcInner Then
                            If SM.M201 Then
                                offsetCurves = Polyline.GetOffsetCurves(-RMThickness)
                            End If
                            If SM.M304 Then
                                offsetCurves = Polyline.GetOffsetCurves(-RMThickness)
                            End If
                        Else
                            If SM.M201 Then
                                offsetCurves = Polyline.GetOffsetCurves(-(Thickness - RMThickness))
                            End If
                            If SM.M304 Then
                                offsetCurves = Polyline.GetOffsetCurves(-RMThickness)
                            End If
                        End If
                    ElseIf arcInner Then
                        offsetCurves = Polyline.GetOffsetCurves(-(Thickness - RMThickness))
                    Else
                        offsetCurves = Polyline.GetOffsetCurves(-RMThickness)
                    End If
                    ' An empty result leaves offsetPoly at whatever it held before, and the lines
                    ' below read it directly.
                    If offsetCurves.Count > 0 Then
                        offsetPoly = TryCast(offsetCurves(0), Autodesk.AutoCAD.DatabaseServices.Polyline)
                    End If
                    ' Assumes the offset polyline keeps the source's vertex numbering, so index
                    ' idx + 1 is still the arc.
                    Dim offsetArc As CircularArc2d = offsetPoly.GetArcSegment2dAt(idx + 1)
                    Dim offsetPt1 As Point3d = offsetPoly.GetPoint3dAt(idx + 1)
                    Dim offsetPt2 As Point3d = offsetPoly.GetPoint3dAt(idx + 2)
                    Dim offsetStartAngle As Double = Atan2(offsetPt1.Y - offsetArc.Center.Y, offsetPt1.X - offsetArc.Center.X)
                    Dim offsetEndAngle As Double = Atan2(offsetPt2.Y - offsetArc.Center.Y, offsetPt2.X - offsetArc.Center.X)
                    ' enCC is the gap from pt2 to the offset arc's start, projected along the
                    ' segment. Gap 2 with nextAngle 60 gives 2·sin 30° = 1. Gap 2 with nextAngle
                    ' 120 gives -1. At exactly 90 it stays 0.
                    If idx < Polyline.NumberOfVertices - 2 Then
                        Dim gapLength As Double = New Line(pt2, offsetPt1).Length
                        SM.direction(pt1, pt2, offsetPt1, nextAngle, nextTurn)
                        If nextAngle < 90 Then
                            enCC = gapLength * Sin((90 - nextAngle) * PI / 180)
                        End If
                        If nextAngle > 90 Then
                            enCC = -(gapLength * Sin((nextAngle - 90) * PI / 180))
                        End If
                    End If
                End If
                ' Both compensations are rounded to the same Precision + 1 decimals before they
                ' move the cursor.
                stCC = Round(stCC, SM.Precision + 1)
                enCC = Round(enCC, SM.Precision + 1)
                Dim yLen1 As Double = 0
                Dim yLen2 As Double = 0
                Dim nextYLen1 As Double = 0
                Dim nextYLen2 As Double = 0
                Dim nextLength As Double = 0
                ' yLen is how far each outline drops (side 1) or rises (side 2) over this segment;
                ' the next segment's values decide which joint adjustments apply.
                GETYlenght(pt1, pt2, yLen1, yLen2, SM)
                If idx < Polyline.NumberOfVertices - 2 Then
                    Dim nextPt As Point3d = Polyline.GetPoint3dAt(idx + 2)
                    GETYlenght(pt2, nextPt, nextYLen1, nextYLen2, SM)
                    nextLength = New Line(pt2, nextPt).Length
                End If
                Dim yStart1 As Double = 0
                Dim yStart2 As Double = 0
                ' The yStart values filled here are passed unchanged to SM.GETYend below.
                SM.GETYstart(yLen1, nextYLen1, yLen2, nextYLen2, stCC, enCC, yStart1, yStart2, lineStart1, lineStart2, cursor1, nextBulge)
                Dim pcUp As Double = 0
                Dim pcLo As Double = 0
                ' pcUp and pcLo stay 0 unless GETpcbuzheng finds a sloped/flat joint with negative
                ' enCC.
                GETpcbuzheng(yLen1, yLen2, nextYLen1, nextYLen2, segLength, nextLength, pcUp, pcLo, enCC)
                Dim prevCursor1 As New Point3d()
                Dim prevCursor2 As New Point3d()
                ' Keeps the bend position before this segment's advance, but only when coming from
                ' an arc, for the back line drawn further down.
                If afterArc1 Then
                    prevCursor1 = cursor1
                End If
                If afterArc2 Then
                    prevCursor2 = cursor2
                End If
                ' Example: segLength 50, stCC 0.5 and enCC -1 move X by 49.5. Side 1 goes down by
                ' yLen1 while side 2 goes up by yLen2, so the two outlines mirror each other.
                cursor1 = New Point3d(cursor1.X + segLength + enCC + stCC, cursor1.Y - yLen1, 0)
                cursor2 = New Point3d(cursor2.X + segLength + enCC + stCC, cursor2.Y + yLen2, 0)
                ' The bend line spans from side 1 to side 2 at the new cursor X, lengthened by the
                ' joint corrections.
                Dim pcTop As New Point3d(cursor1.X, cursor1.Y + pcUp, 0)
                Dim pcBottom As New Point3d(cursor2.X, cursor2.Y - pcLo, 0)
                ' A full bend line is drawn on every segment unless NOpc is set. The last segment
                ' always gets one, because it closes the pattern.
                If (Not SM.NOpc Or idx = Polyline.NumberOfVertices - 2) AndAlso (idx < Polyline.NumberOfVertices - 2 Or Not exLen2) Then
                    Dim bendLine As New Line(pcTop, pcBottom)
                    ' The closing line is an outline, so it takes the outline layer and colour
                    ' instead of a bend style.
                    If idx = Polyline.NumberOfVertices - 2 Then
                        bendLine.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            bendLine.ColorIndex = SM.acColor_JG
                            bendLine.Linetype = "Continuous"
                        End If
                    Else
                        ' ccType 0 styles the line by turn direction; ccType 1 to 3 uses the
                        ' matching DP layer and colour.
                        If ccType = 0 Then
                            If turn = "左折" Then
                                bendLine.Layer = SM.layerName2
                            End If
                            If turn = "右折" Then
                                bendLine.Layer = SM.layerName3
                            End If
                        Else
                            ' An empty DP layer name for the ccType falls back to the turn layers.
                            Select Case ccType
                                Case 1
                                    If SM.DPlayerName1 = "" Then
                                        If turn = "左折" Then
                                            bendLine.Layer = SM.layerName2
                                        End If
                                        If turn = "右折" Then
                                            bendLine.Layer = SM.layerName3
                                        End If
                                    Else
                                        bendLine.Layer = SM.DPlayerName1
                                        bendLine.ColorIndex = SM.DPColor1
                                    End If
                                Case 2
                                    If SM.DPlayerName2 = "" Then
                                        If turn = "左折" Then
                                            bendLine.Layer = SM.layerName2
                                        End If
                                        If turn = "右折" Then
                                            bendLine.Layer = SM.layerName3
                                        End If
                                    Else
                                        bendLine.Layer = SM.DPlayerName2
                                        bendLine.ColorIndex = SM.DPColor2
                                    End If
                                Case 3
                                    If SM.DPlayerName3 = "" Then
                                        If turn = "左折" Then
                                            bendLine.Layer = SM.layerName2
                                        End If
                                        If turn = "右折" Then
                                            bendLine.Layer = SM.layerName3
                                        End If
                                    Else
                                        bendLine.Layer = SM.DPlayerName3
                                        bendLine.ColorIndex = SM.DPColor3
                                    End If
                            End Select
                        End If
                        ' Before a straight joint the colour follows the turn and the linetype
                        ' follows SM.Dash, unless Bylayer2 is set. Before an arc the line is
                        ' always colour 8.
                        If nextBulge = 0 Then
                            If Not SM.Bylayer2 Then
                                If ccType = 0 Then
                                    If turn = "左折" Then
                                        bendLine.ColorIndex = SM.acColor_PC
                                    End If
                                    If turn = "右折" Then
                                        bendLine.ColorIndex = SM.acColor_PC_fan
                                    End If
                                End If
                                If SM.Dash Then
                                    bendLine.Linetype = "ACAD_ISO03W100"
                                End If
                                If Not SM.Dash Then
                                    bendLine.Linetype = "Continuous"
                                End If
                            End If
                        Else
                            bendLine.ColorIndex = 8
                        End If
                    End If
                    result.Add(bendLine)
                End If
                ' With NOpc set, two short ticks replace the full bend line, each inset dashGap
                ' from one end. Example: pcTop.Y 0, gap 2, length 5 gives a tick from Y -2 to Y
                ' -7. A turn other than left or right reuses the previous gap and length.
                If SM.NOpc And idx < Polyline.NumberOfVertices - 2 Then
                    If turn = "右折" Then
                        dashGap = SM.FDBbj
                        dashLength = SM.FDBlength
                    End If
                    If turn = "左折" Then
                        dashGap = SM.ZDBbj
                        dashLength = SM.ZDBlength
                    End If
                    Dim dashTop1 As New Point3d(pcTop.X, pcTop.Y - dashGap, 0)
                    Dim dashTop2 As New Point3d(pcTop.X, pcTop.Y - dashGap - dashLength, 0)
                    Dim dashBottom1 As New Point3d(pcBottom.X, pcBottom.Y + dashGap, 0)
                    Dim dashBottom2 As New Point3d(pcBottom.X, pcBottom.Y + dashGap + dashLength, 0)
                    Dim dashLine1 As New Line(dashTop1, dashTop2)
                    Dim dashLine2 As New Line(dashBottom1, dashBottom2)
                    If turn = "左折" Then
                        dashLine1.Layer = SM.layerName2
                    End If
                    If turn = "左折" Then
                        dashLine2.Layer = SM.layerName2
                    End If
                    If turn = "右折" Then
                        dashLine1.Layer = SM.layerName3
                    End If
                    If turn = "右折" Then
                        dashLine2.Layer = SM.layerName3
                    End If
                    If Not SM.Bylayer2 Then
                        If nextBulge = 0 Then
                            If turn = "左折" Then
                                dashLine1.ColorIndex = SM.acColor_PC
                                dashLine2.ColorIndex = SM.acColor_PC
                            End If
                            If turn = "右折" Then
                                dashLine1.ColorIndex = SM.acColor_PC_fan
                                dashLine2.ColorIndex = SM.acColor_PC_fan
                            End If
                        Else
                            dashLine1.ColorIndex = 8
                            dashLine2.ColorIndex = 8
                        End If
                        dashLine2.Linetype = "Continuous"
                        dashLine1.Linetype = "Continuous"
                    End If
                    result.Add(dashLine1)
                    result.Add(dashLine2)
                End If
                ' Fills lineEnd1/lineEnd2, the untrimmed ends of this segment's two edge lines.
                SM.GETYend(lineEnd1, lineEnd2, cursor1, lineStart1, lineStart2, yStart1, yStart2, yLen1, yLen2, nextBulge)
                Dim from1 As Point3d = lineStart1
                Dim from2 As Point3d = lineStart2
                Dim to1 As Point3d = lineEnd1
                Dim to2 As Point3d = lineEnd2
                ' Closes the joint the previous segment left pending. With negative stCC the start
                ' moves forward by -2·stCC along the slope. Example: stCC -0.5, yLen1 10,
                ' segLength 50 gives X + 1 and Y - 0.2, since tan(atan(r)) = r.
                If pending1 Then
                    Dim joinLine1 As Line
                    If stCC < 0 Then
                        Dim slope1 As Double = Atan(yLen1 / segLength)
                        Dim shift1 As Double = stCC * 2 * Tan(slope1)
                        from1 = New Point3d(lineStart1.X - stCC * 2, lineStart1.Y + shift1, 0)
                    End If
                    joinLine1 = New Line(from1, pendEnd1)
                    joinLine1.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        joinLine1.ColorIndex = SM.acColor_JG
                        joinLine1.Linetype = "Continuous"
                    End If
                    CCline.Add(joinLine1)
                    pending1 = False
                End If
                If pending2 Then
                    Dim joinLine2 As Line
                    ' Side 2 rises where side 1 falls, so the Y shift is subtracted here instead
                    ' of added.
                    If stCC < 0 Then
                        Dim slope2 As Double = Atan(yLen2 / segLength)
                        Dim shift2 As Double = stCC * 2 * Tan(slope2)
                        from2 = New Point3d(lineStart2.X - stCC * 2, lineStart2.Y - shift2, 0)
                    End If
                    joinLine2 = New Line(from2, pendEnd2)
                    joinLine2.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        joinLine2.ColorIndex = SM.acColor_JG
                        joinLine2.Linetype = "Continuous"
                    End If
                    CCline.Add(joinLine2)
                    pending2 = False
                End If
                ' Before a straight joint the end may be pulled back by 2·|enCC| and a join left
                ' pending; before an arc it is pulled back once and the tail line below closes the
                ' gap.
                If nextBulge = 0 Then
                    GETlineEN1(yLen1, nextYLen1, segLength, enCC, lineEnd1, to1, pendEnd1, pending1)
                    GETlineEN2(yLen2, nextYLen2, segLength, enCC, lineEnd2, to2, pendEnd2, pending2)
                Else
                    GETlineEN1_ARC(yLen1, segLength, enCC, lineEnd1, to1)
                    GETlineEN2_ARC(yLen2, segLength, enCC, lineEnd2, to2)
                End If
                ' After an arc, only a single stCC is taken off the start, matching the single
                ' pull-back used before arcs.
                If afterArc1 And stCC < 0 Then
                    Dim slope3 As Double = Atan(yLen1 / segLength)
                    Dim shift3 As Double = stCC * Tan(slope3)
                    from1 = New Point3d(lineStart1.X - stCC, lineStart1.Y + shift3, 0)
                End If
                If afterArc2 And stCC < 0 Then
                    Dim slope4 As Double = Atan(yLen2 / segLength)
                    Dim shift4 As Double = stCC * Tan(slope4)
                    from2 = New Point3d(lineStart2.X - stCC, lineStart2.Y - shift4, 0)
                End If
                ' The previous segment was an arc: its last outline point is joined to this edge's
                ' start when they differ and the side has edges.
                If prevBulge <> 0 Then
                    If Not DT.Angle1 = 90 And from1 <> arcEnd1 Then
                        Dim arcJoin1 As New Line(arcEnd1, from1)
                        arcJoin1.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            arcJoin1.ColorIndex = SM.acColor_JG
                            arcJoin1.Linetype = "Continuous"
                        End If
                        CCline.Add(arcJoin1)
                    End If
                    If Not DT.Angle2 = 90 And from2 <> arcEnd2 Then
                        Dim arcJoin2 As New Line(arcEnd2, from2)
                        arcJoin2.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            arcJoin2.ColorIndex = SM.acColor_JG
                            arcJoin2.Linetype = "Continuous"
                        End If
                        CCline.Add(arcJoin2)
                    End If
                End If
                ' Edge lines go to the result list; all connecting pieces go to CCline.
                If DT.Angle1 <> 90 Then
                    Dim edgeLine1 As New Line(from1, to1)
                    edgeLine1.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        edgeLine1.ColorIndex = SM.acColor_JG
                        edgeLine1.Linetype = "Continuous"
                    End If
                    result.Add(edgeLine1)
                End If
                If DT.Angle2 <> 90 Then
                    Dim edgeLine2 As New Line(from2, to2)
                    edgeLine2.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        edgeLine2.ColorIndex = SM.acColor_JG
                        edgeLine2.Linetype = "Continuous"
                    End If
                    result.Add(edgeLine2)
                End If
                ' Joins this segment's start back to the bend position saved before the advance,
                ' then clears the flag so it is drawn once.
                If afterArc1 And from1 <> prevCursor1 Then
                    Dim backLine1 As New Line(from1, prevCursor1)
                    backLine1.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        backLine1.ColorIndex = SM.acColor_JG
                        backLine1.Linetype = "Continuous"
                    End If
                    CCline.Add(backLine1)
                    afterArc1 = False
                End If
                If afterArc2 And from2 <> prevCursor2 Then
                    Dim backLine2 As New Line(from2, prevCursor2)
                    backLine2.Layer = SM.layerName1
                    If Not SM.Bylayer1 Then
                        backLine2.ColorIndex = SM.acColor_JG
                        backLine2.Linetype = "Continuous"
                    End If
                    CCline.Add(backLine2)
                    afterArc2 = False
                End If
                ' Before an arc, the trimmed edge end is tied to the bend position, where the
                ' arc's outline will begin.
                If nextBulge <> 0 Then
                    If to1 <> cursor1 Then
                        Dim tailLine1 As New Line(to1, cursor1)
                        tailLine1.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            tailLine1.ColorIndex = SM.acColor_JG
                            tailLine1.Linetype = "Continuous"
                        End If
                        CCline.Add(tailLine1)
                    End If
                    If to2 <> cursor2 Then
                        Dim tailLine2 As New Line(to2, cursor2)
                        tailLine2.Layer = SM.layerName1
                        If Not SM.Bylayer1 Then
                            tailLine2.ColorIndex = SM.acColor_JG
                            tailLine2.Linetype = "Continuous"
                        End If
                        CCline.Add(tailLine2)
                    End If
                    afterArc2 = True
                    afterArc1 = True
                End If
                ' Hands this segment's end compensation on as the next segment's start
                ' compensation.
                stCC = 0
                stCC = enCC
                prevBulge = bulge
            Else
                afterArc1 = False
                afterArc2 = False
                ' Arc segment: outlines are sampled points, and the X advance is the offset arc
                ' length, not the chord.
                Dim arc As CircularArc2d = Polyline.GetArcSegment2dAt(idx)
                Dim backArc As CircularArc2d = Back.GetArcSegment2dAt(idx)
                Dim arcInner As Boolean = False
                If arc.Radius < backArc.Radius Then
                    arcInner = True
                End If
                Dim center As New Point3d(arc.Center.X, arc.Center.Y, 0)
                ' Without a previous vertex the angle stays 90 and the turn stays "无"; otherwise
                ' an angle above 90 means "左折" and below 90 means "右折".
                Dim angle As Double = 90
                Dim turn As String = "无"
                Dim startAngle As Double = Atan2(pt1.Y - center.Y, pt1.X - center.X)
                Dim endAngle As Double = Atan2(pt2.Y - center.Y, pt2.X - center.X)
                ' arcLength from SM.GETARC1 is the sampling length passed to GETarcPT and
                ' SM.GETarcPTposition.
                SM.GETARC1(arc, startAngle, endAngle, arc.Radius, arcValue, arcLength)
                If idx > 0 Then
                    SM.direction(Polyline.GetPoint3dAt(idx - 1), pt1, center, angle, turn)
                End If
                If angle > 90 Then
                    turn = "左折"
                End If
                If angle < 90 Then
                    turn = "右折"
                End If
                Dim arcNextAngle As Double = 90
                Dim arcNextTurn As String = "无"
                If idx < Polyline.NumberOfVertices - 2 Then
                    ' The exit angle is measured from the centre through pt2 to the following
                    ' vertex, when there is one.
                    SM.direction(center, pt2, Polyline.GetPoint3dAt(idx + 2), arcNextAngle, arcNextTurn)
                End If
                ' startNtl and endNtl are declared outside the loop, so a case GETARCcc leaves
                ' unset keeps the earlier values.
                GETARCcc(angle, arcNextAngle, startNtl, endNtl, pt1, Back.GetPoint3dAt(idx), center, arcInner, SM)
                ' Returns the flat width of the arc and, when the arc is not the last segment,
                ' writes the start compensation of the next segment into stCC.
                Dim ccLength As Double = GETLenghtCC(Polyline, Back, pt1, pt2, center, idx, startNtl, startNtl, stCC, arc, arcInner, turn, SM)
                GETYlenght(pt1, pt2, arcYlen1, arcYlen2, SM)
                Dim arcPts1 As New List(Of Point3d)
                Dim arcPts2 As New List(Of Point3d)
                ' Arc points come back relative to the arc start and are shifted to the current
                ' cursor to become outline polylines.
                GETarcPT(arc, SM.GETarcPTposition(arc, startAngle, endAngle, arcLength), arcLength, ccLength, arcPts1, arcPts2, SM)
                Dim outline1 As New Point3dCollection()
                Dim outline2 As New Point3dCollection()
                If DT.Angle1 <> 90 Then
                    For Each arcPt As Point3d In arcPts1
                        outline1.Add(New Point3d(cursor1.X + arcPt.X, cursor1.Y + arcPt.Y, 0))
                    Next
                    result.Add(outline1)
                End If
                If DT.Angle2 <> 90 Then
                    For Each arcPt As Point3d In arcPts2
                        outline2.Add(New Point3d(cursor2.X + arcPt.X, cursor2.Y + arcPt.Y, 0))
                    Next
                    result.Add(outline2)
                End If
                ' Both cursors move by the same flat width; the Y drop uses the arc's chord
                ' endpoints.
                cursor1 = New Point3d(cursor1.X + ccLength, cursor1.Y - arcYlen1, 0)
                cursor2 = New Point3d(cursor2.X + ccLength, cursor2.Y + arcYlen2, 0)
                Dim arcTop As New Point3d(cursor1.X, cursor1.Y, 0)
                Dim arcBottom As New Point3d(cursor2.X, cursor2.Y, 0)
                ' Arc bend lines always use layerName2, and colour 8 unless Bylayer1 is set.
                If Not SM.NOpc Then
                    Dim arcBendLine As New Line(arcTop, arcBottom)
                    arcBendLine.Layer = SM.layerName2
                    If Not SM.Bylayer1 Then
                        arcBendLine.ColorIndex = 8
                        arcBendLine.Linetype = "Continuous"
                    End If
                    result.Add(arcBendLine)
                End If
                ' Arc ticks always use the ZDB gap and length, whatever the turn.
                If SM.NOpc And idx < Polyline.NumberOfVertices - 2 Then
                    Dim arcDashGap As Double = SM.ZDBbj
                    Dim arcDashLength As Double = SM.ZDBlength
                    Dim arcDashTop1 As New Point3d(arcTop.X, arcTop.Y - arcDashGap, 0)
                    Dim arcDashTop2 As New Point3d(arcTop.X, arcTop.Y - arcDashGap - arcDashLength, 0)
                    Dim arcDashBottom1 As New Point3d(arcBottom.X, arcBottom.Y + arcDashGap, 0)
                    Dim arcDashBottom2 As New Point3d(arcBottom.X, arcBottom.Y + arcDashGap + arcDashLength, 0)
                    Dim arcDashLine1 As New Line(arcDashTop1, arcDashTop2)
                    Dim arcDashLine2 As New Line(arcDashBottom1, arcDashBottom2)
                    arcDashLine1.Layer = SM.layerName2
                    arcDashLine2.Layer = SM.layerName2
                    If Not SM.Bylayer2 Then
                        arcDashLine1.ColorIndex = 8
                        arcDashLine2.ColorIndex = 8
                        arcDashLine2.Linetype = "Continuous"
                        arcDashLine1.Linetype = "Continuous"
                    End If
                    result.Add(arcDashLine1)
                    result.Add(arcDashLine2)
                End If
                ' GETarcPT must have returned at least one point per side, since the last point
                ' sets the edge end. arcEnd remembers it for the join to the next straight
                ' segment.
                lineEnd1 = New Point3d(lineStart1.X + arcPts1(arcPts1.Count - 1).X, lineStart1.Y + arcPts1(arcPts1.Count - 1).Y, 0)
                lineEnd2 = New Point3d(lineStart2.X + arcPts2(arcPts2.Count - 1).X, lineStart2.Y + arcPts2(arcPts2.Count - 1).Y, 0)
                arcEnd1 = lineEnd1
                arcEnd2 = lineEnd2
                prevBulge = bulge
            End If
            ' Each segment's edge starts where the previous one ended, in both branches.
            lineStart1 = lineEnd1
            lineStart2 = lineEnd2
        Next
        Return result
    End Function

    ''' <summary>
    ''' Results are returned only through the two ByRef lists; the Object return value is left
    ''' unset.
    ''' </summary>
    Public Function GETarcPT(ByVal arc2d As CircularArc2d, ByVal ARCpoint As List(Of Point3d), ByVal ARClenght As Double, ByVal Lenghtcc As Double,
                             ByRef ARCpoint_CC1 As List(Of Point3d), ByRef ARCpoint_CC2 As List(Of Point3d), ByVal SM As valrirel.Sheet_Metal) As Object
        ' Scales the arc sampling step to the flat width. Example: segmentation 1, arc length 10
        ' and flat width 12 give a step of 1.2.
        Dim stepLength As Double = SM.segmentation * (Lenghtcc / ARClenght)
        Dim yLen1, yLen2 As Double
        Dim arcStart As New Point3d(arc2d.StartPoint.X, arc2d.StartPoint.Y, 0)
        ' Point index i sits at X = i·step. The final point is pinned to X = Lenghtcc, so rounding
        ' in the step cannot leave the outline short of the bend.
        For index As Integer = 0 To ARCpoint.Count - 1
            Dim xPos As Double = index * stepLength
            ' Y is measured from the arc's start point; side 1 is stored negated, mirroring the
            ' straight segments.
            GETYlenght(arcStart, ARCpoint(index), yLen1, yLen2, SM)
            If index < ARCpoint.Count - 1 Then
                ARCpoint_CC1.Add(New Point3d(xPos, -yLen1, 0))
                ARCpoint_CC2.Add(New Point3d(xPos, yLen2, 0))
            End If
            If index = ARCpoint.Count - 1 Then
                ARCpoint_CC1.Add(New Point3d(Lenghtcc, -yLen1, 0))
                ARCpoint_CC2.Add(New Point3d(Lenghtcc, yLen2, 0))
            End If
        Next
    End Function

    Public Function GETLenghtCC(ByVal polyline As Autodesk.AutoCAD.DatabaseServices.Polyline, ByVal Back As Autodesk.AutoCAD.DatabaseServices.Polyline,
                                ByVal ST As Point3d, ByVal EN As Point3d, ByVal center As Point3d, ByVal I As Integer, ByVal STntl As Double, ByVal ENntl As Double,
                                ByRef STcc As Double, ByVal arc2d As CircularArc2d, ByVal ARCUU As Boolean, ByVal turn As String, ByVal SM As valrirel.Sheet_Metal) As Double
        Dim side As Integer = -1
        If Me.TMN Then
            side = 1
        End If
        Dim offsetCurves As DBObjectCollection = Nothing
        If Not SM.NOpc Then
            If ARCUU Then
                If SM.M201 Then
                    offsetCurves = polyline.GetOffsetCurves(side * RMThickness)
                End If
                If SM.M304 Then
                    offsetCurves = polyline.GetOffsetCurves(side * RMThickness)
                End If
            Else
                If SM.M201 Then
                    offsetCurves = polyline.GetOffsetCurves(side * (Thickness - RMThickness))
                End If
                If SM.M304 Then
                    offsetCurves = polyline.GetOffsetCurves(side * RMThickness)
                End If
            End If
        ElseIf ARCUU Then
            offsetCurves = polyline.GetOffsetCurves(side * (Thickness - RMThickness))
        Else
            offsetCurves = polyline.GetOffsetCurves(side * RMThickness)
        End If
        Dim offsetPoly As Autodesk.AutoCAD.DatabaseServices.Polyline = Nothing
        ' An empty offset result leaves offsetPoly Nothing, which the next line dereferences.
        If offsetCurves.Count > 0 Then
            offsetPoly = TryCast(offsetCurves(0), Autodesk.AutoCAD.DatabaseServices.Polyline)
        End If
        Dim offsetArc As CircularArc2d = offsetPoly.GetArcSegment2dAt(I)
        Dim offsetPt1 As Point3d = offsetPoly.GetPoint3dAt(I)
        Dim offsetPt2 As Point3d = offsetPoly.GetPoint3dAt(I + 1)
        Dim offsetStartAngle As Double = Atan2(offsetPt1.Y - offsetArc.Center.Y, offsetPt1.X - offsetArc.Center.X)
        Dim offsetEndAngle As Double = Atan2(offsetPt2.Y - offsetArc.Center.Y, offsetPt2.X - offsetArc.Center.X)
        Dim arc As CircularArc2d = polyline.GetArcSegment2dAt(I)
        Dim arcPt1 As Point3d = polyline.GetPoint3dAt(I)
        Dim arcPt2 As Point3d = polyline.GetPoint3dAt(I + 1)
        Dim startAngle As Double = Atan2(arcPt1.Y - offsetArc.Center.Y, arcPt1.X - offsetArc.Center.X)
        Dim endAngle As Double = Atan2(arcPt2.Y - offsetArc.Center.Y, arcPt2.X - offsetArc.Center.X)
        Dim offsetLength, arcLength As Double
        SM.GETARC1(offsetArc, offsetStartAngle, offsetEndAngle, offsetArc.Radius, 0, offsetLength)
        SM.GETARC1(arc, startAngle, endAngle, arc.Radius, 0, arcLength)
        Dim offsetStart As New Point3d(offsetArc.StartPoint.X, offsetArc.StartPoint.Y, 0)
        Dim arcCenter As New Point3d(arc.Center.X, arc.Center.Y, 0)
        Dim arcStart As New Point3d(arc.StartPoint.X, arc.StartPoint.Y, 0)
        Dim angle As Double
        Dim dirText As String = Nothing
        SM.direction(offsetStart, arcCenter, arcStart, angle, dirText)
        Dim radius As Double = Abs(offsetArc.Radius)
        Dim turnAngle As Double = (180 - angle) * PI / 180
        ' Only an arc followed by another segment updates STcc: the gap from the arc end to the
        ' offset arc end is projected the same way open projects enCC. An angle of exactly 90
        ' leaves STcc unchanged.
        If I < polyline.NumberOfVertices - 2 Then
            Dim gapLength As Double = New Line(arcPt2, offsetPt2).Length
            SM.direction(polyline.GetPoint3dAt(I + 1), arcPt2, offsetPt2, angle, dirText)
            If angle < 90 Then
                STcc = gapLength * Sin((90 - angle) * PI / 180)
            End If
            If angle > 90 Then
                STcc = -(gapLength * Sin((angle - 90) * PI / 180))
            End If
        End If
        Return offsetLength
    End Function

    ''' <summary>
    ''' Chooses a thickness distance for each end of an arc from its turn angle. Example: Thickness
    ''' 2, RMThickness 0.5 and angle 60 give 180 - 60 = 120 &gt; 90, so STntl = 1.5, or 0.5 after
    ''' the inner flip.
    ''' </summary>
    Public Function GETARCcc(ByVal angle As Double, ByVal NextAngle As Double, ByRef STntl As Double, ByRef ENntl As Double,
                             ByVal red As Point3d, ByVal white As Point3d, ByVal center As Point3d, ByVal ARCUU As Boolean, ByVal SM As valrirel.Sheet_Metal) As Object
        Dim redRadius As Double = Sqrt(Pow(Abs(red.X - center.X), 2) + Pow(Abs(red.Y - center.Y), 2))
        Dim whiteRadius As Double = Sqrt(Pow(Abs(white.X - center.X), 2) + Pow(Abs(white.Y - center.Y), 2))
        If 180 - angle > 90 Then
            STntl = Thickness - RMThickness
        End If
        If 180 - angle < 90 Then
            STntl = RMThickness
        End If
        ' Exactly at a right angle the K factor is used: red farther from the centre than white
        ' gives Thickness·(1 - K), and nearer gives Thickness·K. Equal radii leave the value
        ' unchanged.
        If 180 - angle = 90 Then
            If redRadius > whiteRadius Then
                STntl = Thickness - SM.value_K * Thickness
            End If
            If redRadius < whiteRadius Then
                STntl = SM.value_K * Thickness
            End If
        End If
        If 180 - NextAngle > 90 Then
            ENntl = Thickness - RMThickness
        End If
        If 180 - NextAngle < 90 Then
            ENntl = RMThickness
        End If
        If 180 - NextAngle = 90 Then
            If redRadius > whiteRadius Then
                ENntl = Thickness - SM.value_K * Thickness
            End If
            If redRadius < whiteRadius Then
                ENntl = SM.value_K * Thickness
            End If
        End If
        ' Inner arcs measure from the other face, so both results become Thickness minus the
        ' value.
        If ARCUU Then
            STntl = Thickness - STntl
            ENntl = Thickness - ENntl
        End If
    End Function

    ''' <summary>
    ''' Turns a segment's rise or run into the Y drop of each outline. DT1/DT2 = 1 uses ST.Y - EN.Y,
    ''' 2 uses EN.Y - ST.Y, 3 uses EN.X - ST.X and 4 uses ST.X - EN.X, each divided by Math.Tan of
    ''' that side's DT angle.
    ''' </summary>
    Public Function GETYlenght(ByVal ST As Point3d, ByVal EN As Point3d, ByRef Ylenght1 As Double, ByRef Ylenght2 As Double, ByVal SM As valrirel.Sheet_Metal) As Object
        Dim dyDown, dyUp, dxRight, dxLeft As Double
        ' The deltas are rounded to Precision + 1 decimals, or to 5 decimals when PrecisionINL is
        ' not -1.
        If SM.PrecisionINL = -1 Then
            dyDown = Round(ST.Y - EN.Y, SM.Precision + 1)
            dyUp = Round(EN.Y - ST.Y, SM.Precision + 1)
            dxRight = Round(EN.X - ST.X, SM.Precision + 1)
            dxLeft = Round(ST.X - EN.X, SM.Precision + 1)
        Else
            dyDown = Round(ST.Y - EN.Y, 5)
            dyUp = Round(EN.Y - ST.Y, 5)
            dxRight = Round(EN.X - ST.X, 5)
            dxLeft = Round(ST.X - EN.X, 5)
        End If
        ' Any other DT1/DT2 value leaves the ByRef output unchanged, so callers must start it at
        ' 0.
        If DT.DT1 = 1 Then
            Ylenght1 = dyDown / Tan(DT.Angle1)
        End If
        If DT.DT2 = 1 Then
            Ylenght2 = dyDown / Tan(DT.Angle2)
        End If
        If DT.DT1 = 2 Then
            Ylenght1 = dyUp / Tan(DT.Angle1)
        End If
        If DT.DT2 = 2 Then
            Ylenght2 = dyUp / Tan(DT.Angle2)
        End If
        If DT.DT1 = 3 Then
            Ylenght1 = dxRight / Tan(DT.Angle1)
        End If
        If DT.DT2 = 3 Then
            Ylenght2 = dxRight / Tan(DT.Angle2)
        End If
        If DT.DT1 = 4 Then
            Ylenght1 = dxLeft / Tan(DT.Angle1)
        End If
        If DT.DT2 = 4 Then
            Ylenght2 = dxLeft / Tan(DT.Angle2)
        End If
    End Function

    ''' <summary>
    ''' Lengthens a bend line at a joint between a sloped and a flat edge when enCC is negative. A
    ''' slope counts when |yLen| exceeds 0.1. Outputs not matched by a case keep their incoming
    ''' value.
    ''' </summary>
    Public Function GETpcbuzheng(ByVal Ylenght1 As Double, ByVal Ylenght2 As Double, ByVal NEXTYlenght1 As Double, ByVal NEXTYlenght2 As Double,
                                 ByVal length As Double, ByVal nextlenght As Double, ByRef PCup As Double, ByRef PClo As Double, ByVal ENcc As Double) As Object
        ' Sloped into flat: PCup = -ENcc·Ylenght1/length. Example: 10 over 50 with ENcc -1 gives
        ' 0.2.
        If Abs(Ylenght1) > 0.1 And Abs(NEXTYlenght1) < 0.1 And ENcc < 0 And Not DT.Angle1 = 90 Then
            Dim slope1 As Double = Atan(Ylenght1 / length)
            Dim shift1 As Double = ENcc * Tan(slope1)
            PCup = -shift1
        End If
        ' Flat into sloped: the next segment's slope is used and the sign is kept, giving
        ' ENcc·NEXTYlenght1/nextlenght.
        If Abs(Ylenght1) < 0.1 And Abs(NEXTYlenght1) > 0.1 And ENcc < 0 And Not DT.Angle1 = 90 Then
            Dim slope2 As Double = Atan(NEXTYlenght1 / nextlenght)
            Dim shift2 As Double = ENcc * Tan(slope2)
            PCup = shift2
        End If
        ' The same two cases for side 2, writing PClo.
        If Abs(Ylenght2) > 0.1 And Abs(NEXTYlenght2) < 0.1 And ENcc < 0 And Not DT.Angle2 = 90 Then
            Dim slope3 As Double = Atan(Ylenght2 / length)
            Dim shift3 As Double = ENcc * Tan(slope3)
            PClo = -shift3
        End If
        If Abs(Ylenght2) < 0.1 And Abs(NEXTYlenght2) > 0.1 And ENcc < 0 And Not DT.Angle2 = 90 Then
            Dim slope4 As Double = Atan(NEXTYlenght2 / nextlenght)
            Dim shift4 As Double = ENcc * Tan(slope4)
            PClo = shift4
        End If
    End Function

    ''' <summary>
    ''' Only when both this and the next segment slope on side 1. A negative ENcc pulls the end back
    ''' by 2·|ENcc| along the slope: ENcc -0.5 with 10 over 50 gives X - 1 and Y + 0.2. The join to
    ''' the next segment is marked pending whether or not the end moved.
    ''' </summary>
    Public Function GETlineEN1(ByVal Ylenght1 As Double, ByVal NEXTYlenght1 As Double, ByVal length As Double, ByVal ENcc As Double,
                               ByVal lineEnd1 As Point3d, ByRef lineEn1 As Point3d, ByRef Pend1 As Point3d, ByRef KKK1 As Boolean) As Object
        If Abs(Ylenght1) > 0.1 And Abs(NEXTYlenght1) > 0.1 And Not DT.Angle1 = 90 Then
            If ENcc < 0 Then
                Dim slope As Double = Atan(Ylenght1 / length)
                Dim shift As Double = ENcc * 2 * Tan(slope)
                lineEn1 = New Point3d(lineEnd1.X + ENcc * 2, lineEnd1.Y - shift, 0)
            End If
            Pend1 = lineEn1
            KKK1 = True
        End If
    End Function

    ''' <summary>
    ''' Mirror of GETlineEN1 for side 2, whose outline rises, so the Y shift is added.
    ''' </summary>
    Public Function GETlineEN2(ByVal Ylenght2 As Double, ByVal NEXTYlenght2 As Double, ByVal length As Double, ByVal ENcc As Double,
                               ByVal lineEnd2 As Point3d, ByRef lineEn2 As Point3d, ByRef Pend2 As Point3d, ByRef KKK2 As Boolean) As Object
        If Abs(Ylenght2) > 0.1 And Abs(NEXTYlenght2) > 0.1 And Not DT.Angle2 = 90 Then
            If ENcc < 0 Then
                Dim slope As Double = Atan(Ylenght2 / length)
                Dim shift As Double = ENcc * 2 * Tan(slope)
                lineEn2 = New Point3d(lineEnd2.X + ENcc * 2, lineEnd2.Y + shift, 0)
            End If
            Pend2 = lineEn2
            KKK2 = True
        End If
    End Function

    ''' <summary>
    ''' Before an arc, a negative ENcc pulls side 1's end back by a single |ENcc| along the slope,
    ''' and no join is left pending.
    ''' </summary>
    Public Function GETlineEN1_ARC(ByVal Ylenght1 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd1 As Point3d, ByRef lineEn1 As Point3d) As Object
        If ENcc < 0 Then
            Dim slope As Double = Atan(Ylenght1 / length)
            Dim shift As Double = ENcc * Tan(slope)
            lineEn1 = New Point3d(lineEnd1.X + ENcc, lineEnd1.Y - shift, 0)
        End If
    End Function

    ''' <summary>
    ''' Side 2 counterpart of GETlineEN1_ARC, with the Y shift added because side 2 rises.
    ''' </summary>
    Public Function GETlineEN2_ARC(ByVal Ylenght2 As Double, ByVal length As Double, ByVal ENcc As Double, ByVal lineEnd2 As Point3d, ByRef lineEn2 As Point3d) As Object
        If ENcc < 0 Then
            Dim slope As Double = Atan(Ylenght2 / length)
            Dim shift As Double = ENcc * Tan(slope)
            lineEn2 = New Point3d(lineEnd2.X + ENcc, lineEnd2.Y + shift, 0)
        End If
    End Function

End Class
