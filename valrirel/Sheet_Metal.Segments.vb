' Computes the geometric offsets used to lay out sheet-metal segments in AutoCAD, and prepares the
' two outline polylines they are measured on. TWO takes two polylines and requires exactly one of
' them to be red. It cleans both with RDVpolyline, aligns their vertex order with ReversePolyline,
' and returns the red one together with the sheet thickness. For each segment, GETYlenght or
' GETYlenght_A turns a coordinate delta into the bend extensions Ylenght1/Ylenght2. GETYstart,
' GETpcbuzheng and GETYend build on these through ByRef arguments, and GETYend needs the Ct values
' that GETYstart sets. ENcc, an input to several of them, is produced by GETcc (fold side from
' direction, depth from GETdeep) or by GETcc_nextArc.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports obmelia.PrileNor
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Sheet_Metal

    ''' <summary>
    ''' Sets PCup (upper side) and PClo (lower side) only when ENcc is negative and exactly one of
    ''' the current and next extensions on that side exceeds 0.1. The value is
    ''' ENcc*tan(atan(Y/len)), which reduces to ENcc*Y/len. It is negated when the current segment
    ''' holds the extension and kept positive when the next one does. For example, Ylenght1=5,
    ''' length=10 and ENcc=-2 give -2*0.5=-1, so PCup=1. In every other case, including an angle of
    ''' exactly 90, the ByRef argument keeps the value the caller passed in.
    ''' </summary>
    Function GETpcbuzheng(ByVal poly As PolyPT, ByVal Ylenght1 As Double, Ylenght2 As Double, NEXTYlenght1 As Double, NEXTYlenght2 As Double, length As Double, nextlenght As Double, ByRef PCup As Double, ByRef PClo As Double, ENcc As Double)

#Region "PCcc波纹根部延长段"
        'Part3:做波纹根部延长段(oLenght:正为内缩)
        '#############上弯
        If Abs(Ylenght1) > 0.1 And Abs(NEXTYlenght1) < 0.1 And ENcc < 0 Then
            ' At 90 degrees there is no slant, so no correction is written.
            If poly.Angle1 = 90 Then

            Else
                Dim radians1 As Double = Atan(Ylenght1 / length)
                Dim 每变少一单位的垂距 = ENcc * System.Math.Tan(radians1)
                PCup = -每变少一单位的垂距
            End If
        End If

        ' Mirror case: only the next segment extends, so its own extension and length set the
        ' slope, and the sign is not flipped.
        If Abs(Ylenght1) < 0.1 And Abs(NEXTYlenght1) > 0.1 And ENcc < 0 Then
            If poly.Angle1 = 90 Then

            Else
                Dim radians1 As Double = Atan(NEXTYlenght1 / nextlenght)
                Dim 每变少一单位的垂距 = ENcc * System.Math.Tan(radians1)
                PCup = 每变少一单位的垂距
            End If
        End If
        '#############下弯
        If Abs(Ylenght2) > 0.1 And Abs(NEXTYlenght2) < 0.1 And ENcc < 0 Then
            If poly.Angle2 = 90 Then

            Else
                Dim radians1 As Double = Atan(Ylenght2 / length)
                Dim 每变少一单位的垂距 = ENcc * System.Math.Tan(radians1)
                PClo = -每变少一单位的垂距
            End If
        End If

        If Abs(Ylenght2) < 0.1 And Abs(NEXTYlenght2) > 0.1 And ENcc < 0 Then
            If poly.Angle2 = 90 Then

            Else
                Dim radians1 As Double = Atan(NEXTYlenght2 / nextlenght)
                Dim 每变少一单位的垂距 = ENcc * System.Math.Tan(radians1)
                PClo = 每变少一单位的垂距
            End If
        End If
#End Region
    End Function

    ''' <summary>
    ''' Returns the first edge's length minus the outward bulge on both bends. It also outputs endH
    ''' (Lenght minus the bend reduction across the full width) and startLe. AngleDT picks the axis:
    ''' 1 and 2 measure along Y, 3 and 4 along X, and each pair uses opposite sides of vertex 0.
    ''' Example: Angle1=Angle2=45, AngleDT=3, start X=10, min X=0, max X=30, Lenght=100. tan(45)=1
    ''' gives outLen1=outLen2=10 and shrink3=shrink4=30, so the result is 80, endH=40 and
    ''' startLe=10. Any other AngleDT leaves all terms at zero.
    ''' </summary>
    Function GETfirst(poly As PolyPT, ByRef endH As Double, ByRef startLe As Double) As Double
        '定义第一条边变长后的长度
        Dim minPt As Point3d = poly.Poly_red.GetPoint3dAt(0) ' 假设0为起始点
        Dim maxPt As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim minPty As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim maxPty As Point3d = poly.Poly_red.GetPoint3dAt(0)

        ' Each axis is tracked independently, so maxPt/minPt and maxPty/minPty may be different
        ' vertices. Only their X or Y component is read later, and on ties the earliest vertex is
        ' kept.
        For i As Integer = 0 To poly.Poly_red.NumberOfVertices - 1
            Dim currentPt As Point3d = poly.Poly_red.GetPoint3dAt(i)
            If currentPt.X > maxPt.X Then
                maxPt = currentPt
            End If
            If currentPt.X < minPt.X Then
                minPt = currentPt
            End If
            If currentPt.Y > maxPty.Y Then
                maxPty = currentPt
            End If
            If currentPt.Y < minPty.Y Then
                minPty = currentPt
            End If
        Next
        '第一个点

        Dim startPt As Point3d = poly.Poly_red.GetPoint3dAt(0)
        '此时默认为角度在第一段较小，外弯时，排除了内缩距离
        Dim rad1 = (90 - poly.Angle1) * (Math.PI / 180)
        ' The slope is measured from the perpendicular, so an angle of 90 gives tan(0)=0 and no
        ' correction, while an angle over 90 gives a negative tangent.
        Dim rad2 = (90 - poly.Angle2) * (Math.PI / 180)
        Dim outLen1 = 0.0
        Dim outLen2 = 0.0
        Dim shrink1 = 0.0
        Dim shrink2 = 0.0
        Dim shrink3 = 0.0
        Dim shrink4 = 0.0
        '第一边前后向下外弯凸起的量，收缩，外弯
        Select Case poly.AngleDT
            Case 3
                outLen1 = (startPt.X - minPt.X) * Math.Tan(rad1)
                outLen2 = (startPt.X - minPt.X) * Math.Tan(rad2)
                shrink1 = (maxPt.X - startPt.X) * Math.Tan(rad1)
                shrink2 = (maxPt.X - startPt.X) * Math.Tan(rad2)
                shrink3 = (maxPt.X - minPt.X) * Math.Tan(rad1)
                shrink4 = (maxPt.X - minPt.X) * Math.Tan(rad2)
            Case 4
                outLen1 = (maxPt.X - startPt.X) * Math.Tan(rad1)
                outLen2 = (maxPt.X - startPt.X) * Math.Tan(rad2)
                shrink1 = (startPt.X - minPt.X) * Math.Tan(rad1)
                shrink2 = (startPt.X - minPt.X) * Math.Tan(rad2)
                ' 在AngleDT = 4时的处理逻辑
                shrink3 = (maxPt.X - minPt.X) * Math.Tan(rad1)
                shrink4 = (maxPt.X - minPt.X) * Math.Tan(rad2)
            Case 1
                outLen1 = (maxPty.Y - startPt.Y) * Math.Tan(rad1)
                outLen2 = (maxPty.Y - startPt.Y) * Math.Tan(rad2)
                shrink1 = (startPt.Y - minPty.Y) * Math.Tan(rad1)
                shrink2 = (startPt.Y - minPty.Y) * Math.Tan(rad2)
                shrink3 = (maxPty.Y - minPty.Y) * Math.Tan(rad1)
                shrink4 = (maxPty.Y - minPty.Y) * Math.Tan(rad2)

            Case 2
                outLen1 = (startPt.Y - minPty.Y) * Math.Tan(rad1)
                outLen2 = (startPt.Y - minPty.Y) * Math.Tan(rad2)
                shrink1 = (maxPty.Y - startPt.Y) * Math.Tan(rad1)
                shrink2 = (maxPty.Y - startPt.Y) * Math.Tan(rad2)
                shrink3 = (maxPty.Y - minPty.Y) * Math.Tan(rad1)
                shrink4 = (maxPty.Y - minPty.Y) * Math.Tan(rad2)
        End Select
        Dim 第一边边长 = poly.Lenght - (outLen1 + outLen2)

        ' endH always uses the full extent (max minus min) on the chosen axis, whichever direction
        ' AngleDT points.
        endH = poly.Lenght - (shrink3 + shrink4)
        '如果为负数，输出内缩外弯长度，startLe
        If rad1 < 0 Then
            ' rad1 is negative only when Angle1 exceeds 90. The start then moves inward by
            ' shrink1, which is already negative because of the tangent, so negating it yields a
            ' positive amount.
            startLe = -shrink1
        Else
            startLe = outLen1
        End If
        Return 第一边边长
    End Function

    ''' <summary>
    ''' Same extent scan and outward-bulge subtraction as GETfirst, but only the first-edge length
    ''' is produced. When AngleDT is not 1 to 4, no branch assigns the function name, so VB returns
    ''' its default of 0.
    ''' </summary>
    Function GETfirst_A(poly As PolyPT, ByRef endH As Double) As Double
        '扇形进出公式，同普通，注意收缩系数还要加公差（ENcc + STcc)


        Dim minPt As Point3d = poly.Poly_red.GetPoint3dAt(0) ' 假设0为起始点
        Dim maxPt As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim minPty As Point3d = poly.Poly_red.GetPoint3dAt(0)
        Dim maxPty As Point3d = poly.Poly_red.GetPoint3dAt(0)

        For i As Integer = 0 To poly.Poly_red.NumberOfVertices - 1
            Dim currentPt As Point3d = poly.Poly_red.GetPoint3dAt(i)
            If currentPt.X > maxPt.X Then
                maxPt = currentPt
            End If
            If currentPt.X < minPt.X Then
                minPt = currentPt
            End If
            If currentPt.Y > maxPty.Y Then
                maxPty = currentPt
            End If
            If currentPt.Y < minPty.Y Then
                minPty = currentPt
            End If
        Next
        '第一个点

        Dim startPt As Point3d = poly.Poly_red.GetPoint3dAt(0)
        '此时默认为角度在第一段较小，外弯时，排除了内缩距离
        Dim rad1 = (90 - poly.Angle1) * (Math.PI / 180)
        Dim rad2 = (90 - poly.Angle2) * (Math.PI / 180)

        If poly.AngleDT = 3 Then
            ' With AngleDT=3, the X span from the minimum vertex to the start point, times both
            ' bend tangents, is taken off Lenght.
            GETfirst_A = poly.Lenght - ((startPt.X - minPt.X) * Math.Tan(rad1) + (startPt.X - minPt.X) * Math.Tan(rad2))
        End If
        If poly.AngleDT = 4 Then
            GETfirst_A = poly.Lenght - ((maxPt.X - startPt.X) * Math.Tan(rad1) + (maxPt.X - startPt.X) * Math.Tan(rad2))
        End If
        If poly.AngleDT = 1 Then
            GETfirst_A = poly.Lenght - ((maxPty.Y - startPt.Y) * Math.Tan(rad1) + (maxPty.Y - startPt.Y) * Math.Tan(rad2))
        End If
        If poly.AngleDT = 2 Then
            GETfirst_A = poly.Lenght - ((startPt.Y - minPty.Y) * Math.Tan(rad1) + (startPt.Y - minPty.Y) * Math.Tan(rad2))
        End If

    End Function
    ''' <summary>
    ''' Assigns Ct1/Ct2 from ENcc by side. If the current segment extends on that side (with or
    ''' without the next one), Ct is -ENcc. If only the next segment extends, Ct is +ENcc. If
    ''' neither does, the ByRef value passes through unchanged.
    ''' </summary>
    Function GETYstart(Ylenght1 As Double, NEXTYlenght1 As Double, Ylenght2 As Double, NEXTYlenght2 As Double, STcc As Double, ENcc As Double,
                       ByRef Ct1 As Double, ByRef Ct2 As Double, ByRef lineStart1 As Point3d, ByRef lineStart2 As Point3d, PClineStart As Point3d, next_bulge As Double)

        'Part2:计算Ct 和lineStart   先不管下个边是内折还是外弯，按照一样的来开始计算
        '如果是上下不一样的折线的话,Ct取大值，lineStart取大值

        '#############上弯
        If Abs(Ylenght1) > 0.1 And Abs(NEXTYlenght1) < 0.1 Then
            Ct1 = -ENcc
        End If

        If Abs(Ylenght1) < 0.1 And Abs(NEXTYlenght1) > 0.1 Then
            Ct1 = ENcc
        End If

        If Abs(Ylenght1) > 0.1 And Abs(NEXTYlenght1) > 0.1 Then
            Ct1 = -ENcc
        End If


        '#############下弯
        If Abs(Ylenght2) > 0.1 And Abs(NEXTYlenght2) < 0.1 Then
            Ct2 = -ENcc
        End If

        If Abs(Ylenght2) < 0.1 And Abs(NEXTYlenght2) > 0.1 Then
            Ct2 = ENcc
        End If

        If Abs(Ylenght2) > 0.1 And Abs(NEXTYlenght2) > 0.1 Then
            Ct2 = -ENcc
        End If
        ' Only a side with an extension has its start X moved to PClineStart.X+STcc. Its Y and the
        ' other side stay as passed in.
        If Abs(Ylenght1) > 0.1 Then
            lineStart1 = New Point3d(PClineStart.X + STcc, lineStart1.Y, 0)
        End If
        If Abs(Ylenght2) > 0.1 Then
            lineStart2 = New Point3d(PClineStart.X + STcc, lineStart2.Y, 0)
        End If

    End Function
    ''' <summary>
    ''' Places the provisional end points. X is PClineStart.X plus the side's Ct. Y drops by
    ''' Ylenght1 for the upper line and rises by Ylenght2 for the lower line. Example:
    ''' PClineStart.X=50, Ct1=-2, lineStart1.Y=10 and Ylenght1=3 give lineEnd1=(48,7).
    ''' </summary>
    Function GETYend(ByRef lineEnd1 As Point3d, ByRef lineEnd2 As Point3d, PClineStart As Point3d, lineStart1 As Point3d, lineStart2 As Point3d, Ct1 As Double, Ct2 As Double, Ylenght1 As Double, Ylenght2 As Double, next_bulge As Double)

#Region "Part4:计算假终点"
        'Part4:计算假终点
        Dim newCt1 = Ct1
        Dim newCt2 = Ct2
        ' When the next segment is an arc and this side has no extension, the end stays at
        ' PClineStart.X instead of being shifted by Ct.
        If next_bulge <> 0 And Abs(Ylenght1) < 0.1 Then
            newCt1 = 0
        End If
        If next_bulge <> 0 And Abs(Ylenght2) < 0.1 Then
            newCt2 = 0
        End If

        lineEnd1 = New Point3d(PClineStart.X + newCt1, (lineStart1.Y - Ylenght1), 0)
        lineEnd2 = New Point3d(PClineStart.X + newCt2, (lineStart2.Y + Ylenght2), 0)

#End Region

    End Function

    ''' <summary>
    ''' Same Y placement as GETYend, but X is always PClineStart.X and the Ct and bulge arguments
    ''' are ignored.
    ''' </summary>
    Function GETYend_A(ByRef lineEnd1 As Point3d, ByRef lineEnd2 As Point3d, PClineStart As Point3d, lineStart1 As Point3d, lineStart2 As Point3d, Ct1 As Double, Ct2 As Double, Ylenght1 As Double, Ylenght2 As Double, next_bulge As Double)

#Region "Part4:计算假终点"
        'Part4:计算假终点

        lineEnd1 = New Point3d(PClineStart.X, (lineStart1.Y - Ylenght1), 0)
        lineEnd2 = New Point3d(PClineStart.X, (lineStart2.Y + Ylenght2), 0)

#End Region

    End Function

    ''' <summary>
    ''' Converts the segment's coordinate delta into the bend extensions by dividing it by
    ''' tan(Angle). With delta 2 and Angle 45 the result is 2; with Angle 60 it is 2/1.732≈1.155. An
    ''' angle of 90 divides by a very large tangent, giving nearly 0, which the 0.1 thresholds
    ''' elsewhere treat as no extension.
    ''' </summary>
    Function GETYlenght(ST As Point3d, EN As Point3d, poly As PolyPT, ByRef Ylenght1 As Double, ByRef Ylenght2 As Double)


#Region "Part1:计算Ylen "

        'Part1:计算Ylenght1 、Ylenght2 纯粹三角函数计算(前提：给定角度(垂直于直线为90°向下开口为正） ，给定长宽)
        Dim RADy1 = poly.Angle1 * (Math.PI / 180)
        Dim RADy2 = poly.Angle2 * (Math.PI / 180)
        Dim deY1 As Double
        Dim deY2 As Double
        Dim deX1 As Double
        Dim deX2 As Double
        ' When PrecisionINL is -1, deltas are rounded to one decimal more than Precision;
        ' otherwise they are rounded to 5 places.
        If PrecisionINL = -1 Then
            deY1 = Math.Round(ST.Y - EN.Y, Precision + 1)
            deY2 = Math.Round(EN.Y - ST.Y, Precision + 1)
            deX1 = Math.Round(EN.X - ST.X, Precision + 1)
            deX2 = Math.Round(ST.X - EN.X, Precision + 1)
        Else
            deY1 = Math.Round(ST.Y - EN.Y, 5)
            deY2 = Math.Round(EN.Y - ST.Y, 5)
            deX1 = Math.Round(EN.X - ST.X, 5)
            deX2 = Math.Round(ST.X - EN.X, 5)
        End If
        '计算弯折向下伸出量
        '##################情况2：计算本段与下段由于边孔补偿量，使直线（其实是断线）外移后，接的外弯弯折弧的起始坐标点lineSTart1\2#################
        '此时是把直线的到达圆弧的极限起始点当作直线点，
        If poly.AngleDT = 1 Then
            ' AngleDT selects which delta is used and its sign: 1 uses ST.Y-EN.Y, 2 uses
            ' EN.Y-ST.Y, 3 uses EN.X-ST.X and 4 uses ST.X-EN.X. Any other value leaves both
            ' outputs untouched.
            Ylenght1 = deY1 / System.Math.Tan(RADy1)
            Ylenght2 = deY1 / System.Math.Tan(RADy2)
        End If

        If poly.AngleDT = 2 Then
            Ylenght1 = deY2 / System.Math.Tan(RADy1)
            Ylenght2 = deY2 / System.Math.Tan(RADy2)
        End If

        If poly.AngleDT = 3 Then
            Ylenght1 = deX1 / System.Math.Tan(RADy1)
            Ylenght2 = deX1 / System.Math.Tan(RADy2)
        End If

        If poly.AngleDT = 4 Then
            Ylenght1 = deX2 / System.Math.Tan(RADy1)
            Ylenght2 = deX2 / System.Math.Tan(RADy2)
        End If
#End Region
    End Function
    ''' <summary>
    ''' Like GETYlenght, but first pushes the delta away from zero by ENcc+STcc, adding the sum to a
    ''' positive delta and subtracting it from a negative one. Example: deY1=-4, ENcc+STcc=1 and
    ''' Angle 45 give -5. A zero delta skips its branch, so the outputs keep their incoming values.
    ''' </summary>
    Function GETYlenght_A(ST As Point3d, EN As Point3d, poly As PolyPT, ByRef Ylenght1 As Double, ByRef Ylenght2 As Double, ENcc As Double, STcc As Double)
        '扇形收边长度公式，减去了第一段边的收边距离和第二段边的收边距离
#Region "Part1:计算Ylen "

        'Part1:计算Ylenght1 、Ylenght2 纯粹三角函数计算(前提：给定角度(垂直于直线为90°向下开口为正） ，给定长宽)
        Dim RADy1 = poly.Angle1 * (Math.PI / 180)
        Dim RADy2 = poly.Angle2 * (Math.PI / 180)
        Dim deY1 As Double
        Dim deY2 As Double
        Dim deX1 As Double
        Dim deX2 As Double
        If PrecisionINL = -1 Then
            deY1 = Math.Round(ST.Y - EN.Y, Precision + 1)
            deY2 = Math.Round(EN.Y - ST.Y, Precision + 1)
            deX1 = Math.Round(EN.X - ST.X, Precision + 1)
            deX2 = Math.Round(ST.X - EN.X, Precision + 1)
        Else
            deY1 = Math.Round(ST.Y - EN.Y, 5)
            deY2 = Math.Round(EN.Y - ST.Y, 5)
            deX1 = Math.Round(EN.X - ST.X, 5)
            deX2 = Math.Round(ST.X - EN.X, 5)
        End If
        '计算弯折向下伸出量
        '##################情况2：计算本段与下段由于边孔补偿量，使直线（其实是断线）外移后，接的外弯弯折弧的起始坐标点lineSTart1\2#################
        '此时是把直线的到达圆弧的极限起始点当作直线点，
        If poly.AngleDT = 1 And deY1 <> 0 Then
            If deY1 > 0 Then
                Ylenght1 = (deY1 + (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deY1 + (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If
            If deY1 < 0 Then
                Ylenght1 = (deY1 - (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deY1 - (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If

        End If

        If poly.AngleDT = 2 And deY2 <> 0 Then
            If deY2 > 0 Then
                Ylenght1 = (deY2 + (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deY2 + (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If
            If deY2 < 0 Then
                Ylenght1 = (deY2 - (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deY2 - (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If

        End If

        If poly.AngleDT = 3 And deX1 <> 0 Then
            If deX1 > 0 Then
                Ylenght1 = (deX1 + (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deX1 + (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If
            If deX1 < 0 Then
                Ylenght1 = (deX1 - (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deX1 - (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If

        End If

        If poly.AngleDT = 4 And deX2 <> 0 Then
            If deX2 > 0 Then
                Ylenght1 = (deX2 + (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deX2 + (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If
            If deX2 < 0 Then
                Ylenght1 = (deX2 - (ENcc + STcc)) / System.Math.Tan(RADy1)
                Ylenght2 = (deX2 - (ENcc + STcc)) / System.Math.Tan(RADy2)
            End If

        End If
#End Region
    End Function



    ''' <summary>
    ''' Derives ENcc from the corner at EN, formed by red vertex i-1, EN and white vertex i, so i
    ''' must be at least 1. The interior angle is 180 minus the turn angle, its offset from 90 is
    ''' taken, and ENcc becomes STntl*tan(offset). ENcc is made negative when the interior angle is
    ''' below 90. Example: a turn of 60 gives interior 120, offset 30, and ENcc=STntl*0.577. A turn
    ''' of 120 gives the same size with the opposite sign.
    ''' </summary>
    Function GETcc_nextArc(POLY As PolyPT, ByRef ENcc As Double, EN As Point3d, i As Integer, STntl As Double)
        Dim endangle = 0.0
        Dim str = "无"
        direction(POLY.Poly_red.GetPoint3dAt(i - 1), EN, POLY.Poly_white.GetPoint3dAt(i), endangle, str)
        Dim 内折外弯 = 0.0
        If 180 - endangle > 90 Then
            内折外弯 = 180 - endangle - 90
        End If
        If 180 - endangle < 90 Then
            内折外弯 = 90 - (180 - endangle)
        End If
        ENcc = STntl * Math.Tan(内折外弯 * Math.PI / 180)
        If 180 - endangle < 90 Then
            ENcc = -ENcc
        End If
        ' Because direction rounds to 2 decimals, an exact right angle is detected here and forced
        ' to 0.
        If 180 - endangle = 90 Then
            ENcc = 0
        End If
    End Function


    ''' <summary>
    ''' Computes the fold compensation ENcc for one edge. Any deepen line whose endpoints match
    ''' EN1-EN2 in either direction supplies a depth through GETdeep, and the last match wins. The
    ''' offset is d = angleN1/tan((180-angle)/2). Example: angle 90, RMthickness 0.5, no depth and
    ''' "左折" give d=0.5 and ENcc=-0.5. If neither M201 nor M304 is set, ENcc is left unchanged; if
    ''' both are set, the M304 rule runs last and wins.
    ''' </summary>
    Function GETcc(turn As String, angle As Double, ByRef ENcc As Double, thickness As Double, RMthickness As Double, deepen As List(Of Line), EN1 As Point3d, EN2 As Point3d, ByRef DEEplayer As Integer)
        Dim deep = 0.0
        For Each line In deepen
            Dim Dst = line.StartPoint
            If Gpt(EN1, EN2, line.StartPoint, line.EndPoint) Then
                deep = GETdeep(line.ColorIndex, DEEplayer)
            End If
        Next

        Dim angleN = (180 - angle) / 2 * (Math.PI / 180)
        Dim angleN1 As Double
        ' The offset height is measured from a different face depending on the fold side:
        ' RMthickness plus depth for "左折", the remaining thickness for "右折". Any other turn text
        ' leaves it at 0.
        If turn = "左折" Then
            angleN1 = RMthickness + deep
        End If
        If turn = "右折" Then
            angleN1 = thickness - RMthickness - deep
        End If
        Dim d = angleN1 / Math.Tan(angleN)


        If M201 Then
            If turn = "左折" Then
                ENcc = -d
            End If
            If turn = "右折" Then
                ENcc = d
            End If
        End If
        If M304 Then
            If turn = "左折" Then
                ENcc = -d
            End If
            If turn = "右折" Then
                ' Under M304, a "右折" fold uses the fixed M304bz value instead of the computed d.
                ENcc = M304bz
            End If
        End If
    End Function
    ''' <summary>
    ''' Maps a line colour to one of three configured depth levels read through GT.GETdouble. It
    ''' checks in order 1, 2, 3, and the first matching index wins and sets DEEplayer. The colour
    ''' keys are stored as Integer, so their values are converted on assignment. With no match the
    ''' function returns 0 and DEEplayer stays unchanged.
    ''' </summary>
    Function GETdeep(DColor As Integer, ByRef DEEplayer As Integer) As Double
        Dim D1 As Integer = GT.GETdouble("Page6", "Deepen", "Deepen1")
        Dim D2 As Integer = GT.GETdouble("Page6", "Deepen", "Deepen2")
        Dim D3 As Integer = GT.GETdouble("Page6", "Deepen", "Deepen3")
        Dim v1 = GT.GETdouble("Page6", "Deepen", "Value1")
        Dim v2 = GT.GETdouble("Page6", "Deepen", "Value2")
        Dim v3 = GT.GETdouble("Page6", "Deepen", "Value3")
        If DColor = D1 Then
            DEEplayer = 1
            Return v1
        ElseIf DColor = D2 Then
            DEEplayer = 2
            Return v2
        ElseIf DColor = D3 Then
            DEEplayer = 3
            Return v3
        End If
    End Function


    ''' <summary>
    ''' Returns True when segment st-en coincides with pt1-pt2 in either orientation, within 0.01 on
    ''' X and on Y. Z is not compared.
    ''' </summary>
    Function Gpt(pt1 As Point3d, pt2 As Point3d, st As Point3d, en As Point3d) As Boolean
        If (Abs(st.X - pt1.X) < 0.01 And Abs(st.Y - pt1.Y) < 0.01) And (Abs(en.X - pt2.X) < 0.01 And Abs(en.Y - pt2.Y) < 0.01) Then
            Return True
        ElseIf (Abs(st.X - pt2.X) < 0.01 And Abs(st.Y - pt2.Y) < 0.01) And (Abs(en.X - pt1.X) < 0.01 And Abs(en.Y - pt1.Y) < 0.01) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Reports the turn at p1 between p0→p1 and p1→p2. The angle is in degrees, rounded to 2
    ''' places: 0 means straight on and 180 a full reversal. A positive cross product
    ''' (counter-clockwise) yields "左折". Zero, meaning collinear, falls to "右折" together with
    ''' clockwise turns.
    ''' </summary>
    Function direction(p0 As Point3d, p1 As Point3d, p2 As Point3d, ByRef angle As Double, ByRef turn As String)

#Region "Part 3 : 左折还是右折"
        ' 将点转换为向量
        Dim v1 As New Vector3d(p1.X - p0.X, p1.Y - p0.Y, 0)
        Dim v2 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
        Dim 向量长1 = v1.Length
        Dim 向量长2 = v2.Length

        '计算点积
        Dim dotProduct As Double = v1.DotProduct(v2) / (向量长1 * 向量长2)
        dotProduct = Math.Max(-1.0, Math.Min(1.0, dotProduct))
        ' 避免浮点精度问题，将点积值限制在 -1.0 到 1.0 之间
        Dim cosineTheta = dotProduct
        Dim theta As Double = Math.Acos(cosineTheta)
        Dim angleDegrees = Math.Round(theta * (180 / Math.PI), 2)
        angle = angleDegrees
        ' 计算叉积的 z 分量来确定转角方向
        Dim crossProductZ As Double = (v1.X * v2.Y) - (v1.Y * v2.X)
        turn = If(crossProductZ > 0, "左折", "右折")

#End Region

    End Function
    ''' <summary>
    ''' Pairs the surface polyline (colour index 1) with its offset copy. It stops with a message
    ''' and returns Nothing unless exactly one of the two is red and, after duplicate removal, both
    ''' have the same vertex count. On those early exits, poly, polyA and thickness keep their
    ''' incoming values. Otherwise it returns the red polyline as poly, with polyA aligned to it,
    ''' and thickness as the distance between their first vertices rounded to 3 places.
    ''' </summary>
    Function TWO(poly1 As Polyline, poly2 As Polyline, ByRef thickness As Double, ed As Editor, ByRef poly As Polyline, ByRef polyA As Polyline)
        If poly1.Color.ColorIndex <> 1 And poly2.Color.ColorIndex <> 1 Then
            ed.WriteMessage(vbLf & "未识别到表面，请将表面颜色改为红色" & vbLf)
            Return Nothing
        End If
        If poly1.Color.ColorIndex = 1 And poly2.Color.ColorIndex = 1 Then
            ed.WriteMessage(vbLf & "无法确定表面， 仅表面颜色改为红色即可" & vbLf)
            Return Nothing
        End If
        '删除重合的点，文字，标线  复制一个
        Dim RDVpolyline1 = RDVpolyline(poly1)
        Dim RDVpolyline2 = RDVpolyline(poly2)


        '判断polyline1点的顺序与集合相同
        Dim isPoly1 As Boolean = True
        If RDVpolyline1.NumberOfVertices = RDVpolyline2.NumberOfVertices Then
            For i As Integer = 0 To RDVpolyline1.NumberOfVertices - 2 '最后一个点没有bulge
                Dim vertex1 As Point3d = RDVpolyline1.GetPoint3dAt(i)
                Dim vertex11 As Point3d = RDVpolyline1.GetPoint3dAt(i + 1)
                Dim vertex2 As Point3d = RDVpolyline2.GetPoint3dAt(i)
                Dim vertex22 As Point3d = RDVpolyline2.GetPoint3dAt(i + 1)


                Dim Directionvector1 As Vector3d = (vertex11 - vertex1)
                Dim Directionvector2 As Vector3d = (vertex22 - vertex2)
                Dim Directionvector3 = Directionvector1.GetNormal()
                Dim Directionvector4 = Directionvector2.GetNormal()
                ' Both directions are unit vectors, so a difference below 0.1 means the segments
                ' are within about 5.7 degrees of each other.
                Dim length = (Directionvector3 - Directionvector4).Length
                Dim jiaodu = 0.1
                Dim Issamedirection As Boolean
                If length < jiaodu Then
                    Issamedirection = True
                Else
                    Issamedirection = False
                End If
                ' Only straight segments of the first polyline decide the order. One mismatch is
                ' enough to treat it as running opposite and reverse it.
                If RDVpolyline1.GetBulgeAt(i) = 0 AndAlso Issamedirection = False Then
                    isPoly1 = False
                    Exit For
                End If
            Next
        Else
            ed.WriteMessage(vbLf & "图形不合理，请重新绘制或重新偏移材料厚度" & vbLf)
            Return Nothing
        End If
        '如果点的顺序相同,不需要移动
        '判断PLYline1与2的0号点为start点，然后找到1号点的上一个（下一个）点为endpoint,判断1号点是不是固定方向，如果是且为第1个区域，则与其他线都同向，必须是右下角，如果是顺时针也必须是右下角，逆时针则在左上角
        Dim reversePolyline1 = RDVpolyline1
        If isPoly1 = False Then
            reversePolyline1 = ReversePolyline(RDVpolyline1)
        End If

        Dim startPolyline1 As Point3d = reversePolyline1.GetPoint3dAt(0)
        Dim nextPpolyline1 As Point3d = reversePolyline1.GetPoint3dAt(1)
        Dim startPolyline2 As Point3d = RDVpolyline2.GetPoint3dAt(0)
        Dim nextPpolyline2 As Point3d = RDVpolyline2.GetPoint3dAt(1)

        Dim vector1 As Vector3d = nextPpolyline1 - startPolyline1 'zb东南西北左上
        Dim vector2 As Vector3d = nextPpolyline2 - startPolyline2 'za东南西北左上
        Dim vector3 As Vector3d = startPolyline2 - startPolyline1
        Dim vector4 As Vector3d = startPolyline1 - startPolyline2
        ' The sign says which side of each polyline's first segment the other polyline's start
        ' point lies on; negative means the right-hand side.
        Dim crossProduct1_3 As Double = vector1.X * vector3.Y - vector1.Y * vector3.X
        Dim crossProduct2_4 As Double = vector2.X * vector4.Y - vector2.Y * vector4.X


        '如果颜色为红且向量的叉乘为顺时针，那么就保留正，且作始终点
            If reversePolyline1.Color.ColorIndex = 1 Then
                If crossProduct2_4 < 0 Then
                    poly = reversePolyline1
                    polyA = RDVpolyline2

                Else
                    poly = ReversePolyline(reversePolyline1)
                    polyA = ReversePolyline(RDVpolyline2)
                End If
            End If
            If RDVpolyline2.Color.ColorIndex = 1 Then
                If crossProduct1_3 < 0 Then
                    poly = RDVpolyline2
                    polyA = reversePolyline1
                Else

                    poly = ReversePolyline(RDVpolyline2)
                    polyA = ReversePolyline(reversePolyline1)

                End If
            End If


        '上方向则反转集合，设置集合LIST（POINT3d)，找到集合与集合List的最小长度点作为起始点旋转，都是顺时针，
        Dim line1 = New Line(poly.GetPoint3dAt(0), polyA.GetPoint3dAt(0))
        thickness = Round(line1.Length, 3)
        Return poly
    End Function

    ''' <summary>
    ''' Drops consecutive vertices whose coordinates round to the same 0.01 grid. For example, X
    ''' values 1.004 and 0.998 both key to 1. Of each clashing pair, an arc vertex beats a straight
    ''' one and the larger bulge magnitude beats the smaller; otherwise the earlier vertex stays.
    ''' The first and last vertices are never compared with each other.
    ''' </summary>
    Function RDVpolyline(polyline As Polyline) As Polyline
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim tolerance As Double = 0.01
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Try
                Dim PTlist As New List(Of Point2d)
                Dim bulgel As New List(Of Double)
                For i As Integer = 0 To polyline.NumberOfVertices - 1
                    PTlist.Add(polyline.GetPoint2dAt(i))
                    bulgel.Add(polyline.GetBulgeAt(i))
                Next
                If PTlist.Count < 2 Then
                    ' With fewer than 2 vertices, when nothing was removed, or on any exception,
                    ' the input object itself is returned rather than a copy.
                    Return polyline
                End If
                Dim reduPT As New List(Of Point2d)
                Dim reduBULGE As New List(Of Double)
                reduPT.Add(PTlist(0))
                reduBULGE.Add(bulgel(0))
                For i As Integer = 1 To PTlist.Count - 1
                    Dim currentPoint As Point2d = PTlist(i)
                    Dim currentBulge As Double = bulgel(i)
                    Dim lastPoint = reduPT(reduPT.Count - 1)
                    Dim lastBulge = reduBULGE(reduBULGE.Count - 1)

                    Dim key As String = $"{Math.Round(currentPoint.X / tolerance) * tolerance},{Math.Round(currentPoint.Y / tolerance) * tolerance}"
                    Dim lastKey As String = $"{Math.Round(lastPoint.X / tolerance) * tolerance},{Math.Round(lastPoint.Y / tolerance) * tolerance}"

                    If key <> lastKey Then
                        reduPT.Add(currentPoint)
                        reduBULGE.Add(currentBulge)
                    Else
                        ' An arc vertex replaces a straight one at the same spot so the arc
                        ' segment is preserved. The reverse case, a straight vertex after an arc,
                        ' keeps the existing arc vertex.
                        If Math.Abs(currentBulge) > 0.0001 And Math.Abs(lastBulge) < 0.0001 Then
                            reduPT(reduPT.Count - 1) = currentPoint
                            reduBULGE(reduBULGE.Count - 1) = currentBulge
                        ElseIf Math.Abs(currentBulge) < 0.0001 And Math.Abs(lastBulge) > 0.0001 Then
                        ElseIf Math.Abs(currentBulge) > 0.0001 And Math.Abs(lastBulge) > 0.0001 Then
                            If Math.Abs(currentBulge) > Math.Abs(lastBulge) Then
                                reduPT(reduPT.Count - 1) = currentPoint
                                reduBULGE(reduBULGE.Count - 1) = currentBulge
                            End If
                        End If
                    End If
                Next
                If reduPT.Count = polyline.NumberOfVertices Then
                    Return polyline
                End If
                ' The rebuilt polyline is not in the database. Only layer, colour, linetype,
                ' linetype scale, lineweight and the closed flag are copied over.
                Dim pl As New Polyline
                For i As Integer = 0 To reduPT.Count - 1
                    pl.AddVertexAt(i, reduPT(i), reduBULGE(i), 0, 0)
                Next
                pl.Layer = polyline.Layer
                pl.Color = polyline.Color
                pl.Linetype = polyline.Linetype
                pl.LinetypeScale = polyline.LinetypeScale
                pl.LineWeight = polyline.LineWeight
                pl.Closed = polyline.Closed
                Return pl
            Catch ex As Exception
                Return polyline
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds a new polyline with the vertices in reverse order. Each vertex takes the negated
    ''' bulge of the segment that ended at it in the original, since traversing the arc backwards
    ''' flips its sign, and its start and end widths are swapped. Example: A,B,C with bulges
    ''' bA,bB,bC become C(-bB), B(-bA), A(-bC). Vertex 0 takes the last segment, which is the
    ''' closing segment of a closed polyline.
    ''' </summary>
    Function ReversePolyline(original As Polyline) As Polyline
        Dim reversed As New Polyline()
        Dim vertexCount As Integer = original.NumberOfVertices

        For i As Integer = vertexCount - 1 To 0 Step -1
            Dim point As Point2d = original.GetPoint2dAt(i)
            Dim bulge As Double
            If i = 0 Then
                bulge = original.GetBulgeAt(vertexCount - 1)
            Else
                bulge = original.GetBulgeAt(i - 1)
            End If

            Dim seg As Integer = If(i = 0, vertexCount - 1, i - 1)
            ' Inserting at the current vertex count appends, so vertices end up in the loop's
            ' descending order.
            reversed.AddVertexAt(reversed.NumberOfVertices, point, -bulge, original.GetEndWidthAt(seg), original.GetStartWidthAt(seg))
        Next

        ' 如果原始多段线是闭合的，设置新段线也是闭合的
        reversed.Closed = original.Closed
        ' Layer, linetype and colour are copied; other properties keep the new polyline's
        ' defaults.
        reversed.Layer = original.Layer
        reversed.Linetype = original.Linetype
        reversed.Color = original.Color

        Return reversed
    End Function
End Class
