' Computes new start and end points for segment i of poly1, using the matching segment of poly2,
' the Angle value and a thickness, and may append up to two short connecting lines to LineList.
' The corner angles and turn labels on each side of the segment come from Sheet_Metal.direction.
' An exact 90 at a corner moves that end by thickness along the Angle direction. Any other corner
' is handled through the class flags InRoute and OutRo, with a distance taken from the gap between
' the two polylines. RE picks which turn side is moved at square corners and is flipped on every
' call, so repeated calls with the same variable alternate between the two rule sets.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports valrirel
Partial Public Class route_open


    ''' <summary>
    ''' Requires i + 1 to be a vertex index of both poly1 and poly2. newST and newEN start as
    ''' poly1's own vertices and are only replaced where a branch matches, so a segment with no
    ''' recognised turn label comes back unchanged. Computed points always get Z = 0, while
    ''' unchanged ones keep the polyline's Z.
    ''' </summary>
    Public Function GETnewSTEN(ByVal poly1 As Polyline, ByVal poly2 As Polyline, ByRef newST As Point3d, ByRef newEN As Point3d, ByVal i As Integer, ByVal Angle As Double, ByRef RE As Boolean, ByVal thickness As Double, ByVal LineList As List(Of Line), ByVal CMline As List(Of Line))
        Dim ptS1 As Point3d = poly1.GetPoint3dAt(i) '前缩起点
        Dim ptE1 As Point3d = poly1.GetPoint3dAt(i + 1) '前缩终点
        Dim ptS2 As Point3d = poly2.GetPoint3dAt(i) '后缩起点
        Dim ptE2 As Point3d = poly2.GetPoint3dAt(i + 1) '后缩终点

        ' Corner angles at the start and end vertices. Each stays 0 when there is no neighbouring
        ' segment, which sends that end down the non-90 path.
        Dim Edir As Double = 0
        Dim Sdir As Double = 0

        ' Turn labels for the end (Dir) and the start (dir1). "无" matches neither "右折" nor "左折",
        ' so an end without a neighbour is skipped by every branch that tests a label.
        Dim Dir As String = "无"
        Dim dir1 As String = "无"
        ' All branch tests read RE1, the value RE had on entry; RE itself is only written at the
        ' very end.
        Dim RE1 As Boolean = RE
        Dim Ed1 As Double
        ' Sorts Angle (degrees) into a quadrant and derives Ed1, an angle between 0 and 90 used
        ' for the x/y split below. The comparisons are strict, so exactly 0, 90, -90, 180 and -180
        ' leave Quadrant and Ed1 at 0 and go to the axis branches. Values outside -180..180 also
        ' get Quadrant 0, then match no axis test and leave newST and newEN unchanged.
        Dim Quadrant As Integer = 0
        If Angle < -90 And Angle > -180 Then  '第三象限
            Ed1 = Math.Abs(Angle + 90)
            Quadrant = 3
        End If
        If Angle > 90 And Angle < 180 Then  '第二象限
            Ed1 = Angle - 90
            Quadrant = 2
        End If
        If Angle < 90 And Angle > 0 Then  '第一象限
            Ed1 = Math.Abs(Angle)
            Quadrant = 1
        End If
        If Angle > -90 And Angle < 0 Then  '第四象限
            Ed1 = Math.Abs(Angle)
            Quadrant = 4
        End If

        ' WR2 and HR2 are the absolute x and y parts of a step of length thickness in the Angle
        ' direction; the quadrant decides whether sin or cos goes to x. Example: thickness 10 and
        ' Angle 30 give WR2 ≈ 8.66 and HR2 = 5. Angle 120 gives Ed1 = 30, WR2 = 5 and HR2 ≈ 8.66,
        ' matching the direction (-0.5, 0.866) scaled by 10.
        Dim WR2 As Double
        Dim HR2 As Double
        If Quadrant = 1 Or Quadrant = 4 Then
            HR2 = thickness * Math.Sin(Ed1 * Math.PI / 180)
            WR2 = thickness * Math.Cos(Ed1 * Math.PI / 180)
        End If
        If Quadrant = 2 Or Quadrant = 3 Then
            WR2 = thickness * Math.Sin(Ed1 * Math.PI / 180)
            HR2 = thickness * Math.Cos(Ed1 * Math.PI / 180)
        End If
        ' Reads the corner at the start vertex from the previous, start and end vertices; skipped
        ' for the first segment.
        If i > 0 Then Sheet_Metal.direction(poly1.GetPoint3dAt(i - 1), ptS1, ptE1, Sdir, dir1)
        ' Reads the corner at the end vertex from the start, end and following vertices; skipped
        ' for the last segment.
        If i + 2 < poly1.NumberOfVertices Then Sheet_Metal.direction(ptS1, ptE1, poly1.GetPoint3dAt(i + 2), Edir, Dir)

        ' Gaps between the two polylines at the start vertex and at the end vertex.
        Dim dirab1 = New Line(ptS1, ptS2).Length
        Dim dirab2 = New Line(ptE1, ptE2).Length

        ' Half the supplement of each corner angle; ed belongs to the start corner and sd to the
        ' end corner.
        Dim ed As Double = (180 - Sdir) / 2
        Dim sd As Double = (180 - Edir) / 2

        ' W1 and W2 scale the gap by the cosine of that half angle, giving the distance used at
        ' non-square corners. Example: a gap of 10 at a 120 degree corner gives ed = 30 and W1 ≈
        ' 8.66. A corner angle of 0 gives ed = 90 and W1 near 0.
        Dim W1 As Double = dirab1 * Math.Cos(ed * Math.PI / 180)
        Dim W2 As Double = dirab2 * Math.Cos(sd * Math.PI / 180)

        Dim HR1 As Double
        Dim WR1 As Double
        Dim HR22 As Double
        Dim WR22 As Double

        ' WR1/HR1 split W1 into x and y exactly as WR2/HR2 split thickness. WR22/HR22 split W2 the
        ' other way round: HR22 is the x part and WR22 the y part, which is how they are applied
        ' further down.
        If Quadrant = 1 Or Quadrant = 4 Then
            WR1 = W1 * Math.Cos(Ed1 * Math.PI / 180)
            HR1 = W1 * Math.Sin(Ed1 * Math.PI / 180)
            WR22 = W2 * Math.Sin(Ed1 * Math.PI / 180)
            HR22 = W2 * Math.Cos(Ed1 * Math.PI / 180)
        End If

        If Quadrant = 2 Or Quadrant = 3 Then
            HR1 = W1 * Math.Cos(Ed1 * Math.PI / 180)
            WR1 = W1 * Math.Sin(Ed1 * Math.PI / 180)
            HR22 = W2 * Math.Sin(Ed1 * Math.PI / 180)
            WR22 = W2 * Math.Cos(Ed1 * Math.PI / 180)
        End If

        ' Defaults, so any end not matched below keeps the original poly1 vertex.
        newST = ptS1
        newEN = ptE1

        ' Square corners with RE set: a 右折 end is pushed outward by thickness along the Angle
        ' direction, the start backward and the end forward, while a 左折 end stays on its vertex.
        If RE1 Then
            If Quadrant > 0 Then
                If Sdir = 90 Then
                    If dir1 = "右折" Then
                        ' The signs in each quadrant make the step point against the Angle
                        ' direction; quadrant 1 with thickness 10 and Angle 30 moves the start by
                        ' (-8.66, -5).
                        If Quadrant = 1 Then newST = New Point3d(ptS1.X - WR2, ptS1.Y - HR2, 0) '一
                        If Quadrant = 2 Then newST = New Point3d(ptS1.X + WR2, ptS1.Y - HR2, 0) '二
                        If Quadrant = 3 Then newST = New Point3d(ptS1.X + WR2, ptS1.Y + HR2, 0) '三
                        If Quadrant = 4 Then newST = New Point3d(ptS1.X - WR2, ptS1.Y + HR2, 0) '四
                    End If
                    If dir1 = "左折" Then
                        newST = ptS1
                    End If
                End If
                If Edir = 90 Then
                    If Dir = "右折" Then
                        ' Here the step points along the Angle direction; the same numbers move
                        ' the end by (+8.66, +5).
                        If Quadrant = 1 Then newEN = New Point3d(ptE1.X + WR2, ptE1.Y + HR2, 0) '一
                        If Quadrant = 2 Then newEN = New Point3d(ptE1.X - WR2, ptE1.Y + HR2, 0) '二
                        If Quadrant = 3 Then newEN = New Point3d(ptE1.X - WR2, ptE1.Y - HR2, 0) '三
                        If Quadrant = 4 Then newEN = New Point3d(ptE1.X + WR2, ptE1.Y - HR2, 0) '四
                    End If
                    If Dir = "左折" Then
                        newEN = ptE1
                    End If
                End If
            End If


            ' Axis-aligned angles use thickness directly on one axis, with the same
            ' backward-start, forward-end rule as the quadrant case.
            If Quadrant = 0 Then
                If Sdir = 90 Then
                    If dir1 = "右折" Then
                        If Angle = 0 Then newST = New Point3d(ptS1.X - thickness, ptS1.Y, 0)
                        If Angle = 90 Then newST = New Point3d(ptS1.X, ptS1.Y - thickness, 0)
                        If Angle = 180 Or Angle = -180 Then newST = New Point3d(ptS1.X + thickness, ptS1.Y, 0)
                        If Angle = -90 Then newST = New Point3d(ptS1.X, ptS1.Y + thickness, 0)
                    End If
                    If dir1 = "左折" Then
                        newST = ptS1
                    End If
                End If
                If Edir = 90 Then
                    If Dir = "右折" Then
                        If Angle = 0 Then newEN = New Point3d(ptE1.X + thickness, ptE1.Y, 0)
                        If Angle = 90 Then newEN = New Point3d(ptE1.X, ptE1.Y + thickness, 0)
                        If Angle = 180 Or Angle = -180 Then newEN = New Point3d(ptE1.X - thickness, ptE1.Y, 0)
                        If Angle = -90 Then newEN = New Point3d(ptE1.X, ptE1.Y - thickness, 0)
                    End If
                    If Dir = "左折" Then
                        newEN = ptE1
                    End If
                End If
            End If
        End If

        ' Square corners with RE clear: a 左折 end is pulled inward by thickness, the start forward
        ' along Angle and the end backward, while a 右折 end stays on its vertex.
        If Not RE1 Then
            If Quadrant > 0 Then
                If Sdir = 90 Then
                    If dir1 = "左折" Then
                        If Quadrant = 1 Then newST = New Point3d(ptS1.X + WR2, ptS1.Y + HR2, 0) '一
                        If Quadrant = 2 Then newST = New Point3d(ptS1.X - WR2, ptS1.Y + HR2, 0) '二
                        If Quadrant = 3 Then newST = New Point3d(ptS1.X - WR2, ptS1.Y - HR2, 0) '三
                        If Quadrant = 4 Then newST = New Point3d(ptS1.X + WR2, ptS1.Y - HR2, 0) '四
                    End If
                    If dir1 = "右折" Then
                        newST = ptS1
                    End If
                End If
                If Edir = 90 Then
                    If Dir = "左折" Then
                        If Quadrant = 1 Then newEN = New Point3d(ptE1.X - WR2, ptE1.Y - HR2, 0) '一
                        If Quadrant = 2 Then newEN = New Point3d(ptE1.X + WR2, ptE1.Y - HR2, 0) '二
                        If Quadrant = 3 Then newEN = New Point3d(ptE1.X + WR2, ptE1.Y + HR2, 0) '三
                        If Quadrant = 4 Then newEN = New Point3d(ptE1.X - WR2, ptE1.Y + HR2, 0) '四
                    End If
                    If Dir = "右折" Then
                        newEN = ptE1
                    End If
                End If
            End If

            If Quadrant = 0 Then
                If Sdir = 90 Then
                    If dir1 = "左折" Then
                        If Angle = 0 Then newST = New Point3d(ptS1.X + thickness, ptS1.Y, 0)
                        If Angle = 90 Then newST = New Point3d(ptS1.X, ptS1.Y + thickness, 0)
                        If Angle = 180 Or Angle = -180 Then newST = New Point3d(ptS1.X - thickness, ptS1.Y, 0)
                        If Angle = -90 Then newST = New Point3d(ptS1.X, ptS1.Y - thickness, 0)
                    End If
                    If dir1 = "右折" Then
                        newST = ptS1
                    End If
                End If
                If Edir = 90 Then
                    If Dir = "左折" Then
                        If Angle = 0 Then newEN = New Point3d(ptE1.X - thickness, ptE1.Y, 0)
                        If Angle = 90 Then newEN = New Point3d(ptE1.X, ptE1.Y - thickness, 0)
                        If Angle = 180 Or Angle = -180 Then newEN = New Point3d(ptE1.X + thickness, ptE1.Y, 0)
                        If Angle = -90 Then newEN = New Point3d(ptE1.X, ptE1.Y + thickness, 0)
                    End If
                    If Dir = "右折" Then
                        newEN = ptE1
                    End If
                End If
            End If
        End If

        ' Corners that are not exactly 90 follow the class flags instead of RE. These blocks never
        ' overlap the RE blocks above, because those only act when the angle is exactly 90. If
        ' InRoute and OutRo are both set, the OutRo block runs second and its result wins.
        If Sdir <> 90 Then
            ' With InRoute, a 左折 start moves forward along the Angle direction by W1 and a 右折
            ' start stays on its vertex.
            If InRoute Then
                If Quadrant > 0 Then
                    If dir1 = "右折" Then
                        newST = ptS1
                    End If
                    If dir1 = "左折" Then
                        If Quadrant = 1 Then newST = New Point3d(ptS1.X + WR1, ptS1.Y + HR1, 0) '一
                        If Quadrant = 2 Then newST = New Point3d(ptS1.X - WR1, ptS1.Y + HR1, 0) '二
                        If Quadrant = 3 Then newST = New Point3d(ptS1.X - WR1, ptS1.Y - HR1, 0) '三
                        If Quadrant = 4 Then newST = New Point3d(ptS1.X + WR1, ptS1.Y - HR1, 0) '四
                    End If
                End If

                If Quadrant = 0 Then
                    If dir1 = "右折" Then
                        newST = ptS1
                    End If
                    If dir1 = "左折" Then
                        ' On an axis the start takes ptS2's coordinate along the axis and keeps
                        ' ptS1's coordinate across it; for example, Angle 0 uses ptS2.X with
                        ' ptS1.Y.
                        If Angle = 0 Then newST = New Point3d(ptS2.X, ptS1.Y, 0)
                        If Angle = 90 Then newST = New Point3d(ptS1.X, ptS2.Y, 0)
                        If Angle = 180 Or Angle = -180 Then newST = New Point3d(ptS2.X, ptS1.Y, 0)
                        If Angle = -90 Then newST = New Point3d(ptS1.X, ptS2.Y, 0)
                    End If
                End If
            End If
            ' With OutRo the rule is mirrored: a 右折 start moves backward by W1, or to ptS2's axis
            ' coordinate, and a 左折 start stays put.
            If OutRo Then
                If Quadrant > 0 Then
                    If dir1 = "左折" Then
                        newST = ptS1
                    End If
                    If dir1 = "右折" Then
                        If Quadrant = 1 Then newST = New Point3d(ptS1.X - WR1, ptS1.Y - HR1, 0) '一
                        If Quadrant = 2 Then newST = New Point3d(ptS1.X + WR1, ptS1.Y - HR1, 0) '二
                        If Quadrant = 3 Then newST = New Point3d(ptS1.X + WR1, ptS1.Y + HR1, 0) '三
                        If Quadrant = 4 Then newST = New Point3d(ptS1.X - WR1, ptS1.Y + HR1, 0) '四
                    End If
                End If

                If Quadrant = 0 Then
                    If dir1 = "左折" Then
                        newST = ptS1
                    End If
                    If dir1 = "右折" Then
                        If Angle = 0 Then newST = New Point3d(ptS2.X, ptS1.Y, 0)
                        If Angle = 90 Then newST = New Point3d(ptS1.X, ptS2.Y, 0)
                        If Angle = 180 Or Angle = -180 Then newST = New Point3d(ptS2.X, ptS1.Y, 0)
                        If Angle = -90 Then newST = New Point3d(ptS1.X, ptS2.Y, 0)
                    End If
                End If
            End If
        End If

        ' Same scheme at the end corner using W2: InRoute moves a 左折 end backward, and OutRo moves
        ' a 右折 end forward.
        If Edir <> 90 Then
            If InRoute Then
                If Quadrant > 0 Then
                    If Dir = "右折" Then
                        newEN = ptE1
                    End If
                    If Dir = "左折" Then
                        ' x takes HR22 and y takes WR22 because of how they were split above; in
                        ' quadrant 1 the step is (-W2 cos Ed1, -W2 sin Ed1).
                        If Quadrant = 1 Then newEN = New Point3d(ptE1.X - HR22, ptE1.Y - WR22, 0) '一
                        If Quadrant = 2 Then newEN = New Point3d(ptE1.X + HR22, ptE1.Y - WR22, 0) '二
                        If Quadrant = 3 Then newEN = New Point3d(ptE1.X + HR22, ptE1.Y + WR22, 0) '三
                        If Quadrant = 4 Then newEN = New Point3d(ptE1.X - HR22, ptE1.Y + WR22, 0) '四
                    End If
                End If

                If Quadrant = 0 Then
                    If Dir = "右折" Then
                        newEN = ptE1
                    End If
                    If Dir = "左折" Then
                        If Angle = 0 Then newEN = New Point3d(ptE2.X, ptE1.Y, 0)
                        If Angle = 90 Then newEN = New Point3d(ptE1.X, ptE2.Y, 0)
                        If Angle = 180 Or Angle = -180 Then newEN = New Point3d(ptE2.X, ptE1.Y, 0)
                        If Angle = -90 Then newEN = New Point3d(ptE1.X, ptE2.Y, 0)
                    End If
                End If
            End If
            If OutRo Then
                If Quadrant > 0 Then
                    If Dir = "左折" Then
                        newEN = ptE1
                    End If
                    If Dir = "右折" Then
                        If Quadrant = 1 Then newEN = New Point3d(ptE1.X + HR22, ptE1.Y + WR22, 0) '一
                        If Quadrant = 2 Then newEN = New Point3d(ptE1.X - HR22, ptE1.Y + WR22, 0) '二
                        If Quadrant = 3 Then newEN = New Point3d(ptE1.X - HR22, ptE1.Y - WR22, 0) '三
                        If Quadrant = 4 Then newEN = New Point3d(ptE1.X + HR22, ptE1.Y - WR22, 0) '四
                    End If
                End If

                If Quadrant = 0 Then
                    If Dir = "左折" Then
                        newEN = ptE1
                    End If
                    If Dir = "右折" Then
                        If Angle = 0 Then newEN = New Point3d(ptE2.X, ptE1.Y, 0)
                        If Angle = 90 Then newEN = New Point3d(ptE1.X, ptE2.Y, 0)
                        If Angle = 180 Or Angle = -180 Then newEN = New Point3d(ptE2.X, ptE1.Y, 0)
                        If Angle = -90 Then newEN = New Point3d(ptE1.X, ptE2.Y, 0)
                    End If
                End If
            End If
        End If

        ' This second pass builds the endpoints of at most two short lines, ptcm3–ptcm4 at the
        ' start and ptcm1–ptcm2 at the end. Each is added only when its flag is set.
        Dim ptcm1 As Point3d = New Point3d(0, 0, 0)
        Dim ptcm2 As Point3d = New Point3d(0, 0, 0)
        Dim ptcm3 As Point3d = New Point3d(0, 0, 0)
        Dim ptcm4 As Point3d = New Point3d(0, 0, 0)
        Dim iscm1 As Boolean = False, iscm2 As Boolean = False

        ' At a square end corner with RE set, a 右折 end joins the original vertex to the pushed-out
        ' newEN. A 左折 end starts at poly2's end vertex and runs thickness along the Angle
        ' direction.
        If RE1 Then
            If Quadrant > 0 Then
                If Edir = 90 Then
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        If Quadrant = 1 Then ptcm2 = New Point3d(ptE2.X + WR2, ptE2.Y + HR2, 0) '一
                        If Quadrant = 2 Then ptcm2 = New Point3d(ptE2.X - WR2, ptE2.Y + HR2, 0) '二
                        If Quadrant = 3 Then ptcm2 = New Point3d(ptE2.X - WR2, ptE2.Y - HR2, 0) '三
                        If Quadrant = 4 Then ptcm2 = New Point3d(ptE2.X + WR2, ptE2.Y - HR2, 0) '四
                        iscm2 = True
                    End If
                End If
            End If

            If Quadrant = 0 Then
                If Edir = 90 Then
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        If Angle = 0 Then ptcm2 = New Point3d(ptE2.X + thickness, ptE2.Y, 0)
                        If Angle = 90 Then ptcm2 = New Point3d(ptE2.X, ptE2.Y + thickness, 0)
                        If Angle = 180 Or Angle = -180 Then ptcm2 = New Point3d(ptE2.X - thickness, ptE2.Y, 0)
                        If Angle = -90 Then ptcm2 = New Point3d(ptE2.X, ptE2.Y - thickness, 0)
                        iscm2 = True
                    End If
                End If
            End If
        End If

        ' With RE clear the roles swap: a 左折 end joins poly2's end vertex to the pulled-in newEN,
        ' and a 右折 end runs from the original vertex a length thickness perpendicular to Angle.
        If Not RE1 Then
            If Quadrant > 0 Then
                If Edir = 90 Then
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        ' (-HR2, +WR2) in quadrant 1 is the Angle direction turned 90 degrees
                        ' anticlockwise. The other quadrants and the axis cases below keep that
                        ' same rotation with their own signs; Angle 0, for example, gives +Y.
                        If Quadrant = 1 Then ptcm2 = New Point3d(ptE1.X - HR2, ptE1.Y + WR2, 0) '一
                        If Quadrant = 2 Then ptcm2 = New Point3d(ptE1.X - HR2, ptE1.Y - WR2, 0) '二
                        If Quadrant = 3 Then ptcm2 = New Point3d(ptE1.X + HR2, ptE1.Y - WR2, 0) '三
                        If Quadrant = 4 Then ptcm2 = New Point3d(ptE1.X + HR2, ptE1.Y + WR2, 0) '四
                        iscm2 = True
                    End If
                End If
            End If

            If Quadrant = 0 Then
                If Edir = 90 Then
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        If Angle = 0 Then ptcm2 = New Point3d(ptE1.X, ptE1.Y + thickness, 0)
                        If Angle = 90 Then ptcm2 = New Point3d(ptE1.X - thickness, ptE1.Y, 0)
                        If Angle = 180 Or Angle = -180 Then ptcm2 = New Point3d(ptE1.X, ptE1.Y - thickness, 0)
                        If Angle = -90 Then ptcm2 = New Point3d(ptE1.X + thickness, ptE1.Y, 0)
                        iscm2 = True
                    End If
                End If
            End If
        End If


        ' Start-side line, built only for a non-square start corner with InRoute; OutRo adds no
        ' start line.
        If Sdir <> 90 Then
            If InRoute Then
                If Quadrant > 0 Then
                    If dir1 = "右折" Then
                        ptcm3 = ptS1
                        ' WR2 and HR2 are recomputed with quadrants grouped 1/3 and 2/4, so that
                        ' the offsets below form a thickness-long step turned 90 degrees
                        ' anticlockwise from the Angle direction in every quadrant. The earlier
                        ' values are not read after this point.
                        If Quadrant = 1 Or Quadrant = 3 Then
                            HR2 = thickness * Math.Sin(Ed1 * Math.PI / 180)
                            WR2 = thickness * Math.Cos(Ed1 * Math.PI / 180)
                        End If
                        If Quadrant = 2 Or Quadrant = 4 Then
                            WR2 = thickness * Math.Sin(Ed1 * Math.PI / 180)
                            HR2 = thickness * Math.Cos(Ed1 * Math.PI / 180)
                        End If
                        If Quadrant = 1 Then ptcm4 = New Point3d(ptS1.X - HR2, ptS1.Y + WR2, 0) '一
                        If Quadrant = 2 Then ptcm4 = New Point3d(ptS1.X - HR2, ptS1.Y - WR2, 0) '二
                        If Quadrant = 3 Then ptcm4 = New Point3d(ptS1.X + WR2, ptS1.Y - HR2, 0) '三
                        If Quadrant = 4 Then ptcm4 = New Point3d(ptS1.X + WR2, ptS1.Y + HR2, 0) '四
                        iscm1 = True
                    End If
                    ' A 左折 start joins poly2's start vertex to the already moved newST.
                    If dir1 = "左折" Then
                        ptcm3 = ptS2
                        ptcm4 = newST
                        iscm1 = True
                    End If
                End If

                If Quadrant = 0 Then
                    If dir1 = "右折" Then
                        ptcm3 = ptS1
                        If Angle = 0 Then ptcm4 = New Point3d(ptS1.X, ptS1.Y + thickness, 0)
                        If Angle = 90 Then ptcm4 = New Point3d(ptS1.X - thickness, ptS1.Y, 0)
                        If Angle = 180 Or Angle = -180 Then ptcm4 = New Point3d(ptS1.X, ptS1.Y - thickness, 0)
                        If Angle = -90 Then ptcm4 = New Point3d(ptS1.X + thickness, ptS1.Y, 0)
                        iscm1 = True
                    End If
                    If dir1 = "左折" Then
                        ptcm3 = ptS2
                        ptcm4 = newST
                        iscm1 = True
                    End If
                End If

                ' At most one line is added here.
                If iscm1 Then LineList.Add(New Line(ptcm3, ptcm4))
            End If
        End If

        If Edir <> 90 Then
            If InRoute Then
                If Quadrant > 0 Then
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        ' HR22 and WR22 are recomputed from thickness with the complement of Ed1,
                        ' again giving a thickness-long step turned 90 degrees anticlockwise from
                        ' the Angle direction. For example, quadrant 1 with Angle 30 and thickness
                        ' 10 gives ptE1 + (-5, 8.66).
                        If Quadrant = 2 Or Quadrant = 4 Then
                            HR22 = thickness * Math.Sin((90 - Ed1) * Math.PI / 180)
                            WR22 = thickness * Math.Cos((90 - Ed1) * Math.PI / 180)
                        End If
                        If Quadrant = 1 Or Quadrant = 3 Then
                            WR22 = thickness * Math.Sin((90 - Ed1) * Math.PI / 180)
                            HR22 = thickness * Math.Cos((90 - Ed1) * Math.PI / 180)
                        End If
                        If Quadrant = 1 Then ptcm2 = New Point3d(ptE1.X - HR22, ptE1.Y + WR22, 0) '一
                        If Quadrant = 2 Then ptcm2 = New Point3d(ptE1.X - HR22, ptE1.Y - WR22, 0) '二
                        If Quadrant = 3 Then ptcm2 = New Point3d(ptE1.X + WR22, ptE1.Y - HR22, 0) '三
                        If Quadrant = 4 Then ptcm2 = New Point3d(ptE1.X + WR22, ptE1.Y + HR22, 0) '四
                        iscm2 = True
                    End If
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                End If

                If Quadrant = 0 Then
                    If Dir = "右折" Then
                        ptcm1 = ptE1
                        If Angle = 0 Then ptcm2 = New Point3d(ptE1.X, ptE1.Y + thickness, 0)
                        If Angle = 90 Then ptcm2 = New Point3d(ptE1.X - thickness, ptE1.Y, 0)
                        If Angle = 180 Or Angle = -180 Then ptcm2 = New Point3d(ptE1.X, ptE1.Y - thickness, 0)
                        If Angle = -90 Then ptcm2 = New Point3d(ptE1.X + thickness, ptE1.Y, 0)
                        iscm2 = True
                    End If
                    If Dir = "左折" Then
                        ptcm1 = ptE2
                        ptcm2 = newEN
                        iscm2 = True
                    End If
                End If
            End If
            ' With OutRo at a non-square end corner, the end line joins the end vertices of the
            ' two polylines whatever the turn label. Even the last segment, labelled 无, therefore
            ' gets one, and it replaces any end line InRoute set.
            If OutRo Then
                ptcm1 = ptE1
                ptcm2 = ptE2
                iscm2 = True
            End If
        End If

        ' LineList gains zero, one or two lines per call; the segment points themselves come back
        ' only through newST and newEN.
        If iscm2 Then LineList.Add(New Line(ptcm1, ptcm2))
        ' RE is flipped on every call, including calls where no square corner used it.
        If RE1 Then RE = False
        If Not RE1 Then RE = True
    End Function

End Class
