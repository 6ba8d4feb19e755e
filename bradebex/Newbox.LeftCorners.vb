' Joins one edge line to its neighbouring lines and trims a third line against it, then provides
' helpers that locate points on a line by a Y or X offset. The four CT routines compare the edge's
' start Y with the Y values of a neighbour before the edge (Plien, whose end meets the edge's
' start) or after it (Nlien, whose start meets the edge's end). When the edge Y lies beyond both
' of the neighbour's ends, they return a new connector Line. When it lies between them, they move
' the shared ends of both lines onto a point of the neighbour found by GetNewL. Every CT and CPT
' routine also pulls one end of PCline to the edge Y when PCline's start X falls inside the edge's
' X span. Inputs are changed in place, and the returned lists only hold newly constructed, unsaved
' Line objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class Newbox

    ''' <summary>
    ''' Works at the edge's start point against Plien and returns either an empty list or one
    ''' connector; line, Plien and PCline may all be modified.
    ''' </summary>
    Private Function leftst_CT_UP(ByVal line As Line, ByVal Plien As Line, ByVal PCline As Line,
                                  ByVal YdQy As Double) As List(Of Line)
        Dim Plst As New List(Of Line)
        Dim linPy As Double = line.StartPoint.Y
        Dim Plin_www As Double = Plien.StartPoint.Y
        Dim Plin_qqq As Double = Plien.EndPoint.Y
        ' Uses strict comparisons, so an edge Y equal to either Plien Y matches neither this case
        ' nor the next, and nothing is joined.
        If linPy < Plin_www And linPy < Plin_qqq Then
            Dim newL As New Line(line.StartPoint, Plien.EndPoint)
            Plst.Add(newL)
        End If
        ' Plien rises from below the edge to above it; e.g. Plien Y 0 to 10, edge Y 5, YdQy 2
        ' gives the point on Plien at Y 8, and both the edge start and Plien's end move there so
        ' they meet; linPy keeps the old Y for the checks below.
        If linPy < Plin_qqq And linPy > Plin_www Then
            Dim Point1 As Point3d = GetNewL(Plien, -YdQy, 2)
            line.StartPoint = Point1
            Plien.EndPoint = Point1
        End If
        ' The span test reads the possibly moved line.StartPoint, an edge with equal start and end
        ' X matches neither block so PCline is left alone, and the rewritten start gets Z 0.
        If line.StartPoint.X > line.EndPoint.X Then
            If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                If PCline.StartPoint.Y > linPy Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                End If
            End If
        End If
        If line.StartPoint.X < line.EndPoint.X Then
            If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                If PCline.StartPoint.Y > linPy Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                End If
            End If
        End If
        Return Plst
    End Function

    ''' <summary>
    ''' Mirror of leftst_CT_UP for the edge's end point and Nlien, but it still takes the edge Y
    ''' from line.StartPoint.
    ''' </summary>
    Private Function leften_CT_UP(ByVal line As Line, ByVal Nlien As Line,
                                  ByVal PCline As Line, ByVal YdQy As Double) As List(Of Line)
        Dim Nst As New List(Of Line)
        Dim liny As Double = line.StartPoint.Y
        Dim Nlien_www As Double = Nlien.StartPoint.Y
        Dim Nlien_qqq As Double = Nlien.EndPoint.Y
        If liny < Nlien_www And liny < Nlien_qqq Then
            Dim newL As New Line(line.EndPoint, Nlien.StartPoint)
            ' Point3d is a structure, so comparing with Nothing compares with its default (0,0,0);
            ' a neighbour with either end exactly at the origin gets no connector.
            If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then
                Nst.Add(newL)
            End If
        End If
        ' Nlien starts above the edge and ends below it; Point1 is the point on Nlien YdQy lower
        ' than its start, and it becomes both the edge's end and Nlien's start.
        If liny < Nlien_www And liny > Nlien_qqq Then
            Dim Point1 As Point3d = GetNewL(Nlien, -YdQy, 1)
            line.EndPoint = Point1
            Nlien.StartPoint = Point1
        End If
        If line.StartPoint.X > line.EndPoint.X Then
            If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                If PCline.StartPoint.Y > liny Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                End If
            End If
        End If
        If line.StartPoint.X < line.EndPoint.X Then
            If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                If PCline.StartPoint.Y > liny Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                End If
            End If
        End If

        Return Nst
    End Function
    ''' <summary>
    ''' Same join logic as leftst_CT_UP with the vertical sense reversed: a connector when the edge
    ''' is above both Plien ends, otherwise a point YdQy above Plien's end.
    ''' </summary>
    Private Function leftst_CT_Lower(ByVal line As Line, ByVal Plien As Line,
                                     ByVal PCline As Line, ByVal YdQy As Double) As List(Of Line)

        Dim PSTLst As New List(Of Line)
        Dim linPy As Double = line.StartPoint.Y
        Dim Plin_www As Double = Plien.StartPoint.Y
        Dim Plin_qqq As Double = Plien.EndPoint.Y
        If linPy > Plin_www And linPy > Plin_qqq Then
            Dim newL As New Line(line.StartPoint, Plien.EndPoint)
            PSTLst.Add(newL)
        End If
        ' Plien's start is above the edge and its end below it, so the join point is placed YdQy
        ' above Plien's end, on the same side as the edge.
        If linPy > Plin_qqq And linPy < Plin_www Then
            Dim Point1 As Point3d = GetNewL(Plien, YdQy, 2)
            line.StartPoint = Point1
            Plien.EndPoint = Point1
        End If
        ' PCline's direction decides which of its ends is the lower one; that end is raised to the
        ' edge Y if it lies below it. For example, PCline (3,10)→(3,-2) with edge Y 0 and X 3
        ' inside the span becomes (3,10)→(3,0,0). A level PCline matches neither block.
        If PCline.StartPoint.Y > PCline.EndPoint.Y Then
            If line.StartPoint.X > line.EndPoint.X Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.EndPoint.Y < linPy Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, linPy, 0)
                    End If
                End If
            End If
            If line.StartPoint.X < line.EndPoint.X Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.EndPoint.Y < linPy Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, linPy, 0)
                    End If
                End If
            End If
        End If
        ' PCline runs upward, so its start is the lower end and is the one raised.
        If PCline.StartPoint.Y < PCline.EndPoint.Y Then
            If line.StartPoint.X > line.EndPoint.X Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.StartPoint.Y < linPy Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                    End If
                End If
            End If
            If line.StartPoint.X < line.EndPoint.X Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.StartPoint.Y < linPy Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                    End If
                End If
            End If
        End If


        Return PSTLst
    End Function

    ''' <summary>
    ''' Lower-side counterpart of leften_CT_UP: it joins at the edge's end with Nlien and raises
    ''' PCline's lower end to the edge Y.
    ''' </summary>
    Private Function leften_CT_Lower(ByVal line As Line, ByVal Nlien As Line, ByVal PCline As Line, ByVal YdQy As Double) As List(Of Line)
        Dim Nst As New List(Of Line)
        Dim liny As Double = line.StartPoint.Y
        Dim Nlien_www As Double = Nlien.StartPoint.Y
        Dim Nlien_qqq As Double = Nlien.EndPoint.Y
        ' AndAlso skips the Y comparison when Nlien's start is at the origin, so no connector is
        ' even constructed in that case.
        If Nlien.StartPoint <> Nothing AndAlso (liny > Nlien_www And liny > Nlien_qqq) Then
            Dim newL As New Line(line.EndPoint, Nlien.StartPoint)
            If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then
                Nst.Add(newL)
            End If
        End If
        ' Nlien's start is below the edge and its end above it; the join point lies on Nlien YdQy
        ' above its start.
        If liny > Nlien_www And liny < Nlien_qqq Then
            Dim Point1 As Point3d = GetNewL(Nlien, YdQy, 1)
            line.EndPoint = Point1
            Nlien.StartPoint = Point1
        End If

        If PCline.StartPoint.Y > PCline.EndPoint.Y Then
            If line.StartPoint.X > line.EndPoint.X Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.EndPoint.Y < liny Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, liny, 0)
                    End If
                End If
            End If
            If line.StartPoint.X < line.EndPoint.X Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.EndPoint.Y < liny Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, liny, 0)
                    End If
                End If
            End If
        End If

        If PCline.StartPoint.Y < PCline.EndPoint.Y Then
            If line.StartPoint.X > line.EndPoint.X Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.StartPoint.Y < liny Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                    End If
                End If
            End If
            If line.StartPoint.X < line.EndPoint.X Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.StartPoint.Y < liny Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                    End If
                End If
            End If
        End If
        Return Nst
    End Function

    ''' <summary>
    ''' Always returns a connector from line's start to Plien's end, and raises PCline's start up to
    ''' the edge when it lies inside line's X span; when PCline lies wholly above the edge (the other
    ''' side), its lower end is lowered to the edge instead.
    ''' </summary>
    Private Function leftst_CPT_UP(ByVal line As Line, ByVal Plien As Line,
                                   ByVal PCline As Line, ByVal YdQy As Double) As List(Of Line)
        Dim Plst As New List(Of Line)
        Dim linPy As Double = line.StartPoint.Y
        Dim newL As New Line(line.StartPoint, Plien.EndPoint)
        Plst.Add(newL)
        If line.StartPoint.X > line.EndPoint.X Then
            If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                If PCline.StartPoint.Y < linPy Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                End If
                ' This runs after the raise above, so a start that was just raised now equals
                ' linPy and fails this test. Otherwise, e.g. start Y 5, end Y 8 and edge Y 3, the
                ' lower end (here the start) is set to Y 3.
                If PCline.StartPoint.Y > linPy And PCline.EndPoint.Y > linPy Then
                    If PCline.StartPoint.Y < PCline.EndPoint.Y Then PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0) Else PCline.EndPoint = New Point3d(PCline.EndPoint.X, linPy, 0)
                End If
            End If
        End If
        If line.StartPoint.X < line.EndPoint.X Then
            If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                If PCline.StartPoint.Y < linPy Then
                    PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0)
                End If
                If PCline.StartPoint.Y > linPy And PCline.EndPoint.Y > linPy Then
                    If PCline.StartPoint.Y < PCline.EndPoint.Y Then PCline.StartPoint = New Point3d(PCline.StartPoint.X, linPy, 0) Else PCline.EndPoint = New Point3d(PCline.EndPoint.X, linPy, 0)
                End If
            End If
        End If
        Return Plst
    End Function

    ''' <summary>
    ''' Adds the end-side connector to Nlien whenever both Nlien ends are off the origin, without
    ''' comparing Y values, then trims PCline toward the edge Y.
    ''' </summary>
    Private Function leften_CPT_UP(ByVal line As Line, ByVal Nlien As Line,
                                   ByVal PCline As Line, ByVal YdQy As Double) As List(Of Line)
        Dim Nst As New List(Of Line)
        Dim liny As Double = line.StartPoint.Y
        If Nlien.StartPoint <> Nothing And Nlien.EndPoint <> Nothing Then
            Dim newL As New Line(line.EndPoint, Nlien.StartPoint)
            Nst.Add(newL)
        End If
        If line.StartPoint.X > line.EndPoint.X Then
            ' PCline lies at or below the edge with its end strictly below; only its start is
            ' moved up to the edge Y.
            If PCline.StartPoint.Y <= liny And PCline.EndPoint.Y < liny Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.StartPoint.Y < liny Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                    End If
                End If
            End If
            ' PCline lies at or above the edge with its start strictly above; its end is set to
            ' the edge Y whichever end is lower. A PCline that crosses the edge matches neither
            ' block.
            If PCline.StartPoint.Y > liny And PCline.EndPoint.Y >= liny Then
                If PCline.StartPoint.X <= line.StartPoint.X And PCline.StartPoint.X >= line.EndPoint.X Then
                    If PCline.StartPoint.Y > liny Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, liny, 0)
                    End If
                End If
            End If
        End If
        If line.StartPoint.X < line.EndPoint.X Then
            If PCline.StartPoint.Y <= liny And PCline.EndPoint.Y < liny Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.StartPoint.Y < liny Then
                        PCline.StartPoint = New Point3d(PCline.StartPoint.X, liny, 0)
                    End If
                End If
            End If
            If PCline.StartPoint.Y > liny And PCline.EndPoint.Y >= liny Then
                If PCline.StartPoint.X >= line.StartPoint.X And PCline.StartPoint.X <= line.EndPoint.X Then
                    If PCline.StartPoint.Y > liny Then
                        PCline.EndPoint = New Point3d(PCline.EndPoint.X, liny, 0)
                    End If
                End If
            End If
        End If
        Return Nst
    End Function
    ''' <summary>
    ''' Returns the point on the line yOffset above (or below, if negative) the chosen end.
    ''' Near-horizontal lines (within 1e-6) return early from the start point, and near-vertical
    ''' lines return early from the chosen end.
    ''' </summary>
    Public Function GetNewL(ByVal line As Line, ByVal yOffset As Double, ByVal STandEN As Integer) As Point3d
        Dim point1 As Point3d = line.StartPoint
        Dim point2 As Point3d = line.EndPoint
        ' 检查直线是否水平
        If Abs(point2.Y - point1.Y) < 0.000001 Then
            ' 水平线情况，在起点基础上按偏移量调整y坐标
            Return New Point3d(point1.X, point1.Y + yOffset, point1.Z)
        End If
        ' 检查直线是否垂直
        If Abs(point2.X - point1.X) < 0.000001 Then
            ' 垂直线情况，在所选端点基础上按偏移量调整y坐标
            Dim vBase As Point3d = If(STandEN = 2, point2, point1)
            Return New Point3d(vBase.X, vBase.Y + yOffset, vBase.Z)
        End If
        Dim baseX, baseY, baseZ As Double
        Dim basePoint As Point3d
        ' 根据STandEN参数确定使用直线的起点(1)还是终点(2)
        If STandEN = 1 Then
            basePoint = point1
        End If
        If STandEN = 2 Then
            basePoint = point2
        End If
        baseX = basePoint.X
        baseY = basePoint.Y
        baseZ = basePoint.Z
        ' Moves along the line itself: e.g. (0,0)→(2,4) has slope 2, and with STandEN 2 and
        ' yOffset -1 the base (2,4) gives Y 3 and X 2 + (-1)/2 = 1.5, so the result is (1.5,3).
        Dim slope As Double = (point2.Y - point1.Y) / (point2.X - point1.X)
        Dim newC_y As Double = baseY + yOffset
        Dim newC_x As Double = baseX + (newC_y - baseY) / slope
        ' If the division yields a non-finite X, the answer is recomputed by stepping along the
        ' unit direction vector instead.
        If Double.IsInfinity(newC_x) Or Double.IsNaN(newC_x) Then
            Return GetNewStartPointByVector(line, yOffset, STandEN)
        Else
            Return New Point3d(newC_x, newC_y, baseZ)
        End If
    End Function
    ''' <summary>
    ''' Finds the point on the line whose Y differs from the chosen end by yOffset, by moving along
    ''' the normalised direction rather than dividing by the slope.
    ''' </summary>
    Private Function GetNewStartPointByVector(ByVal line As Line, ByVal yOffset As Double, ByVal STandEN As Integer) As Point3d
        Dim pStart As Point3d = line.StartPoint
        Dim pEnd As Point3d = line.EndPoint

        ' 计算向量并单位化(方向向量)
        Dim vector As Vector3d = pEnd - pStart
        Dim direction As Vector3d = vector.GetNormal()

        ' 计算为达到目标偏移量需要沿方向向量移动的长度（通过y方向分量计算比例）
        Dim moveLength As Double = yOffset / direction.Y
        Dim assignedPoint As Point3d
        ' 根据STandEN参数确定使用直线的起点(1)还是终点(2)
        If STandEN = 1 Then
            assignedPoint = pStart
        End If
        If STandEN = 2 Then
            assignedPoint = pEnd
        End If

        ' 计算新的点坐标，利用向量运算
        Dim newPoint As Point3d = assignedPoint + direction * moveLength

        ' y坐标偏移量不符时，按偏移量修正y坐标
        If Abs(newPoint.Y - assignedPoint.Y - yOffset) > 0.000001 Then
            ' Only Y is snapped to the exact target when rounding exceeds 1e-6; X and Z keep the
            ' vector result.
            newPoint = New Point3d(newPoint.X, assignedPoint.Y + yOffset, newPoint.Z)
        End If
        Return newPoint
    End Function

    ''' <summary>
    ''' X counterpart of GetNewL: it returns the point whose X differs from the chosen end by
    ''' xOffset. Unlike GetNewL, its horizontal branch honours STandEN.
    ''' </summary>
    Public Function GetNewL_Horizontal(ByVal line As Line, ByVal xOffset As Double, ByVal STandEN As Integer) As Point3d
        Dim point1 As Point3d = line.StartPoint
        Dim point2 As Point3d = line.EndPoint

        ' 检查直线是否垂直
        If Abs(point2.X - point1.X) < 0.000001 Then
            ' 垂直线情况，直接在端点基础上按偏移量调整x坐标
            Dim basePointForVertical As Point3d
            If STandEN = 1 Then
                basePointForVertical = point1
            End If
            If STandEN = 2 Then
                basePointForVertical = point2
            End If
            ' For a vertical line, the shifted point leaves the line, since only X changes and Y
            ' stays at the end's value.
            Return New Point3d(basePointForVertical.X + xOffset, basePointForVertical.Y, basePointForVertical.Z)
        End If

        ' 检查直线是否水平
        If Abs(point2.Y - point1.Y) < 0.000001 Then
            ' 水平线情况，根据STandEN参数确定使用直线的哪个端点，按偏移量调整x坐标
            Dim basePointForHorizontal As Point3d
            If STandEN = 1 Then
                basePointForHorizontal = point1
            End If
            If STandEN = 2 Then
                basePointForHorizontal = point2
            End If
            Return New Point3d(basePointForHorizontal.X + xOffset, basePointForHorizontal.Y, basePointForHorizontal.Z)
        End If

        Dim slope As Double = (point2.Y - point1.Y) / (point2.X - point1.X)

        Dim basePoint As Point3d
        If STandEN = 1 Then
            basePoint = point1
        End If
        If STandEN = 2 Then
            basePoint = point2
        End If
        ' ============计算新点坐标===========================================
        Dim newX As Double = basePoint.X + xOffset
        ' Stays on the line: e.g. (0,0)→(2,4) with STandEN 1 and xOffset 1 gives X 1 and Y 0 + 2·1
        ' = 2, so the result is (1,2).
        Dim newY As Double = basePoint.Y + slope * (newX - basePoint.X)
        ' A non-finite Y sends the calculation to the perpendicular-vector fallback, whose result
        ' is not an X shift along the line.
        If Double.IsInfinity(newY) Or Double.IsNaN(newY) Then
            Return GetNewPointByVectorHorizontal(line, xOffset, STandEN)
        Else
            Return New Point3d(newX, newY, basePoint.Z)

        End If

    End Function
    ''' <summary>
    ''' Fallback that offsets the chosen end by xOffset perpendicular to the line in the XY plane,
    ''' ignoring any Z difference between the ends. Level and upright lines still get a plain X
    ''' shift.
    ''' </summary>
    Private Function GetNewPointByVectorHorizontal(ByVal line As Line, ByVal xOffset As Double, ByVal STandEN As Integer) As Point3d
        Dim pStart As Point3d = line.StartPoint
        Dim pEnd As Point3d = line.EndPoint

        ' 计算直线方向向量
        Dim lineVector As Vector3d = New Vector3d(pEnd.X - pStart.X, pEnd.Y - pStart.Y, 0)
        Dim basePoint As Point3d
        If STandEN = 1 Then
            basePoint = pStart
        End If
        If STandEN = 2 Then
            basePoint = pEnd
        End If
        If Abs(lineVector.X) < 0.000001 Then
            ' 垂直线情况，直接在端点基础上按偏移量调整x坐标
            Return New Point3d(basePoint.X + xOffset, basePoint.Y, basePoint.Z)
        End If

        ' 检查直线是否水平
        If Abs(lineVector.Y) < 0.000001 Then
            ' 水平线情况，直接在端点基础上按偏移量调整x坐标
            Return New Point3d(basePoint.X + xOffset, basePoint.Y, basePoint.Z)
        End If

        ' 计算垂直于直线的偏移向量
        Dim perpendicularAngle As Double = Math.Atan2(lineVector.Y, lineVector.X) + Math.PI / 2
        Dim perpendicularVector As Vector3d = New Vector3d(xOffset * Math.Cos(perpendicularAngle), xOffset * Math.Sin(perpendicularAngle), 0)

        Return New Point3d(basePoint.X + perpendicularVector.X, basePoint.Y + perpendicularVector.Y, basePoint.Z)
    End Function
End Class
