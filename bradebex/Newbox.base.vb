' Builds the outer rectangle drawn around a box centred on StartBOX, as AutoCAD lines plus two
' overall dimensions, and returns them for the caller to add to a drawing. base first calls
' getzhedao, which yields a side flag and an outward offset for each of the four sides. It then
' widens the box by those offsets, records each side in AllStpt, and stores the outer corners in
' the class-level Maxbaseplate and Minbaseplate. When poly1_direction is "正横" or "负横", each side
' becomes either one full line or two short end segments. Color, layer and linetype come from the
' side flag, the SM settings and the bulges of the source polylines. getQD separately converts the
' relative position of two points into a quadrant number.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports valrirel

Partial Public Class Newbox

    ''' <summary>
    ''' Returns only the edge lines; the dimensions go into ALLdim, which must already be a list
    ''' because it is only appended to, and AllStpt is replaced outright. Nothing is drawn into a
    ''' database here, so the caller owns every returned entity.
    ''' </summary>
    Private Function base(poly1_direction As String, poly2_direction As String, StartBOX As Point3d, w As Double, h As Double, Quadrant As Integer, TWpoly As TWpoly, TWpoly_RP As TWpoly, poly1_startpoint As Integer, poly2_startpoint As Integer, DIMsize As Double, ByRef AllStpt As AllStpt, ByRef ALLdim As List(Of RotatedDimension)) As List(Of Entity)
        ' Stays empty when poly1_direction is neither "正横" nor "负横", since only that branch adds
        ' lines.
        Dim ALLEntity = New List(Of Entity)()
        ' Side flags filled by getzhedao: 0 gives a plain edge, 1 selects the acColor_PC/ZDB
        ' settings and -1 the acColor_PC_fan/FDB settings.
        Dim p1_left As Double = 0
        Dim p1_right As Double = 0
        Dim p2_top As Double = 0
        Dim p2_bottom As Double = 0
        Dim poly1_Startpt As Integer
        ' These local copies go to getzhedao, while the bulge lookups further down read the
        ' original startpoint and direction parameters.
        poly1_Startpt = poly1_startpoint
        Dim poly2_Startpt As Integer
        poly2_Startpt = poly2_startpoint

        Dim TWpoly1 As TWpoly
        TWpoly1 = TWpoly

        Dim TWpoly_RP1 As TWpoly
        TWpoly_RP1 = TWpoly_RP

        Dim poly1_Dir As String
        poly1_Dir = poly1_direction

        Dim poly2_Dir As String
        poly2_Dir = poly2_direction
        ' Start at the VB default of 0 and are expected to be set by getzhedao as each side's
        ' outward offset.
        Dim RP_left As Double
        Dim RP_right As Double
        Dim RP_top As Double
        Dim RP_bottom As Double

        ' Must run before any use of the p_ flags or RP_ offsets, because every point and style
        ' below is derived from them.
        getzhedao(poly1_Startpt, poly2_Startpt, TWpoly1, TWpoly_RP1, poly1_Dir, poly2_Dir, p1_left, p1_right, p2_top, p2_bottom, RP_left, RP_right, RP_top, RP_bottom, Quadrant)

        ' Rounding to one more digit than SM.Precision keeps tiny floating noise out of the
        ' geometry. Math.Round requires SM.Precision + 1 to lie between 0 and 15.
        RP_left = Math.Round(RP_left, SM.Precision + 1)
        RP_right = Math.Round(RP_right, SM.Precision + 1)
        RP_top = Math.Round(RP_top, SM.Precision + 1)
        RP_bottom = Math.Round(RP_bottom, SM.Precision + 1)

        ' Each Stpt holds the two end points of one side of the unwidened box plus that side's
        ' offset. With StartBOX (0,0), w=300 and h=200, the left side runs from (-150,100) to
        ' (-150,-100).
        Dim stpt_left As New Stpt(New Point3d(StartBOX.X - w / 2, StartBOX.Y + h / 2, 0), New Point3d(StartBOX.X - w / 2, StartBOX.Y - h / 2, 0), RP_left)
        Dim stpt_right As New Stpt(New Point3d(StartBOX.X + w / 2, StartBOX.Y + h / 2, 0), New Point3d(StartBOX.X + w / 2, StartBOX.Y - h / 2, 0), RP_right)
        Dim stpt_top As New Stpt(New Point3d(StartBOX.X - w / 2, StartBOX.Y + h / 2, 0), New Point3d(StartBOX.X + w / 2, StartBOX.Y + h / 2, 0), RP_top)
        Dim stpt_bottom As New Stpt(New Point3d(StartBOX.X - w / 2, StartBOX.Y - h / 2, 0), New Point3d(StartBOX.X + w / 2, StartBOX.Y - h / 2, 0), RP_bottom)

        ' Bundles the four sides with the raw w and h so the caller receives them through the
        ' ByRef parameter.
        AllStpt = New AllStpt(stpt_left, stpt_right, stpt_top, stpt_bottom, w, h)

        ' Bulges are read from TWpoly's outlines, not from TWpoly_RP.
        Dim poly1 As Polyline = TWpoly.outside1
        Dim poly2 As Polyline = TWpoly.outside2

        ' Outer corners include the offsets. With StartBOX (0,0), w=300, h=200, RP_right=10 and
        ' RP_top=5, this gives (160,105).
        Maxbaseplate = New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top, 0) '右上
        Minbaseplate = New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom, 0) '左下

        ' The four side blocks below run in the order bottom, top, left, right, and each has an
        ' NOpc-off part and an NOpc-on part.
        If poly1_direction = "正横" Or poly1_direction = "负横" Then
            '缩小边界 ▁▁▁▁

            If SM.NOpc = False Then
                ' With NOpc off, the bottom side is always one line across the full widened width.
                Dim Bev As Line '内缩线
                Bev = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom, 0))
                ' A flagged side goes on layerName2 and gets a flag color; an unflagged side keeps
                ' its default color on layerName1.
                If p2_bottom <> 0 Then
                    If p2_bottom = 1 Then
                        Bev.ColorIndex = SM.acColor_PC
                    End If
                    If p2_bottom = (-1) Then
                        Bev.ColorIndex = SM.acColor_PC_fan
                    End If
                    ' Checks the poly2 vertex next to the start point, one index up for "负竖" and
                    ' one down for "正竖". The top side swaps these indices, so the index must be a
                    ' valid vertex of poly2.
                    If poly2_direction = "负竖" Then
                        If poly2.GetBulgeAt(poly2_startpoint + 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            ' Setting Color replaces the ColorIndex assigned just above, so an arc
                            ' segment shows in ACI 8 whatever the flag sign. A straight segment
                            ' keeps the flag color and is dashed instead.
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    If poly2_direction = "正竖" Then
                        If poly2.GetBulgeAt(poly2_startpoint - 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    Bev.Layer = SM.layerName2
                Else
                    Bev.Layer = SM.layerName1
                End If
                ALLEntity.Add(Bev)
            End If


            ' With NOpc on, a flagged side is drawn as two segments set in from each corner rather
            ' than as one continuous line.
            If SM.NOpc = True Then
                Dim Bev_plate_bj As Double '边角
                Dim Bev_plate_length As Double '距离
                ' Only the values 1 and -1 assign the inset (bj) and segment length, taken from
                ' the ZDB or FDB settings respectively.
                If p2_bottom <> 0 Then
                    If p2_bottom = (-1) Then
                        Bev_plate_bj = SM.FDBbj
                        Bev_plate_length = SM.FDBlength
                    End If
                    If p2_bottom = 1 Then
                        Bev_plate_bj = SM.ZDBbj
                        Bev_plate_length = SM.ZDBlength
                    End If
                    ' With StartBOX.X=0, w=300, RP_left=RP_right=10, bj=20 and length=50, the left
                    ' piece spans x=-140 to -90 and the right piece spans x=140 to 90.
                    Dim Bev_l = New Line(New Point3d(StartBOX.X - w / 2 - RP_left + Bev_plate_bj, StartBOX.Y - h / 2 - RP_bottom, 0), New Point3d(StartBOX.X - w / 2 - RP_left + Bev_plate_bj + Bev_plate_length, StartBOX.Y - h / 2 - RP_bottom, 0))
                    Dim Bev_R = New Line(New Point3d(StartBOX.X + w / 2 + RP_right - Bev_plate_bj, StartBOX.Y - h / 2 - RP_bottom, 0), New Point3d(StartBOX.X + w / 2 + RP_right - Bev_plate_bj - Bev_plate_length, StartBOX.Y - h / 2 - RP_bottom, 0))
                    If p2_bottom = 1 Then
                        Bev_l.ColorIndex = SM.acColor_PC
                        Bev_R.ColorIndex = SM.acColor_PC
                    End If
                    If p2_bottom = (-1) Then
                        Bev_l.ColorIndex = SM.acColor_PC_fan
                        Bev_R.ColorIndex = SM.acColor_PC_fan
                    End If
                    Bev_l.Layer = SM.layerName2
                    ALLEntity.Add(Bev_l)
                    Bev_R.Layer = SM.layerName2
                    ALLEntity.Add(Bev_R)
                Else
                    ' An unflagged side is a single full line in acColor_JG on layerName1,
                    ' whatever its direction.
                    Dim Bev_b = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom, 0))
                    Bev_b.ColorIndex = SM.acColor_JG
                    Bev_b.Layer = SM.layerName1
                    ALLEntity.Add(Bev_b)
                End If
            End If

            If SM.NOpc = False Then
                Dim Bev As Line '内缩线
                ' The top side uses the same widened width as the bottom, placed at StartBOX.Y +
                ' h/2 + RP_top.
                Bev = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top, 0))

                If p2_top <> 0 Then
                    If p2_top = 1 Then
                        Bev.ColorIndex = SM.acColor_PC
                    End If
                    If p2_top = (-1) Then
                        Bev.ColorIndex = SM.acColor_PC_fan
                    End If
                    ' The bulge indices are the reverse of the bottom side: "负竖" looks at start
                    ' point - 1 and "正竖" at start point + 1.
                    If poly2_direction = "负竖" Then
                        If poly2.GetBulgeAt(poly2_startpoint - 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    If poly2_direction = "正竖" Then
                        If poly2.GetBulgeAt(poly2_startpoint + 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    Bev.Layer = SM.layerName2
                Else
                    Bev.Layer = SM.layerName1
                End If
                ALLEntity.Add(Bev)
            End If


            If SM.NOpc = True Then
                Dim Bev_plate_bj As Double '边角
                Dim Bev_plate_length As Double '距离
                ' Same inset logic as the bottom, but measured along the top side.
                If p2_top <> 0 Then
                    If p2_top = (-1) Then
                        Bev_plate_bj = SM.FDBbj
                        Bev_plate_length = SM.FDBlength
                    End If
                    If p2_top = 1 Then
                        Bev_plate_bj = SM.ZDBbj
                        Bev_plate_length = SM.ZDBlength
                    End If
                    ' Both pieces sit on the top side and point inward from its two ends toward
                    ' the centre.
                    Dim Bev_l = New Line(New Point3d(StartBOX.X - w / 2 - RP_left + Bev_plate_bj, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X - w / 2 - RP_left + Bev_plate_bj + Bev_plate_length, StartBOX.Y + h / 2 + RP_top, 0))
                    Dim Bev_R = New Line(New Point3d(StartBOX.X + w / 2 + RP_right - Bev_plate_bj, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X + w / 2 + RP_right - Bev_plate_bj - Bev_plate_length, StartBOX.Y + h / 2 + RP_top, 0))
                    If p2_top = 1 Then
                        Bev_l.ColorIndex = SM.acColor_PC
                        Bev_R.ColorIndex = SM.acColor_PC
                    End If
                    If p2_top = (-1) Then
                        Bev_l.ColorIndex = SM.acColor_PC_fan
                        Bev_R.ColorIndex = SM.acColor_PC_fan
                    End If
                    Bev_l.Layer = SM.layerName2
                    ALLEntity.Add(Bev_l)
                    Bev_R.Layer = SM.layerName2
                    ALLEntity.Add(Bev_R)
                Else
                    Dim Bev_t = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top, 0))
                    Bev_t.ColorIndex = SM.acColor_JG
                    Bev_t.Layer = SM.layerName1
                    ALLEntity.Add(Bev_t)
                End If
            End If

            If SM.NOpc = False Then
                Dim Bev As Line '内缩线
                ' The left side runs vertically across the full widened height, from the top
                ' offset to the bottom offset.
                Bev = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom, 0))
                If p1_left <> 0 Then
                    If p1_left = 1 Then
                        Bev.ColorIndex = SM.acColor_PC
                    End If
                    If p1_left = (-1) Then
                        Bev.ColorIndex = SM.acColor_PC_fan
                    End If
                    ' For poly1, "正横" checks the vertex before the start point and "负横" the vertex
                    ' after it. The right side uses the opposite indices.
                    If poly1_direction = "正横" Then
                        If poly1.GetBulgeAt(poly1_startpoint - 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    If poly1_direction = "负横" Then
                        If poly1.GetBulgeAt(poly1_startpoint + 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    Bev.Layer = SM.layerName2
                Else
                    Bev.Layer = SM.layerName1
                End If
                ALLEntity.Add(Bev)
            End If
            If SM.NOpc = True Then
                Dim Bev_plate_bj As Double '边角
                Dim Bev_plate_length As Double '距离
                If p1_left <> 0 Then
                    If p1_left = (-1) Then
                        Bev_plate_bj = SM.FDBbj
                        Bev_plate_length = SM.FDBlength
                    End If
                    If p1_left = 1 Then
                        Bev_plate_bj = SM.ZDBbj
                        Bev_plate_length = SM.ZDBlength
                    End If
                    ' Vertical pieces come inward from the top and bottom corners. With
                    ' StartBOX.Y=0, h=200, RP_top=5, bj=20 and length=50, the top piece spans y=85
                    ' to 35.
                    Dim Bev_t = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top - Bev_plate_bj, 0), New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top - Bev_plate_bj - Bev_plate_length, 0))
                    Dim Bev_b = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom + Bev_plate_bj, 0), New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom + Bev_plate_bj + Bev_plate_length, 0))
                    If p1_left = 1 Then
                        Bev_t.ColorIndex = SM.acColor_PC
                        Bev_b.ColorIndex = SM.acColor_PC
                    End If
                    If p1_left = (-1) Then
                        Bev_t.ColorIndex = SM.acColor_PC_fan
                        Bev_b.ColorIndex = SM.acColor_PC_fan
                    End If
                    Bev_t.Layer = SM.layerName2
                    ALLEntity.Add(Bev_t)
                    Bev_b.Layer = SM.layerName2
                    ALLEntity.Add(Bev_b)
                Else
                    Dim Bev_l = New Line(New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y - h / 2 - RP_bottom, 0))
                    Bev_l.ColorIndex = SM.acColor_JG
                    Bev_l.Layer = SM.layerName1
                    ALLEntity.Add(Bev_l)
                End If
            End If


            If SM.NOpc = False Then
                Dim Bev As Line '内缩线
                ' The right side mirrors the left side at StartBOX.X + w/2 + RP_right.
                Bev = New Line(New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom, 0))
                If p1_right <> 0 Then
                    If p1_right = 1 Then
                        Bev.ColorIndex = SM.acColor_PC
                    End If
                    If p1_right = (-1) Then
                        Bev.ColorIndex = SM.acColor_PC_fan
                    End If
                    ' "正横" checks start point + 1 here, which is the reverse of the left side.
                    If poly1_direction = "正横" Then
                        If poly1.GetBulgeAt(poly1_startpoint + 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    If poly1_direction = "负横" Then
                        If poly1.GetBulgeAt(poly1_startpoint - 1) = 0 Then
                            Bev.Linetype = "ACAD_ISO03W100"
                        Else
                            Bev.Color = Color.FromColorIndex(ColorMethod.ByAci, 8)
                        End If
                    End If
                    Bev.Layer = SM.layerName2
                Else
                    Bev.Layer = SM.layerName1
                End If
                ALLEntity.Add(Bev)
            End If
            If SM.NOpc = True Then
                Dim Bev_plate_bj As Double '边角
                Dim Bev_plate_length As Double '距离
                If p1_right <> 0 Then
                    If p1_right = (-1) Then
                        Bev_plate_bj = SM.FDBbj
                        Bev_plate_length = SM.FDBlength
                    End If
                    If p1_right = 1 Then
                        Bev_plate_bj = SM.ZDBbj
                        Bev_plate_length = SM.ZDBlength
                    End If
                    ' The same corner insets as the left side, applied at the right side's x
                    ' position.
                    Dim Bev_t = New Line(New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top - Bev_plate_bj, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top - Bev_plate_bj - Bev_plate_length, 0))
                    Dim Bev_b = New Line(New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom + Bev_plate_bj, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom + Bev_plate_bj + Bev_plate_length, 0))
                    If p1_right = 1 Then
                        Bev_t.ColorIndex = SM.acColor_PC
                        Bev_b.ColorIndex = SM.acColor_PC
                    End If
                    If p1_right = (-1) Then
                        Bev_t.ColorIndex = SM.acColor_PC_fan
                        Bev_b.ColorIndex = SM.acColor_PC_fan
                    End If
                    Bev_t.Layer = SM.layerName2
                    ALLEntity.Add(Bev_t)
                    Bev_b.Layer = SM.layerName2
                    ALLEntity.Add(Bev_b)
                Else
                    ' An unflagged right side is a single full-height line in acColor_JG.
                    Dim Bev_r = New Line(New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 2 + RP_top, 0), New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y - h / 2 - RP_bottom, 0))
                    Bev_r.ColorIndex = SM.acColor_JG
                    Bev_r.Layer = SM.layerName1
                    ALLEntity.Add(Bev_r)
                End If
            End If

        End If
        ' The dimension anchors sit on the widened outline, a third of the way off centre so they
        ' do not pass through the middle. BevPt1 and BevPt2 span w + RP_left + RP_right, and
        ' BevPt3 and BevPt4 span h + RP_top + RP_bottom.
        Dim BevPt1 As New Point3d(StartBOX.X - w / 2 - RP_left, StartBOX.Y + h / 3, 0)
        Dim BevPt2 As New Point3d(StartBOX.X + w / 2 + RP_right, StartBOX.Y + h / 3, 0)
        Dim BevPt3 As New Point3d(StartBOX.X + w / 3, StartBOX.Y - h / 2 - RP_bottom, 0)
        Dim BevPt4 As New Point3d(StartBOX.X + w / 3, StartBOX.Y + h / 2 + RP_top, 0)
        Dim ds As Double
        ' A positive DIMsize sets the scale directly; otherwise the scale comes from the larger
        ' box size. For example, w=300 and h=200 give ds=30.
        If DIMsize > 0 Then '标尺标注
            ds = DIMsize
        Else
            ds = Math.Max(w, h) / 10  '标尺标注
        End If

        Dim BevDim1 As RotatedDimension = New RotatedDimension '标尺标注
        ' Text height is ds/1.8, so ds=30 gives about 16.67 with arrows of about 8.33 from Dimasz
        ' below.
        BevDim1.Dimtxt = ds / 1.8
        '-------------------------------
        BevDim1.XLine1Point = BevPt1
        BevDim1.XLine2Point = BevPt2

        BevDim1.TextPosition = New Point3d((BevPt1.X + BevPt2.X) / 2, BevPt1.Y, 0)
        ' The dimension line passes through the measured points themselves, so no extension lines
        ' are needed.
        BevDim1.DimLinePoint = BevPt1
        BevDim1.Dimasz = BevDim1.Dimtxt / 2
        ' Zero extension beyond the line and zero origin offset keep the dimension tight against
        ' the outline.
        BevDim1.Dimexe = 0
        BevDim1.Dimexo = 0
        '-------------------------------

        Dim BevDim2 As RotatedDimension = New RotatedDimension  '标尺标注
        BevDim2.Dimtxt = ds / 1.8
        '-------------------------------
        BevDim2.XLine1Point = BevPt3
        BevDim2.XLine2Point = BevPt4

        ' The text is centred vertically between the bottom and top anchors.
        BevDim2.TextPosition = New Point3d(BevPt3.X, (BevPt3.Y + BevPt4.Y) / 2, 0)
        BevDim2.DimLinePoint = BevPt3
        BevDim2.Dimasz = BevDim2.Dimtxt / 2
        BevDim2.Dimexe = 0
        BevDim2.Dimexo = 0
        ' A rotation of π/2 makes this dimension measure the vertical distance instead of the
        ' horizontal one.
        BevDim2.Rotation = Math.PI / 2
        '-------------------------------

        ALLdim.Add(BevDim1)
        ' Both dimensions are added whether or not any edge lines were produced.
        ALLdim.Add(BevDim2)

        Return ALLEntity
    End Function

    ''' <summary>
    ''' Returns the quadrant in which back_point lies as seen from outside_point. For example,
    ''' outside (10,10) and back (0,0) give 3, and outside (0,0) and back (10,10) give 1.
    ''' </summary>
    Private Function getQD(outside_point As Point3d, back_point As Point3d) As Double
        Dim QD As Double
        If outside_point.X > back_point.X And outside_point.Y > back_point.Y Then
            QD = 3
        ElseIf outside_point.X > back_point.X And outside_point.Y < back_point.Y Then
            QD = 2
        ElseIf outside_point.X < back_point.X And outside_point.Y > back_point.Y Then
            QD = 4
        ElseIf outside_point.X < back_point.X And outside_point.Y < back_point.Y Then
            QD = 1
        End If
        ' When the X values or the Y values are equal, no branch matches and the Double default of
        ' 0 is returned.
        Return QD
    End Function

End Class
