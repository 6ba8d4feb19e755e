' Builds the outlines where two lines meet at a corner, and sets corner codes and angles by
' comparing two polylines. For each of up to four corners, it intersects a line from a right or
' left list with one from an up or lower list, extending both as needed. At that point it builds a
' slot-shaped polyline, an L-shaped strip that reaches past the base extents, or an arc. It then
' moves each line's start point onto that shape, so the Line arguments are changed in place. The
' shapes read the class fields Slotvalue, Thickness, Aid_H and Aid_V, and the intersection helpers
' work only in the XY plane. The second region fills four AngelDT records by walking two outside
' polylines, or their mirrored copies, vertex by vertex to test whether their turns match.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports valrirel
Imports jaldalor
Partial Public Class Newbox
#Region "_REC_"
    ''' <summary>
    ''' Corner 1 pairs rightst12(2) with upst12(2), corner 2 leftst12(2) with upst12(3), corner 3
    ''' leftst12(3) with lowerst12(3), and corner 4 rightst12(3) with lowerst12(2). A corner is
    ''' built only when both of its lists hold exactly four lines, so the result holds zero to four
    ''' shapes in corner order 1 to 4. Only indices 2 and 3 of each list are read.
    ''' </summary>
    Private Function REC(ByVal leftst12 As List(Of Line), ByVal rightst12 As List(Of Line), ByVal upst12 As List(Of Line), ByVal lowerst12 As List(Of Line)) As List(Of Polyline)
        Dim List_P As New List(Of Polyline)
        If rightst12.Count = 4 And upst12.Count = 4 Then

            Dim st1 As Point3d = CalculateExtendedIntersection(rightst12(2), upst12(2))
            Dim REC_L As Polyline = CreateCenteredRectangle(st1, rightst12(2), upst12(2), 1)
            List_P.Add(REC_L)
        End If
        If leftst12.Count = 4 And upst12.Count = 4 Then

            Dim st2 As Point3d = CalculateExtendedIntersection(leftst12(2), upst12(3))
            Dim REC_L As Polyline = CreateCenteredRectangle(st2, leftst12(2), upst12(3), 2)
            List_P.Add(REC_L)
        End If

        If leftst12.Count = 4 And lowerst12.Count = 4 Then

            Dim st3 As Point3d = CalculateExtendedIntersection(leftst12(3), lowerst12(3))
            Dim REC_L As Polyline = CreateCenteredRectangle(st3, leftst12(3), lowerst12(3), 3)
            List_P.Add(REC_L)
        End If

        If rightst12.Count = 4 And lowerst12.Count = 4 Then

            Dim st4 As Point3d = CalculateExtendedIntersection(rightst12(3), lowerst12(2))
            Dim REC_L As Polyline = CreateCenteredRectangle(st4, rightst12(3), lowerst12(2), 4)
            List_P.Add(REC_L)
        End If
        Return List_P
    End Function
    ''' <summary>
    ''' Uses the same corner pairing and four-line rule as REC, but builds each shape with P_rec,
    ''' forwarding Maxbase and Minbase to set how far the strips reach.
    ''' </summary>
    Private Function REC_P(ByVal leftst12 As List(Of Line), ByVal rightst12 As List(Of Line), ByVal upst12 As List(Of Line), ByVal lowerst12 As List(Of Line), ByVal Maxbase As Point3d, ByVal Minbase As Point3d) As List(Of Polyline)
        Dim List_P As New List(Of Polyline)
        If rightst12.Count = 4 And upst12.Count = 4 Then

            Dim st1 As Point3d = CalculateExtendedIntersection(rightst12(2), upst12(2))
            Dim REC As Polyline = P_rec(st1, rightst12(2), upst12(2), 1, Maxbase, Minbase)
            List_P.Add(REC)
        End If
        If leftst12.Count = 4 And upst12.Count = 4 Then

            Dim st2 As Point3d = CalculateExtendedIntersection(leftst12(2), upst12(3))
            Dim REC As Polyline = P_rec(st2, leftst12(2), upst12(3), 2, Maxbase, Minbase)
            List_P.Add(REC)
        End If

        If leftst12.Count = 4 And lowerst12.Count = 4 Then

            Dim st3 As Point3d = CalculateExtendedIntersection(leftst12(3), lowerst12(3))
            Dim REC As Polyline = P_rec(st3, leftst12(3), lowerst12(3), 3, Maxbase, Minbase)
            List_P.Add(REC)
        End If

        If rightst12.Count = 4 And lowerst12.Count = 4 Then

            Dim st4 As Point3d = CalculateExtendedIntersection(rightst12(3), lowerst12(2))
            Dim REC As Polyline = P_rec(st4, rightst12(3), lowerst12(2), 4, Maxbase, Minbase)
            List_P.Add(REC)
        End If
        Return List_P
    End Function

    Function P_rec(ByVal center As Point3d, ByVal line1 As Line, ByVal line2 As Line, type As Integer, Maxbase As Point3d, Minbase As Point3d) As Polyline
        Dim rec As New Polyline
        ' xxx lies Thickness beyond the corner, along the direction from line1's end point through
        ' the corner. The three vertices form an open L: first a vertical leg to 0.3 above
        ' Maxbase.Y (types 1 and 2) or 0.3 below Minbase.Y (types 3 and 4), then a step of
        ' Thickness to the right (types 1 and 4) or to the left (types 2 and 3). Example: xxx
        ' (10,5), Maxbase.Y 20, Thickness 2, type 1 gives (10,5), (10,20.3), (12,20.3).
        If Aid_H = True Then
            Dim xxx As Point3d = GetExtensionPoint(line1.EndPoint, center, Thickness)
            line1.StartPoint = xxx

            If type = 1 Then
                rec.AddVertexAt(0, New Point2d(xxx.X, xxx.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(xxx.X, Maxbase.Y + 0.3), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(xxx.X + Thickness, Maxbase.Y + 0.3), 0, 0, 0)
            End If
            If type = 2 Then
                rec.AddVertexAt(0, New Point2d(xxx.X, xxx.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(xxx.X, Maxbase.Y + 0.3), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(xxx.X - Thickness, Maxbase.Y + 0.3), 0, 0, 0)
            End If
            If type = 3 Then
                rec.AddVertexAt(0, New Point2d(xxx.X, xxx.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(xxx.X, Minbase.Y - 0.3), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(xxx.X - Thickness, Minbase.Y - 0.3), 0, 0, 0)
            End If
            If type = 4 Then
                rec.AddVertexAt(0, New Point2d(xxx.X, xxx.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(xxx.X, Minbase.Y - 0.3), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(xxx.X + Thickness, Minbase.Y - 0.3), 0, 0, 0)
            End If
            ' line2 now starts at the strip's far end. type must be 1 to 4, because
            ' GetPoint3dAt(2) needs the three vertices that one of the branches added.
            line2.StartPoint = rec.GetPoint3dAt(2)
        End If

        ' Mirrors the Aid_H branch with the line roles swapped. The horizontal leg runs to 0.3
        ' beyond Maxbase.X (types 1 and 4) or Minbase.X (types 2 and 3), then steps Thickness up
        ' (types 1 and 2) or down (types 3 and 4). If both flags are set, these vertices are
        ' inserted at indices 0 to 2, ahead of the three from the Aid_H branch.
        If Aid_V = True Then
            Dim yyy As Point3d = GetExtensionPoint(line2.EndPoint, center, Thickness)
            line2.StartPoint = yyy
            If type = 1 Then
                rec.AddVertexAt(0, New Point2d(yyy.X, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(Maxbase.X + 0.3, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(Maxbase.X + 0.3, yyy.Y + Thickness), 0, 0, 0)
            End If
            If type = 2 Then
                rec.AddVertexAt(0, New Point2d(yyy.X, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(Minbase.X - 0.3, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(Minbase.X - 0.3, yyy.Y + Thickness), 0, 0, 0)
            End If
            If type = 3 Then
                rec.AddVertexAt(0, New Point2d(yyy.X, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(Minbase.X - 0.3, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(Minbase.X - 0.3, yyy.Y - Thickness), 0, 0, 0)
            End If
            If type = 4 Then
                rec.AddVertexAt(0, New Point2d(yyy.X, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(1, New Point2d(Maxbase.X + 0.3, yyy.Y), 0, 0, 0)
                rec.AddVertexAt(2, New Point2d(Maxbase.X + 0.3, yyy.Y - Thickness), 0, 0, 0)
            End If
            line1.StartPoint = rec.GetPoint3dAt(2)
        End If

        Return rec
    End Function
    ''' <summary>
    ''' Returns the point at distance dist past ptB, on the ray from ptA through ptB. Example: A
    ''' (0,0,0), B (3,4,0), dist 5 gives unit vector (0.6,0.8,0) and result (6,8,0).
    ''' </summary>
    Function GetExtensionPoint(ptA As Point3d, ptB As Point3d, dist As Double) As Point3d
        ' 计算两点之间的向量
        Dim dx As Double = ptB.X - ptA.X
        Dim dy As Double = ptB.Y - ptA.Y
        Dim dz As Double = ptB.Z - ptA.Z

        ' 计算向量的长度
        Dim length As Double = Math.Sqrt(dx * dx + dy * dy + dz * dz)

        ' Coincident points give no direction, so the call throws instead of dividing by zero.
        If length = 0 Then
            Throw New Exception("点 A 和点 B 重合，无法计算延长线上的点。")
        End If

        ' 归一化向量
        Dim unitX As Double = dx / length
        Dim unitY As Double = dy / length
        Dim unitZ As Double = dz / length

        ' 计算延长线上的点
        Dim resultX As Double = ptB.X + unitX * dist
        Dim resultY As Double = ptB.Y + unitY * dist
        Dim resultZ As Double = ptB.Z + unitZ * dist
        ' 创建并返回延长线上的点
        Return New Point3d(resultX, resultY, resultZ)
    End Function
    ''' <summary>
    ''' Z is dropped for the intersection, and the result takes line1's start Z. Segment ends are
    ''' ignored, so the meeting point may lie on either line's extension.
    ''' </summary>
    Private Function CalculateExtendedIntersection(ByVal line1 As Line, ByVal line2 As Line) As Point3d
        ' 获取两条线的起点和终点
        Dim pt1 As Point3d = line1.StartPoint
        Dim pt2 As Point3d = line1.EndPoint
        Dim pt3 As Point3d = line2.StartPoint
        Dim pt4 As Point3d = line2.EndPoint

        ' 将三维点转换为二维点
        Dim p1 As New Point2d(pt1.X, pt1.Y)
        Dim p2 As New Point2d(pt2.X, pt2.Y)
        Dim p3 As New Point2d(pt3.X, pt3.Y)
        Dim p4 As New Point2d(pt4.X, pt4.Y)

        ' 计算两条线延长线的交点
        Dim intersection As Point2d = GetLineIntersection(p1, p2, p3, p4)

        ' 返回交点的三维表示
        If Double.IsNaN(intersection.X) OrElse Double.IsNaN(intersection.Y) Then
            ' Parallel or overlapping lines produce this MaxValue point rather than an exception,
            ' and REC and REC_P pass it on to the shape builders unchecked.
            Return New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Else
            Return New Point3d(intersection.X, intersection.Y, pt1.Z)
        End If
    End Function
    ''' <summary>
    ''' The denominator is the 2D cross product of the two direction vectors. t is the parameter
    ''' along p1→p2 and is not limited to 0..1. Example: p1 (0,0), p2 (2,0), p3 (1,-1), p4 (1,1)
    ''' gives denominator 4, t 0.5 and intersection (1,0).
    ''' </summary>
    Private Function GetLineIntersection(ByVal p1 As Point2d, ByVal p2 As Point2d, ByVal p3 As Point2d, ByVal p4 As Point2d) As Point2d
        Dim denominator As Double = (p1.X - p2.X) * (p3.Y - p4.Y) - (p1.Y - p2.Y) * (p3.X - p4.X)
        ' The threshold is absolute, and the cross product grows with both segment lengths, so
        ' very short segments can fall under it even when they are not parallel.
        If Math.Abs(denominator) < 0.000001 Then
            ' 两条线平行或重合，没有交点
            Return New Point2d(Double.NaN, Double.NaN)
        Else
            Dim t As Double = ((p1.X - p3.X) * (p3.Y - p4.Y) - (p1.Y - p3.Y) * (p3.X - p4.X)) / denominator
            Dim u As Double = -((p1.X - p2.X) * (p1.Y - p3.Y) - (p1.Y - p2.Y) * (p1.X - p3.X)) / denominator

            ' 使用参数方程计算交点
            Dim intersectionX As Double = p1.X + t * (p2.X - p1.X)
            Dim intersectionY As Double = p1.Y + t * (p2.Y - p1.Y)

            Return New Point2d(intersectionX, intersectionY)
        End If
    End Function
    ''' <summary>
    ''' Builds a square of side Slotvalue around the corner. Its corners are 0 lower-left, 1
    ''' lower-right, 2 upper-right and 3 upper-left. Example: Slotvalue 10 and center (100,50) give
    ''' (95,45), (105,45), (105,55) and (95,55).
    ''' </summary>
    Private Function CreateCenteredRectangle(ByVal center As Point3d, ByVal line1 As Line, ByVal line2 As Line, ByVal type As Integer) As Polyline
        Dim a As Double = Slotvalue / 2
        Dim b As Double = Slotvalue / 2
        Dim rec As New Polyline
        rec.AddVertexAt(0, New Point2d(center.X - a, center.Y - b), 0, 0, 0)
        rec.AddVertexAt(1, New Point2d(center.X + a, center.Y - b), 0, 0, 0)
        rec.AddVertexAt(2, New Point2d(center.X + a, center.Y + b), 0, 0, 0)
        rec.AddVertexAt(3, New Point2d(center.X - a, center.Y + b), 0, 0, 0)
        rec.Closed = True
        Dim Pt1 As Point3d
        Dim Pt2 As Point3d
        Dim poly As New Polyline
        ' Each insert at index 0 reverses the order, leaving Pt1, lower-right, lower-left,
        ' upper-left, Pt2, which skips the upper-right corner. The distances passed run from each
        ' line's start to the square's right edge X and top edge Y.
        If type = 1 Then
            Pt1 = GetNewL_Horizontal(line1, center.X + a - line1.StartPoint.X, 1)
            Pt2 = GetNewL(line2, center.Y + b - line2.StartPoint.Y, 1)
            line1.StartPoint = Pt1
            line2.StartPoint = Pt2
            poly.AddVertexAt(0, New Point2d(Pt2.X, Pt2.Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(3).X, rec.GetPoint3dAt(3).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(0).X, rec.GetPoint3dAt(0).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(1).X, rec.GetPoint3dAt(1).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(Pt1.X, Pt1.Y), 0, 0, 0)
        End If
        ' Indices are explicit here, giving Pt1, lower-left, lower-right, upper-right, Pt2, which
        ' skips the upper-left corner. The distances use the left edge X and top edge Y.
        If type = 2 Then
            Pt1 = GetNewL_Horizontal(line1, center.X - a - line1.StartPoint.X, 1)
            Pt2 = GetNewL(line2, center.Y + b - line2.StartPoint.Y, 1)
            line1.StartPoint = Pt1
            line2.StartPoint = Pt2
            poly.AddVertexAt(0, New Point2d(Pt1.X, Pt1.Y), 0, 0, 0)
            poly.AddVertexAt(1, New Point2d(rec.GetPoint3dAt(0).X, rec.GetPoint3dAt(0).Y), 0, 0, 0)
            poly.AddVertexAt(2, New Point2d(rec.GetPoint3dAt(1).X, rec.GetPoint3dAt(1).Y), 0, 0, 0)
            poly.AddVertexAt(3, New Point2d(rec.GetPoint3dAt(2).X, rec.GetPoint3dAt(2).Y), 0, 0, 0)
            poly.AddVertexAt(4, New Point2d(Pt2.X, Pt2.Y), 0, 0, 0)
        End If
        ' Reversed by the inserts at 0, the result is Pt2, lower-right, upper-right, upper-left,
        ' Pt1, which skips the lower-left corner. The distances use the left edge X and bottom
        ' edge Y.
        If type = 3 Then
            Pt1 = GetNewL_Horizontal(line1, center.X - a - line1.StartPoint.X, 1)
            Pt2 = GetNewL(line2, center.Y - b - line2.StartPoint.Y, 1)
            line1.StartPoint = Pt1
            line2.StartPoint = Pt2
            poly.AddVertexAt(0, New Point2d(Pt1.X, Pt1.Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(3).X, rec.GetPoint3dAt(3).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(2).X, rec.GetPoint3dAt(2).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(1).X, rec.GetPoint3dAt(1).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(Pt2.X, Pt2.Y), 0, 0, 0)
        End If
        ' Reversed order gives Pt2, lower-left, upper-left, upper-right, Pt1, which skips the
        ' lower-right corner. The distances use the right edge X and bottom edge Y.
        If type = 4 Then
            Pt1 = GetNewL_Horizontal(line1, center.X + a - line1.StartPoint.X, 1)
            Pt2 = GetNewL(line2, center.Y - b - line2.StartPoint.Y, 1)
            line1.StartPoint = Pt1
            line2.StartPoint = Pt2
            poly.AddVertexAt(0, New Point2d(Pt1.X, Pt1.Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(2).X, rec.GetPoint3dAt(2).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(3).X, rec.GetPoint3dAt(3).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(rec.GetPoint3dAt(0).X, rec.GetPoint3dAt(0).Y), 0, 0, 0)
            poly.AddVertexAt(0, New Point2d(Pt2.X, Pt2.Y), 0, 0, 0)
        End If

        ' The square serves only as a lookup for corner coordinates and is never returned, so it
        ' is disposed here. The returned polyline is open with five vertices, or empty when type
        ' is not 1 to 4.
        rec.Dispose()
        Return poly
    End Function
    ''' <summary>
    ''' The arc has radius Slotvalue/2 about the corner. AutoCAD arcs run counterclockwise from the
    ''' start angle to the end angle, so the choice of start angle sets the side of the sweep. Types
    ''' 1 and 3 start at line2's angle, and types 2 and 4 at line1's. Each line's start then snaps
    ''' to the arc end that came from its own angle. Any other type returns an Arc with no geometry
    ''' set.
    ''' </summary>
    Private Function CreateCenteredArc(ByVal center As Point3d, ByVal line1 As Line, ByVal line2 As Line, ByVal type As Integer) As Arc
        Dim Arc As New Arc
        If type = 1 Then
            Arc = New Arc(center, Slotvalue / 2, line2.Angle, line1.Angle)
            line2.StartPoint = Arc.StartPoint
            line1.StartPoint = Arc.EndPoint
        End If
        If type = 2 Then
            Arc = New Arc(center, Slotvalue / 2, line1.Angle, line2.Angle)
            line1.StartPoint = Arc.StartPoint
            line2.StartPoint = Arc.EndPoint
        End If
        If type = 3 Then
            Arc = New Arc(center, Slotvalue / 2, line2.Angle, line1.Angle)
            line2.StartPoint = Arc.StartPoint
            line1.StartPoint = Arc.EndPoint
        End If
        If type = 4 Then
            Arc = New Arc(center, Slotvalue / 2, line1.Angle, line2.Angle)
            line1.StartPoint = Arc.StartPoint
            line2.StartPoint = Arc.EndPoint
        End If
        Return Arc
    End Function
#End Region
#Region "_ADT_"
    ''' <summary>
    ''' Results come back only through the four ByRef records. Each record's two angle slots are set
    ''' by one of four pairwise walks between the left-side and right-side polylines. A matching
    ''' walk gives π/4, and a mismatch gives π/2. The corner type flag is set, and the angle forced
    ''' back to π/2, when the polylines differ in vertex count and a walk starts at a second-to-last
    ''' vertex.
    ''' </summary>
    Private Function GETallADT(ByRef LDT As AngelDT, ByRef RDT As AngelDT, ByRef UDT As AngelDT, ByRef DDT As AngelDT,
                               ByVal outside1 As Polyline, ByVal outside2 As Polyline,
                               ByVal outside1_RP As Polyline, ByVal outside2_RP As Polyline,
                               ByVal poly1_startpoint As Integer, ByVal poly2_startpoint As Integer,
                               ByVal poly1_direction As String, ByVal poly2_direction As String,
                               ByVal Quadrant As Integer, ByVal STEPvalue1 As Integer, ByVal STEPvalue2 As Integer)
        ' Fixed corner codes: left 3, right 4, up 1, down 2.
        LDT.DT1 = 3
        LDT.DT2 = 3
        RDT.DT1 = 4
        RDT.DT2 = 4
        UDT.DT1 = 1
        UDT.DT2 = 1
        DDT.DT1 = 2
        DDT.DT2 = 2
        Dim Ture1, Ture2, Ture3, Ture4 As Boolean
        Ture1 = False
        Ture2 = False
        Ture3 = False
        Ture4 = False
        ' Ture1 covers quadrants 1 and 2, Ture2 covers 3 and 4, Ture3 covers 1 and 4, and Ture4
        ' covers 2 and 3. Each flag later swaps the turn labels for one polyline in GETifAngel. A
        ' quadrant outside 1 to 4 leaves all four flags False.
        If Quadrant = 3 Or Quadrant = 4 Then
            Ture2 = True
        End If
        If Quadrant = 1 Or Quadrant = 2 Then
            Ture1 = True
        End If
        If Quadrant = 1 Or Quadrant = 4 Then
            Ture3 = True
        End If
        If Quadrant = 2 Or Quadrant = 3 Then
            Ture4 = True
        End If
        Dim STA_start_left, STA_stop_left As Polyline
        Dim STA_start_right, STA_stop_right As Polyline
        Dim startpoint1, startpoint2, startpoint3, startpoint4 As Integer
        ' On the mirrored copy, the index counts from the end: with 10 vertices and
        ' poly1_startpoint 2, the start is 7. The forward copy starts STEPvalue1 further on.
        ' poly1_direction must be one of these two strings, or the left polylines stay Nothing
        ' when GETifAngel reads them.
        Select Case poly1_direction
            Case "正横"
                STA_start_left = outside1_RP
                startpoint1 = outside1_RP.NumberOfVertices - poly1_startpoint - 1

                STA_stop_left = outside1
                startpoint2 = poly1_startpoint + STEPvalue1
            Case "负横"
                STA_stop_left = outside1_RP
                startpoint2 = outside1_RP.NumberOfVertices - poly1_startpoint - 1

                STA_start_left = outside1
                startpoint1 = poly1_startpoint + STEPvalue1
        End Select
        ' Same selection for poly2, with the mirrored index and the STEPvalue2 offset.
        ' poly2_direction must likewise be "正竖" or "负竖".
        Select Case poly2_direction
            Case "正竖"
                STA_stop_right = outside2_RP
                startpoint4 = outside2_RP.NumberOfVertices - poly2_startpoint - 1

                STA_start_right = outside2
                startpoint3 = poly2_startpoint + STEPvalue2
            Case "负竖"
                STA_start_right = outside2_RP
                startpoint3 = outside2_RP.NumberOfVertices - poly2_startpoint - 1

                STA_stop_right = outside2
                startpoint4 = poly2_startpoint + STEPvalue2
        End Select

        ' Start-left with start-right sets LDT.Angle1 and UDT.Angle2. The three blocks below pair
        ' the other polylines the same way.
        If GETifAngel(STA_start_left, STA_start_right, startpoint1, startpoint3, Ture1, Ture3) = True Then
            LDT.Angle1 = Math.PI / 4
            UDT.Angle2 = Math.PI / 4
            Dim vertexCount1 As Integer = STA_start_left.NumberOfVertices
            Dim vertexCount2 As Integer = STA_start_right.NumberOfVertices
            ' With equal vertex counts, a match keeps π/4. Otherwise, a side whose walk starts at
            ' count−2 gets its type flag and π/2. Example: 8 vertices with startpoint1 6 sets
            ' UDT.DT2type.
            If vertexCount1 = vertexCount2 Then
            Else
                If startpoint1 = vertexCount1 - 2 Then
                    UDT.DT2type = True
                    UDT.Angle2 = Math.PI / 2
                End If
                If startpoint3 = vertexCount2 - 2 Then
                    LDT.DT1type = True
                    LDT.Angle1 = Math.PI / 2
                End If
            End If
        Else
            LDT.Angle1 = Math.PI / 2
            UDT.Angle2 = Math.PI / 2
        End If

        ' Start-left with stop-right drives LDT.Angle2 and DDT.Angle2.
        If GETifAngel(STA_start_left, STA_stop_right, startpoint1, startpoint4, Ture1, Ture4) = True Then
            LDT.Angle2 = Math.PI / 4
            DDT.Angle2 = Math.PI / 4
            Dim vertexCount1 As Integer = STA_start_left.NumberOfVertices
            Dim vertexCount2 As Integer = STA_stop_right.NumberOfVertices
            If vertexCount1 = vertexCount2 Then
            Else
                If startpoint1 = vertexCount1 - 2 Then
                    DDT.DT2type = True
                    DDT.Angle2 = Math.PI / 2
                End If
                If startpoint4 = vertexCount2 - 2 Then
                    LDT.DT2type = True
                    LDT.Angle2 = Math.PI / 2
                End If
            End If
        Else
            LDT.Angle2 = Math.PI / 2
            DDT.Angle2 = Math.PI / 2
        End If

        ' Stop-left with start-right drives RDT.Angle1 and UDT.Angle1.
        If GETifAngel(STA_stop_left, STA_start_right, startpoint2, startpoint3, Ture2, Ture3) = True Then
            RDT.Angle1 = Math.PI / 4
            UDT.Angle1 = Math.PI / 4
            Dim vertexCount1 As Integer = STA_stop_left.NumberOfVertices
            Dim vertexCount2 As Integer = STA_start_right.NumberOfVertices
            If vertexCount1 = vertexCount2 Then
            Else
                If startpoint2 = vertexCount1 - 2 Then
                    UDT.DT1type = True
                    UDT.Angle1 = Math.PI / 2
                End If
                If startpoint3 = vertexCount2 - 2 Then
                    RDT.DT1type = True
                    RDT.Angle1 = Math.PI / 2
                End If
            End If
        Else
            RDT.Angle1 = Math.PI / 2
            UDT.Angle1 = Math.PI / 2
        End If

        ' Stop-left with stop-right drives RDT.Angle2 and DDT.Angle1.
        If GETifAngel(STA_stop_left, STA_stop_right, startpoint2, startpoint4, Ture2, Ture4) = True Then
            RDT.Angle2 = Math.PI / 4
            DDT.Angle1 = Math.PI / 4
            Dim vertexCount1 As Integer = STA_stop_left.NumberOfVertices
            Dim vertexCount2 As Integer = STA_stop_right.NumberOfVertices
            If vertexCount1 = vertexCount2 Then
            Else
                If startpoint2 = vertexCount1 - 2 Then
                    DDT.DT1type = True
                    DDT.Angle1 = Math.PI / 2
                End If
                If startpoint4 = vertexCount2 - 2 Then
                    RDT.DT2type = True
                    RDT.Angle2 = Math.PI / 2
                End If
            End If
        Else
            RDT.Angle2 = Math.PI / 2
            DDT.Angle1 = Math.PI / 2
        End If

    End Function
    ''' <summary>
    ''' Walks both polylines forward in lockstep from st1 and st2 and returns False at the first
    ''' mismatch. TMN1 and TMN2 swap the left and right turn labels of the matching polyline before
    ''' comparing.
    ''' </summary>
    Private Function GETifAngel(ByVal poly1 As Polyline, ByVal poly2 As Polyline, ByVal st1 As Integer, ByVal st2 As Integer, ByVal TMN1 As Boolean, ByVal TMN2 As Boolean) As Boolean
        Dim vertexCount1 As Integer = poly1.NumberOfVertices
        Dim vertexCount2 As Integer = poly2.NumberOfVertices
        ' A start at the second-to-last vertex leaves only one segment, which counts as a match.
        ' Example: with 5 vertices, st1 3 returns True at once.
        If st1 = vertexCount1 - 2 Or st2 = vertexCount2 - 2 Then
            Return True
        Else
            Dim Choose As Boolean = False
            ' The walk stops when either index reaches the last vertex. Choose becomes True only
            ' after at least one step, so a start already at the last vertex returns False.
            While st1 <> vertexCount1 - 1 And st2 <> vertexCount2 - 1
                Dim ptA1 As Point3d = poly1.GetPoint3dAt(st1)
                Dim ptB1 As Point3d = poly2.GetPoint3dAt(st2)
                Dim ptA2 As Point3d = poly1.GetPoint3dAt(st1 + 1)
                Dim ptB2 As Point3d = poly2.GetPoint3dAt(st2 + 1)
                ' Only straight segments on poly1 are compared. An arc segment on poly1 is stepped
                ' over and still counts toward the match. GetPoint3dAt(st1 - 1) requires both
                ' start indices to be at least 1.
                If poly1.GetBulgeAt(st1) = 0 Then
                    Dim direction1 As String = ""
                    Dim direction2 As String = ""
                    Dim arc1 As Double
                    Dim arc2 As Double

                    SM.direction(poly1.GetPoint3dAt(st1 - 1), ptA1, ptA2, arc1, direction1)
                    SM.direction(poly2.GetPoint3dAt(st2 - 1), ptB1, ptB2, arc2, direction2)

                    ' Swaps the two turn labels for a polyline whose quadrant flag is set, so
                    ' turns on both polylines are compared in the same sense.
                    If TMN1 Then
                        If direction1 = "左折" Then
                            direction1 = "右折"
                        ElseIf direction1 = "右折" Then
                            direction1 = "左折"
                        End If
                    End If
                    If TMN2 Then
                        If direction2 = "左折" Then
                            direction2 = "右折"
                        ElseIf direction2 = "右折" Then
                            direction2 = "左折"
                        End If
                    End If
                    ' The temporary lines exist only to measure segment lengths, and Using
                    ' disposes them on every exit, including the Returns inside.
                    Using l1 As Line = New Line(ptA1, ptA2), l2 As Line = New Line(ptB1, ptB2)

                    ' poly1's bulge is zero here, so this tests whether poly2's segment is nearly
                    ' straight, with |bulge| below 0.1.
                    If Math.Abs(Math.Abs(poly1.GetBulgeAt(st1)) - Math.Abs(poly2.GetBulgeAt(st2))) < 0.1 Then
                        ' When both arc values are non-zero, any of three cases rejects the match:
                        ' opposite turn labels, lengths that differ at 5 decimals, or unequal arc
                        ' values.
                        If arc1 <> 0 And arc2 <> 0 Then
                            If (direction1 = "左折" And direction2 = "右折") Or (direction1 = "右折" And direction2 = "左折") Then
                                Return False
                            Else
                                If Math.Round(l1.Length, 5) <> Math.Round(l2.Length, 5) Then
                                    Return False
                                Else
                                    If arc1 = arc2 Then
                                    Else
                                        Return False
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Reached only when poly2's bulge magnitude is at least 0.1, so this
                        ' always returns False: poly2 curves where poly1 is straight.
                        If poly1.GetBulgeAt(st1) <> 0 Or poly2.GetBulgeAt(st2) <> 0 Then
                            Return False
                        End If
                    End If
                    End Using

                End If
                Choose = True
                st1 += 1
                st2 += 1
            End While
            Return Choose
        End If
    End Function
#End Region
End Class
