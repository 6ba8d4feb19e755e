' Works out adjusted start and end points for one segment of a piston-pipe polyline and appends
' short connecting lines to LineList. The piston-pipe polyline is paired vertex by vertex with an
' inner-pipe polyline. The segment's Angle is first sorted into a quadrant. Sheet_Metal.direction
' then classifies the corner at each end and, when a corner is 90, CheckRouteEnds is consulted.
' Each end is then moved along the segment, either by thickness or by a distance projected from
' the gap to the inner pipe, with InRoute and OutRo choosing which turn side gets extended. RE
' carries state between calls: it enters holding the previous segment's end flag and leaves
' holding this segment's, so the calls for segments i and i + 1 share it.
Imports Inventor
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class route_open

    ''' <summary>
    ''' newST and newEN receive the adjusted segment ends, and LineList receives up to two connector
    ''' lines. Preconditions: i + 1 must be a valid vertex index in both poly1 and poly2, and Angle
    ''' is expected in degrees within -180 to 180. If RemoveR is set, LineList must be non-empty,
    ''' because the last entry is read by index.
    ''' </summary>
    Public Function GETnewSTEN1(poly1 As Polyline, poly2 As Polyline, ByRef newST As Autodesk.AutoCAD.Geometry.Point3d, ByRef newEN As Autodesk.AutoCAD.Geometry.Point3d, i As Integer,
                            Angle As Double, ByRef RE As Boolean,
                           thickness As Double,
LineList As List(Of Line), CMline As List(Of Line))

        'ピストン管の起点終点座標
        Dim ST As Point3d = poly1.GetPoint3dAt(i)
        ' Segment i of the piston pipe runs from vertex i to vertex i + 1.
        Dim EN As Point3d = poly1.GetPoint3dAt(i + 1)

        'ピストン管の起点終点座標（内径管）
        Dim Uchikei_ST As Point3d = poly2.GetPoint3dAt(i)
        ' The same indices are read from poly2, so both polylines must list corresponding vertices
        ' in the same order.
        Dim Uchikei_EN As Point3d = poly2.GetPoint3dAt(i + 1)

        ' R1 and R2 stay 0 when there is no neighbouring vertex on that side, so an open end never
        ' takes the 90-degree branches below.
        Dim R1 As Double = 0.0
        Dim R2 As Double = 0.0

        ' SL and EL stay "無" unless Sheet_Metal.direction writes "右折" or "左折" into them; with "無"
        ' none of the turn branches fire, and that end keeps its default.
        Dim SL As String = "無"
        Dim EL As String = "無"
        ' reC and reC2 remain False unless CheckRouteEnds changes them, and it is only called when
        ' a 90-degree corner exists.
        Dim reC As Boolean = False
        Dim reC2 As Boolean = False

        ' roCO is the angle used in the sin and cos offsets below, and no is the quadrant. An
        ' Angle of exactly 0, 90, -90, 180 or -180 matches none of the open ranges, so no stays 0
        ' and the axis-aligned branches handle it. An Angle outside -180 to 180 also leaves no at
        ' 0 but matches no axis case either, so newST and newEN stay at ST and EN.
        Dim roCO As Double
        Dim no As Integer = 0

        ' For example, Angle -120 gives roCO = |-120 + 90| = 30 and no = 3.
        If Angle < -90 And Angle > -180 Then
            roCO = Math.Abs(Angle + 90)
            no = 3
        End If

        ' For example, Angle 120 gives roCO = 30 and no = 2.
        If Angle > 90 And Angle < 180 Then
            roCO = Angle - 90
            no = 2
        End If

        ' For example, Angle 30 gives roCO = 30 and no = 1, while Angle -30 (below) gives roCO =
        ' 30 and no = 4.
        If Angle < 90 And Angle > 0 Then
            roCO = Math.Abs(Angle)
            no = 1
        End If

        If Angle > -90 And Angle < 0 Then
            roCO = Math.Abs(Angle)
            no = 4
        End If

        '起点終点から45度の座標を求める
        Dim hen As Double
        ' Combined with the signs chosen in each branch, (hen, daen) gives the X and Y components
        ' of a step of length thickness along the segment. For example, thickness 10 and Angle 30
        ' give hen = 8.66 and daen = 5.
        Dim daen As Double

        If no = 1 Or no = 4 Then
            daen = thickness * Math.Sin(roCO * Math.PI / 180)
            hen = thickness * Math.Cos(roCO * Math.PI / 180)
        End If

        ' Quadrants 2 and 3 swap sin and cos because their roCO is measured from the 90-degree
        ' axis. For example, Angle 120 with thickness 10 gives hen = 5 and daen = 8.66, matching
        ' the direction (-0.5, 0.866) once the signs are applied.
        If no = 2 Or no = 3 Then
            hen = thickness * Math.Sin(roCO * Math.PI / 180)
            daen = thickness * Math.Cos(roCO * Math.PI / 180)
        End If

        ' The start corner needs the previous vertex, so the first segment (i = 0) leaves R1 at 0
        ' and SL at "無".
        If i > 0 Then
            Sheet_Metal.direction(poly1.GetPoint3dAt(i - 1), ST, EN, R1, SL)
        End If

        ' The end corner needs vertex i + 2, so the last segment leaves R2 at 0 and EL at "無".
        If i + 2 < poly1.NumberOfVertices Then
            Sheet_Metal.direction(ST, EN, poly1.GetPoint3dAt(i + 2), R2, EL)
        End If

        'Eラインからのルート
        If R1 = 90 Or R2 = 90 Then
            ' CheckRouteEnds is consulted for both ends together, even when only one corner is 90.
            CheckRouteEnds(ST, EN, Uchikei_ST, Uchikei_EN, CMline, SL, EL, reC, reC2)
        End If
        ' RemoveR needs this segment's start flag and the incoming RE (the previous call's reC2)
        ' to both be set.
        Dim RemoveR As Boolean = False
        If reC = True And RE = True Then
            RemoveR = True
        End If


        'ピストン管と内径管の長さを出す
        Dim Llength As Line
        Dim Nlength As Line
        ' L1 and L2 are the gaps between matching vertices of the piston pipe and the inner pipe.
        Llength = New Line(ST, Uchikei_ST)
        Nlength = New Line(EN, Uchikei_EN)

        Dim L1 As Double = Llength.Length
        Dim L2 As Double = Nlength.Length

        ' R3 is half the supplement of the corner angle. For example, R1 = 60 gives R3 = 60, and
        ' R1 = 0 gives R3 = 90.
        Dim R3 As Double = (180 - R1) / 2
        Dim R4 As Double = (180 - R2) / 2

        ' With L1 = 10 and R1 = 60, L5 = 10 * cos 60 = 5. With R1 = 0, cos 90 makes L5 practically
        ' 0, so the projected extension vanishes.
        Dim L5 As Double = L1 * Math.Cos(R3 * Math.PI / 180)
        Dim L6 As Double = L2 * Math.Cos(R4 * Math.PI / 180)

        Dim hen_L1 As Double
        Dim daen_L1 As Double
        Dim hen_L2 As Double
        Dim daen_L2 As Double

        ' Here the sin/cos grouping is opposite to that of hen and daen, and the values are later
        ' used as (daen_L1, hen_L1). The resulting step is still L5 along the segment direction.
        If no = 2 Or no = 3 Then
            daen_L1 = L5 * Math.Sin(roCO * Math.PI / 180)
            hen_L1 = L5 * Math.Cos(roCO * Math.PI / 180)
            daen_L2 = L6 * Math.Sin(roCO * Math.PI / 180)
            hen_L2 = L6 * Math.Cos(roCO * Math.PI / 180)
        End If

        If no = 1 Or no = 4 Then
            hen_L1 = L5 * Math.Sin(roCO * Math.PI / 180)
            daen_L1 = L5 * Math.Cos(roCO * Math.PI / 180)
            hen_L2 = L6 * Math.Sin(roCO * Math.PI / 180)
            daen_L2 = L6 * Math.Cos(roCO * Math.PI / 180)
        End If

        ' Both ends default to the unmoved vertices, and each branch below may overwrite them.
        ' Every computed point is built with Z = 0.
        newST = ST
        newEN = EN

        ' When the start corner is 90 and reC is set, a "右折" start moves back by thickness against
        ' the direction of travel. For example, ST = (100, 100), thickness 10 and Angle 30 give
        ' newST = (91.34, 95).
        If no > 0 Then
            If R1 = 90 And reC = True Then
                If SL = "右折" Then
                    If no = 1 Then
                        newST = New Point3d(ST.X - hen, ST.Y - daen, 0)
                    End If
                    If no = 2 Then
                        newST = New Point3d(ST.X + hen, ST.Y - daen, 0)
                    End If

                    If no = 3 Then
                        newST = New Point3d(ST.X + hen, ST.Y + daen, 0)
                    End If
                    If no = 4 Then
                        newST = New Point3d(ST.X - hen, ST.Y + daen, 0)
                    End If
                End If
                ' A "左折" start under reC keeps ST.
                If SL = "左折" Then
                    newST = ST
                End If
            End If
            ' A "右折" end under reC2 moves forward by thickness along the travel direction, which
            ' lengthens the segment past EN.
            If R2 = 90 And reC2 = True Then
                If EL = "右折" Then
                    If no = 1 Then
                        newEN = New Point3d(EN.X + hen, EN.Y + daen, 0)
                    End If
                    If no = 2 Then
                        newEN = New Point3d(EN.X - hen, EN.Y + daen, 0)
                    End If
                    If no = 3 Then
                        newEN = New Point3d(EN.X - hen, EN.Y - daen, 0)
                    End If
                    If no = 4 Then
                        newEN = New Point3d(EN.X + hen, EN.Y - daen, 0)
                    End If
                End If
                If EL = "左折" Then
                    newEN = EN
                End If
            End If
        End If

        ' For axis-aligned segments the step is a plain ±thickness on X or Y. For example, Angle
        ' 90 with a "右折" start gives newST = (ST.X, ST.Y - thickness).
        If no = 0 Then
            If R1 = 90 And reC = True Then
                If SL = "右折" Then
                    If Angle = 0 Then
                        newST = New Point3d(ST.X - thickness, ST.Y, 0)
                    End If
                    If Angle = 90 Then
                        newST = New Point3d(ST.X, ST.Y - thickness, 0)
                    End If

                    If Angle = 180 Or Angle = -180 Then
                        newST = New Point3d(ST.X + thickness, ST.Y, 0)
                    End If
                    If Angle = -90 Then
                        newST = New Point3d(ST.X, ST.Y + thickness, 0)
                    End If
                End If
                If SL = "左折" Then
                    newST = ST
                End If
            End If
            If R2 = 90 And reC2 = True Then
                If EL = "右折" Then
                    If Angle = 0 Then
                        newEN = New Point3d(EN.X + thickness, EN.Y, 0)
                    End If
                    If Angle = 90 Then
                        newEN = New Point3d(EN.X, EN.Y + thickness, 0)
                    End If
                    If Angle = 180 Or Angle = -180 Then
                        newEN = New Point3d(EN.X - thickness, EN.Y, 0)
                    End If
                    If Angle = -90 Then
                        newEN = New Point3d(EN.X, EN.Y - thickness, 0)
                    End If
                End If
                If EL = "左折" Then
                    newEN = EN
                End If
            End If
        End If
        ' When the 90-degree start corner has reC False, the turn sides are mirrored: a "左折" start
        ' moves forward by thickness into the segment, and a "右折" start keeps ST.
        If no > 0 Then
            If R1 = 90 And reC = False Then

                If SL = "左折" Then
                    If no = 1 Then
                        newST = New Point3d(ST.X + hen, ST.Y + daen, 0)
                    End If

                    If no = 2 Then
                        newST = New Point3d(ST.X - hen, ST.Y + daen, 0)
                    End If

                    If no = 3 Then
                        newST = New Point3d(ST.X - hen, ST.Y - daen, 0)
                    End If

                    If no = 4 Then
                        newST = New Point3d(ST.X + hen, ST.Y - daen, 0)

                    End If

                End If

                If SL = "右折" Then
                    newST = ST
                End If

            End If
            ' A "左折" end with reC2 False pulls EN back by thickness. For example, EN = (200, 150),
            ' thickness 10 and Angle 30 give newEN = (191.34, 145).
            If R2 = 90 And reC2 = False Then

                If EL = "左折" Then
                    If no = 1 Then
                        newEN = New Point3d(EN.X - hen, EN.Y - daen, 0)
                    End If
                    If no = 2 Then
                        newEN = New Point3d(EN.X + hen, EN.Y - daen, 0)
                    End If
                    If no = 3 Then
                        newEN = New Point3d(EN.X + hen, EN.Y + daen, 0)
                    End If
                    If no = 4 Then
                        newEN = New Point3d(EN.X - hen, EN.Y + daen, 0)
                    End If
                End If
                If EL = "右折" Then
                    newEN = EN
                End If

            End If
        End If

        ' This is the axis-aligned counterpart of the branch above; for example, Angle 0 with a
        ' "左折" start gives newST = (ST.X + thickness, ST.Y).
        If no = 0 Then

            If R1 = 90 And reC = False Then

                If SL = "左折" Then
                    If Angle = 0 Then
                        newST = New Point3d(ST.X + thickness, ST.Y, 0)
                    End If
                    If Angle = 90 Then
                        newST = New Point3d(ST.X, ST.Y + thickness, 0)
                    End If
                    If Angle = 180 Or Angle = -180 Then
                        newST = New Point3d(ST.X - thickness, ST.Y, 0)
                    End If
                    If Angle = -90 Then
                        newST = New Point3d(ST.X, ST.Y - thickness, 0)
                    End If
                End If
                If SL = "右折" Then
                    newST = ST
                End If

            End If
            If R2 = 90 And reC2 = False Then

                If EL = "左折" Then
                    If Angle = 0 Then
                        newEN = New Point3d(EN.X - thickness, EN.Y, 0)
                    End If
                    If Angle = 90 Then
                        newEN = New Point3d(EN.X, EN.Y - thickness, 0)
                    End If
                    If Angle = 180 Or Angle = -180 Then
                        newEN = New Point3d(EN.X + thickness, EN.Y, 0)
                    End If
                    If Angle = -90 Then
                        newEN = New Point3d(EN.X, EN.Y + thickness, 0)
                    End If
                End If
                If EL = "右折" Then
                    newEN = EN
                End If

            End If
        End If

        'ピストンと内径管間の延長は下記の条件しか使わない

        If R1 <> 90 Then
            ' These start-side rules apply only when the start corner is not 90, including a first
            ' segment with SL "無", where nothing changes. If both InRoute and OutRo are set, the
            ' OutRo block runs second and its assignments win.
            If InRoute = True Then
                '内径管の延長
                If no > 0 Then
                    If SL = "右折" Then
                        newST = ST
                    End If
                    If SL = "左折" Then
                        If no = 1 Then
                            ' "左折" moves the start forward by L5. For example, ST = (100, 100), L5
                            ' = 5 and Angle 30 give newST = (104.33, 102.5).
                            newST = New Point3d(ST.X + daen_L1, ST.Y + hen_L1, 0)
                        End If
                        If no = 2 Then
                            newST = New Point3d(ST.X - daen_L1, ST.Y + hen_L1, 0)
                        End If
                        If no = 3 Then
                            newST = New Point3d(ST.X - daen_L1, ST.Y - hen_L1, 0)
                        End If
                        If no = 4 Then
                            newST = New Point3d(ST.X + daen_L1, ST.Y - hen_L1, 0)
                        End If
                    End If
                End If

                If no = 0 Then
                    If SL = "右折" Then
                        newST = ST
                    End If
                    If SL = "左折" Then
                        If Angle = 0 Then
                            ' On axis-aligned segments the start is not moved by L5; instead it is
                            ' snapped to the inner pipe's start coordinate along the direction of
                            ' travel.
                            newST = New Point3d(Uchikei_ST.X, ST.Y, 0)
                        End If
                        If Angle = 90 Then
                            newST = New Point3d(ST.X, Uchikei_ST.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            newST = New Point3d(Uchikei_ST.X, ST.Y, 0)
                        End If
                        If Angle = -90 Then
                            newST = New Point3d(ST.X, Uchikei_ST.Y, 0)
                        End If
                    End If
                End If
            End If

            ' OutRo mirrors InRoute: a "右折" start moves back by L5, and a "左折" start keeps ST.
            If OutRo = True Then
                If no > 0 Then
                    If SL = "左折" Then
                        newST = ST
                    End If
                    If SL = "右折" Then
                        If no = 1 Then
                            newST = New Point3d(ST.X - daen_L1, ST.Y - hen_L1, 0)
                        End If
                        If no = 2 Then
                            newST = New Point3d(ST.X + daen_L1, ST.Y - hen_L1, 0)
                        End If
                        If no = 3 Then
                            newST = New Point3d(ST.X + daen_L1, ST.Y + hen_L1, 0)
                        End If
                        If no = 4 Then
                            newST = New Point3d(ST.X - daen_L1, ST.Y + hen_L1, 0)
                        End If
                    End If
                End If

                If no = 0 Then
                    If SL = "左折" Then
                        newST = ST
                    End If
                    If SL = "右折" Then
                        If Angle = 0 Then
                            newST = New Point3d(Uchikei_ST.X, ST.Y, 0)
                        End If
                        If Angle = 90 Then
                            newST = New Point3d(ST.X, Uchikei_ST.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            newST = New Point3d(Uchikei_ST.X, ST.Y, 0)
                        End If
                        If Angle = -90 Then
                            newST = New Point3d(ST.X, Uchikei_ST.Y, 0)
                        End If
                    End If
                End If
            End If
        End If

        '内径管の延長

        If R2 <> 90 Then

            ' End-side rules for a non-90 end corner. InRoute pulls a "左折" end back by L6 along
            ' the segment, and OutRo pushes a "右折" end forward by L6.
            If InRoute = True Then
                If no > 0 Then
                    If EL = "右折" Then
                        newEN = EN
                    End If
                    If EL = "左折" Then
                        If no = 1 Then
                            newEN = New Point3d(EN.X - daen_L2, EN.Y - hen_L2, 0)
                        End If
                        If no = 2 Then
                            newEN = New Point3d(EN.X + daen_L2, EN.Y - hen_L2, 0)
                        End If
                        If no = 3 Then
                            newEN = New Point3d(EN.X + daen_L2, EN.Y + hen_L2, 0)
                        End If
                        If no = 4 Then
                            newEN = New Point3d(EN.X - daen_L2, EN.Y + hen_L2, 0)
                        End If
                    End If
                End If

                If no = 0 Then
                    If EL = "右折" Then
                        newEN = EN
                    End If
                    If EL = "左折" Then
                        If Angle = 0 Then
                            ' Nlength.EndPoint is Uchikei_EN, so the end is snapped to the inner
                            ' pipe's end coordinate along the direction of travel.
                            newEN = New Point3d(Nlength.EndPoint.X, EN.Y, 0)
                        End If
                        If Angle = 90 Then
                            newEN = New Point3d(EN.X, Nlength.EndPoint.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            newEN = New Point3d(Nlength.EndPoint.X, EN.Y, 0)
                        End If
                        If Angle = -90 Then
                            newEN = New Point3d(EN.X, Nlength.EndPoint.Y, 0)
                        End If
                    End If
                End If
            End If

            ' If InRoute also ran, these assignments replace its newEN.
            If OutRo = True Then
                If no > 0 Then
                    If EL = "左折" Then
                        newEN = EN
                    End If
                    If EL = "右折" Then
                        If no = 1 Then
                            newEN = New Point3d(EN.X + daen_L2, EN.Y + hen_L2, 0)
                        End If
                        If no = 2 Then
                            newEN = New Point3d(EN.X - daen_L2, EN.Y + hen_L2, 0)
                        End If
                        If no = 3 Then
                            newEN = New Point3d(EN.X - daen_L2, EN.Y - hen_L2, 0)
                        End If
                        If no = 4 Then
                            newEN = New Point3d(EN.X + daen_L2, EN.Y - hen_L2, 0)
                        End If
                    End If
                End If

                If no = 0 Then
                    If EL = "左折" Then
                        newEN = EN
                    End If
                    If EL = "右折" Then
                        If Angle = 0 Then
                            newEN = New Point3d(Nlength.EndPoint.X, EN.Y, 0)
                        End If
                        If Angle = 90 Then
                            newEN = New Point3d(EN.X, Nlength.EndPoint.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            newEN = New Point3d(Nlength.EndPoint.X, EN.Y, 0)
                        End If
                        If Angle = -90 Then
                            newEN = New Point3d(EN.X, Nlength.EndPoint.Y, 0)
                        End If
                    End If
                End If
            End If
        End If

        'ピストン管と内径管をつなぐライン作成

        Dim NewST1 As Point3d = New Point3d(0, 0, 0)
        ' NewST1 and NewEN1 describe the end-side connector, and NewST2 and NewEN2 the start-side
        ' connector. A connector is added only when its flag (drawline2 or drawline) is set, so
        ' the origin defaults are never drawn.
        Dim NewEN1 As Point3d = New Point3d(0, 0, 0)

        Dim NewST2 As Point3d = New Point3d(0, 0, 0)
        Dim NewEN2 As Point3d = New Point3d(0, 0, 0)

        Dim drawline As Boolean = False
        Dim drawline2 As Boolean = False

        ' For a 90-degree end with reC2 set, a "右折" end joins EN to its extension. A "左折" end
        ' draws a thickness-long stub from Uchikei_EN along the travel direction instead.
        If no > 0 Then
            If R2 = 90 And reC2 = True Then
                If EL = "右折" Then
                    NewST1 = EN
                    NewEN1 = newEN
                    drawline2 = True
                End If
                If EL = "左折" Then
                    NewST1 = Uchikei_EN
                    If no = 1 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + hen, Uchikei_EN.Y + daen, 0)
                    End If
                    If no = 2 Then
                        NewEN1 = New Point3d(Uchikei_EN.X - hen, Uchikei_EN.Y + daen, 0)
                    End If
                    If no = 3 Then
                        NewEN1 = New Point3d(Uchikei_EN.X - hen, Uchikei_EN.Y - daen, 0)
                    End If
                    If no = 4 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + hen, Uchikei_EN.Y - daen, 0)
                    End If
                    drawline2 = True
                End If
            End If
        End If

        If no = 0 Then
            If R2 = 90 And reC2 = True Then
                If EL = "右折" Then
                    NewST1 = EN
                    NewEN1 = newEN
                    drawline2 = True
                End If
                If EL = "左折" Then
                    NewST1 = Uchikei_EN
                    If Angle = 0 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + thickness, Uchikei_EN.Y, 0)
                    End If
                    If Angle = 90 Then
                        NewEN1 = New Point3d(Uchikei_EN.X, Uchikei_EN.Y + thickness, 0)
                    End If
                    If Angle = 180 Or Angle = -180 Then
                        NewEN1 = New Point3d(Uchikei_EN.X - thickness, Uchikei_EN.Y, 0)
                    End If
                    If Angle = -90 Then
                        NewEN1 = New Point3d(Uchikei_EN.X, Uchikei_EN.Y - thickness, 0)
                    End If
                    drawline2 = True
                End If
            End If
        End If


        If no > 0 Then
            ' For a 90-degree end with reC2 False, a "左折" end joins EN to the pulled-back newEN. A
            ' "右折" end draws a stub from Uchikei_EN perpendicular to the segment.
            If R2 = 90 And reC2 = False Then
                If EL = "左折" Then
                    NewST1 = EN
                    NewEN1 = newEN
                    drawline2 = True

                End If
                If EL = "右折" Then
                    NewST1 = Uchikei_EN
                    If no = 1 Then
                        ' The stub points to the left of travel. For example, thickness 10 and
                        ' Angle 30 give (-5, 8.66) from Uchikei_EN, which is a step of 10 at 120
                        ' degrees.
                        NewEN1 = New Point3d(Uchikei_EN.X - daen, Uchikei_EN.Y + hen, 0)
                    End If
                    If no = 2 Then
                        NewEN1 = New Point3d(Uchikei_EN.X - daen, Uchikei_EN.Y - hen, 0)
                    End If
                    If no = 3 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + daen, Uchikei_EN.Y - hen, 0)
                    End If
                    If no = 4 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + daen, Uchikei_EN.Y + hen, 0)

                    End If
                    drawline2 = True
                End If
            End If
        End If

        If no = 0 Then
            If R2 = 90 And reC2 = False Then
                If EL = "左折" Then
                    NewST1 = EN
                    NewEN1 = newEN
                    drawline2 = True

                End If
                If EL = "右折" Then
                    NewST1 = Uchikei_EN
                    If Angle = 0 Then
                        ' For axis-aligned segments the left perpendicular is a plain ±thickness;
                        ' Angle 0 steps +Y, and Angle 90 steps -X.
                        NewEN1 = New Point3d(Uchikei_EN.X, Uchikei_EN.Y + thickness, 0)
                    End If
                    If Angle = 90 Then
                        NewEN1 = New Point3d(Uchikei_EN.X - thickness, Uchikei_EN.Y, 0)
                    End If
                    If Angle = 180 Or Angle = -180 Then
                        NewEN1 = New Point3d(Uchikei_EN.X, Uchikei_EN.Y - thickness, 0)
                    End If
                    If Angle = -90 Then
                        NewEN1 = New Point3d(Uchikei_EN.X + thickness, Uchikei_EN.Y, 0)
                    End If
                    drawline2 = True
                End If
            End If
        End If

        ' hen_in and daen_in are recomputed separately for the start and end connectors.
        Dim hen_in As Double
        Dim daen_in As Double

        ' The start connector is only built here, for a non-90 start corner under InRoute. OutRo
        ' never sets drawline.
        If R1 <> 90 Then

            If InRoute = True Then
                If no > 0 Then
                    If SL = "右折" Then
                        NewST2 = Uchikei_ST
                        ' The quadrant grouping here is 1/4 against 2/3, as with hen and daen. For
                        ' example, thickness 10 and Angle 30 give NewEN2 = Uchikei_ST + (-5,
                        ' 8.66), a step of 10 at 120 degrees.
                        If no = 1 Or no = 4 Then
                            daen_in = thickness * Math.Sin(roCO * Math.PI / 180)
                            hen_in = thickness * Math.Cos(roCO * Math.PI / 180)
                        End If
                        If no = 2 Or no = 3 Then
                            hen_in = thickness * Math.Sin(roCO * Math.PI / 180)
                            daen_in = thickness * Math.Cos(roCO * Math.PI / 180)
                        End If
                        If no = 1 Then
                            NewEN2 = New Point3d(Uchikei_ST.X - daen_in, Uchikei_ST.Y + hen_in, 0)
                        End If
                        If no = 2 Then
                            NewEN2 = New Point3d(Uchikei_ST.X - daen_in, Uchikei_ST.Y - hen_in, 0)
                        End If
                        If no = 3 Then
                            NewEN2 = New Point3d(Uchikei_ST.X + daen_in, Uchikei_ST.Y - hen_in, 0)
                        End If
                        If no = 4 Then
                            NewEN2 = New Point3d(Uchikei_ST.X + daen_in, Uchikei_ST.Y + hen_in, 0)
                        End If
                        drawline = True
                    End If
                    If SL = "左折" Then
                        ' A "左折" start links the original vertex to the forward-moved newST,
                        ' covering the gap left by the extension.
                        NewST2 = ST
                        NewEN2 = newST
                        drawline = True
                    End If
                End If

                If no = 0 Then
                    If SL = "右折" Then
                        NewST2 = Uchikei_ST
                        If Angle = 0 Then
                            NewEN2 = New Point3d(Uchikei_ST.X, Uchikei_ST.Y + thickness, 0)
                        End If
                        If Angle = 90 Then
                            NewEN2 = New Point3d(Uchikei_ST.X - thickness, Uchikei_ST.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            NewEN2 = New Point3d(Uchikei_ST.X, Uchikei_ST.Y - thickness, 0)
                        End If
                        If Angle = -90 Then
                            NewEN2 = New Point3d(Uchikei_ST.X + thickness, Uchikei_ST.Y, 0)
                        End If
                        drawline = True
                    End If
                    If SL = "左折" Then
                        NewST2 = ST
                        NewEN2 = newST
                        drawline = True
                    End If
                End If
                '内径管の延長点と内径管を繋ぐR

                If drawline = True Then
                    ' This line is added before the RemoveR step further down. When it was added,
                    ' it is the entry that RemoveR takes out.
                    LineList.Add(New Line(NewST2, NewEN2))
                End If
            End If

        End If

        ' The end connector for a non-90 end corner follows. InRoute joins EN to a
        ' left-perpendicular stub on "右折", and joins Uchikei_EN to newEN on "左折".
        If R2 <> 90 Then

            If InRoute = True Then
                If no > 0 Then
                    If EL = "右折" Then
                        NewST1 = EN
                        ' Using 90 - roCO swaps sin and cos compared with the start side. For
                        ' example, thickness 10 and Angle 30 give NewEN1 = EN + (-5, 8.66).
                        If no = 1 Or no = 4 Then
                            daen_in = thickness * Math.Sin((90 - roCO) * Math.PI / 180)
                            hen_in = thickness * Math.Cos((90 - roCO) * Math.PI / 180)
                        End If

                        If no = 2 Or no = 3 Then
                            hen_in = thickness * Math.Sin((90 - roCO) * Math.PI / 180)
                            daen_in = thickness * Math.Cos((90 - roCO) * Math.PI / 180)
                        End If

                        If no = 1 Then
                            NewEN1 = New Point3d(EN.X - hen_in, EN.Y + daen_in, 0)
                        End If
                        If no = 2 Then
                            NewEN1 = New Point3d(EN.X - hen_in, EN.Y - daen_in, 0)
                        End If
                        If no = 3 Then
                            NewEN1 = New Point3d(EN.X + hen_in, EN.Y - daen_in, 0)
                        End If
                        If no = 4 Then
                            NewEN1 = New Point3d(EN.X + hen_in, EN.Y + daen_in, 0)
                        End If
                        drawline2 = True
                    End If
                    If EL = "左折" Then
                        NewST1 = Uchikei_EN
                        NewEN1 = newEN
                        drawline2 = True
                    End If
                End If

                If no = 0 Then
                    If EL = "右折" Then
                        NewST1 = EN
                        If Angle = 0 Then
                            NewEN1 = New Point3d(EN.X, EN.Y + thickness, 0)
                        End If
                        If Angle = 90 Then
                            NewEN1 = New Point3d(EN.X - thickness, EN.Y, 0)
                        End If
                        If Angle = 180 Or Angle = -180 Then
                            NewEN1 = New Point3d(EN.X, EN.Y - thickness, 0)
                        End If
                        If Angle = -90 Then
                            NewEN1 = New Point3d(EN.X + thickness, EN.Y, 0)
                        End If
                        drawline2 = True
                    End If
                    If EL = "左折" Then
                        NewST1 = Uchikei_EN
                        NewEN1 = newEN
                        drawline2 = True
                    End If
                End If
            End If
            ' OutRo always draws the straight gap line from EN to Uchikei_EN, whatever EL is,
            ' including "無". It also replaces any connector chosen by the InRoute block above.
            If OutRo = True Then
                NewST1 = EN
                NewEN1 = Uchikei_EN
                drawline2 = True
            End If
        End If

        If RemoveR = True Then
            ' The most recently added line is replaced by a direct line from ST to Uchikei_ST.
            ' This throws if LineList is empty.
            LineList.Remove(LineList(LineList.Count - 1))
            LineList.Add(New Line(ST, Uchikei_ST))
        End If

        ' The end connector is added last, after any RemoveR replacement, so it is never the entry
        ' removed above.
        If drawline2 = True Then
            LineList.Add(New Line(NewST1, NewEN1))
        End If

        ' This segment's end flag is handed back through RE, where the next call for segment i + 1
        ' combines it with its own reC.
        RE = reC2
    End Function

End Class
