' Turns a selection of section outlines into paired polylines and works out the bend data that
' later steps use. BOX_FindClosestPolylinesInGroups collects polylines, a table and yellow (ACI 2)
' lines. It pairs the polylines greedily by nearest vertices and hands exactly two pairs to
' Box_polylinePairs. For each pair, GETblock measures the sheet thickness as a perpendicular
' distance, picks the red (ACI 1) outline as the surface, reverses it when needed, and then calls
' Getopen. The gettrun_* helpers classify each corner as a left or right fold from a 2D cross
' product and compute an end offset (endCC). They use the shared fields Thickness, NOpc, paoyu,
' value_K, M201 and M304, which must be set before they run. Matching helpers compare segments
' against target offsets with X and Y swapped, and GETdimStyle_Layer applies a named or fallback
' dimension style.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports bradebex.SoftKey
Imports System.IO.File
Imports System.IO
Imports Autodesk.AutoCAD.Colors

Partial Public Class box111
    Dim KeyPath As String
    Dim mD8 As New D8
    ''' <summary>
    ''' Surface outline for the pair GETblock is working on. It may be a reversed copy made by
    ''' ReversePolyline that is not in the database, and Getopen runs right after it is assigned.
    ''' </summary>
    Public polyline As Polyline = Nothing
    ''' <summary>
    ''' acDoc and acCurDb are fixed when the instance is created; BOX_FindClosestPolylinesInGroups
    ''' reads the active document again instead of using them.
    ''' </summary>
    Public acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
    Public acCurDb As Database = acDoc.Database
    Public acColor_JG As Integer
    Public acColor_PC As Integer
    Public acColor_PC_fan As Integer
    Public acColor_HK As Integer
    Public acColor_KKK As Integer
    Public acColor_DB As Integer
    Public acColor_JD As Integer
    Public acColor_BZWZ As Integer
    Public acColor_BZX As Integer
    Public acColor_CCJX As Integer
    Public acColor_BQ As Integer
    Public Color1 As Integer
    Public Color2 As Integer
    Public Color3 As Integer
    Public F6checkbox1 As String
    Public layerName1 As String
    Public layerName2 As String
    Public layerName3 As String
    Public layerName4 As String
    Public BZPChight As Double
    Public BZJGhight As Double
    Public BZPYhight As Double
    ''' <summary>
    ''' M201 and M304 pick the left-fold offset formula in every gettrun_* method; if both are True,
    ''' the M304 branch runs second and its endCC wins.
    ''' </summary>
    Public M201 As Boolean
    Public M304 As Boolean
    ''' <summary>
    ''' Chooses the bend radius in the gettrun_* methods: True gives Thickness × F15textbox6, False
    ''' gives paoyu.
    ''' </summary>
    Public NOpc As Boolean
    Public Dash As Boolean
    Public paoyu As Double
    ''' <summary>
    ''' Factor applied to the bend radius in the gettrun_* arc-length and offset formulas.
    ''' </summary>
    Public value_K As Double
    Public width As Double
    Public angle1 As Double
    Public angle2 As Double
    Public left_K As String
    Public right_k As String
    Public up_K As String
    Public lower_K As String
    ''' <summary>
    ''' Set from the point picked in BOX_FindClosestPolylinesInGroups before pairing, so GETblock
    ''' can read it later.
    ''' </summary>
    Public startPoint As Point3d
    Private startPoint2 As Point3d
    ''' <summary>
    ''' Recomputed for each pair in GETblock as the perpendicular gap between the two outlines, and
    ''' read by the gettrun_* methods for the radius and the M201 offsets.
    ''' </summary>
    Public Thickness As Double
    Public jiemian_weizhi As Point3d
    Public jiemian_weizhi1 As Point3d
    Public Blue_X As Double
    Public Blue_Y As Double
    ''' <summary>
    ''' Set to 1 just before a valid set of pairs goes to Box_polylinePairs.
    ''' </summary>
    Public GJ As Double
    Public MAXblockH As Double
    Public MAXblockW As Double
    Public grid_start As Point3d
    Public block_H As Double
    Public F15TextBox2 As Double
    Public ALLarea As Double
    Public TEXT_start As Point3d
    Public F15checkbox4 As Boolean
    Public F15checkbox5 As Boolean
    Public F15textbox4 As String
    Public F15textbox5 As String
    Public F15textbox6 As Double
    Public F15textbox7 As Double
    Public F15textbox8 As Double
    ''' <summary>
    ''' Returned as endCC for a 90-degree left fold when M304 is set.
    ''' </summary>
    Public F6TextBox27 As Double
    Public HDPClENGTH As Double
    Public ALLPClength As Double
    Public PCS As String
    ''' <summary>
    ''' Endpoints of each ACI 2 Line found in the latest selection; cleared once a placement point
    ''' is accepted, so each run starts with an empty list.
    ''' </summary>
    Public yellowLine As New List(Of Tuple(Of Point3d, Point3d))
    Public FanKou As String
    Public F15textbox9 As Double
    ''' <summary>
    ''' Bylayer3 decides whether GETdimStyle_Layer writes explicit ACI colors and linetypes onto
    ''' fallback-styled dimensions or ByLayer values.
    ''' </summary>
    Public Bylayer1 As Boolean
    Public Bylayer2 As Boolean
    Public Bylayer3 As Boolean
    Public Bylayer4 As Boolean

    ''图层颜色更改
    Private Function FindAciIndexByRgb(aciColors As Dictionary(Of Integer, Drawing.Color), targetColor As String) As Integer
        ' 将目标颜色字符串转换为 R、G、B 分量
        Dim targetR As Integer = Integer.Parse(targetColor.Split(","c)(0))
        ' Finds the ACI key whose RGB value is closest to an "R,G,B" string. The string must split
        ' into at least three integers; fewer parts throw an index error and non-numeric parts a
        ' FormatException.
        Dim targetG As Integer = Integer.Parse(targetColor.Split(","c)(1))
        Dim targetB As Integer = Integer.Parse(targetColor.Split(","c)(2))

        ' 初始化最小差距为一个很大的值，以便找到最接近的颜色
        Dim minDifference As Double = Double.MaxValue
        ' Stays 0 when the dictionary is empty, so 0 is returned then; on equal distances the
        ' first entry met in dictionary order is kept because the comparison below is strict.
        Dim closestIndex As Integer = 0  ' 默认值，表示最接近的颜色索引

        ' 遍历所有ACI颜色，寻找与目标颜色最接近的一个
        For Each kvp As KeyValuePair(Of Integer, Drawing.Color) In aciColors
            ' 检查是否有完全匹配的颜色
            If kvp.Value.R = targetR AndAlso kvp.Value.G = targetG AndAlso kvp.Value.B = targetB Then
                ' An exact match ends the search at once, skipping the distance work for the
                ' remaining entries.
                Return kvp.Key
            End If

            ' 计算欧几里得距离，用于颜色相似度的判断
            Dim rDiff As Double = CDbl(kvp.Value.R) - CDbl(targetR)
            Dim gDiff As Double = CDbl(kvp.Value.G) - CDbl(targetG)
            Dim bDiff As Double = CDbl(kvp.Value.B) - CDbl(targetB)
            ' Straight RGB distance; for target 250,5,5 and an entry of 255,0,0 it is √(25+25+25)
            ' ≈ 8.66.
            Dim difference As Double = Math.Sqrt(rDiff * rDiff + gDiff * gDiff + bDiff * bDiff)

            ' 如果当前颜色比最小差异更小，则更新最小差异和对应的颜色索引
            If difference < minDifference Then
                minDifference = difference
                closestIndex = kvp.Key
            End If
        Next

        ' 返回最接近的颜色索引
        Return closestIndex
    End Function

    ''' <summary>
    ''' Builds the index-to-RGB table read by FindAciIndexByRgb from a text file whose first line is
    ''' a header and whose other lines hold index,R,G,B.
    ''' </summary>
    Private Function LoadAciColorsFromFile(filePath As String) As Dictionary(Of Integer, Drawing.Color)
        Dim aciColors As New Dictionary(Of Integer, Drawing.Color)

        ' 读取并解析文件内容，将数据存储到字典中
        If Not File.Exists(filePath) Then
            ' Raised before any read, so the caller gets the path in the message instead of a
            ' stream error.
            Throw New FileNotFoundException("ACI颜色文件未找到：" & filePath)
        End If

        Using reader As StreamReader = New StreamReader(filePath)
            ' 跳过标题行
            reader.ReadLine()
            While Not reader.EndOfStream
                Dim line As String() = reader.ReadLine().Split(","c)
                ' Each line needs four integer fields; a blank or short line throws and the whole
                ' load fails. A repeated index overwrites the earlier entry, and FromArgb rejects
                ' components outside 0–255.
                Dim aciIndex As Integer = Convert.ToInt32(line(0))
                Dim r As Integer = Convert.ToInt32(line(1))
                Dim g As Integer = Convert.ToInt32(line(2))
                Dim b As Integer = Convert.ToInt32(line(3))

                ' 创建并存储颜色
                aciColors(aciIndex) = Drawing.Color.FromArgb(r, g, b)
            End While
        End Using

        Return aciColors
    End Function

    ''' <summary>
    ''' Command entry. It asks for a selection and a placement point, sorts the picked entities by
    ''' type, pairs the polylines by nearest vertices, and passes two pairs plus the last table
    ''' found to Box_polylinePairs inside one transaction.
    ''' </summary>
    Public Sub BOX_FindClosestPolylinesInGroups()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim acCurDb As Database = doc.Database

        Dim pso As New PromptSelectionOptions
        pso.MessageForAdding = "请选择材料截面图 " '选择图形
        Dim psr = ed.GetSelection(pso)
        ' Cancel or an empty pick ends here before any transaction is opened.
        If psr.Status <> PromptStatus.OK Then
            ed.WriteMessage("未选择截面图形")
            Exit Sub
        End If
        Dim ppo As New PromptPointOptions("请选择放置位置: ")
        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        If ppr.Status = PromptStatus.OK Then
            startPoint = ppr.Value
            Dim polylines As New List(Of Polyline)
            Dim Text As New List(Of MText)
            Dim GETblocktable As Table = Nothing
            ' Cleared only once a point has been picked, so a cancelled point prompt leaves the
            ' previous yellow lines in place.
            yellowLine.Clear()
            ' 获取选择集中的第一个图块
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                ' Entities are opened read-only, and the collected objects are only valid while
                ' this transaction is open; that is why pairing and Box_polylinePairs run inside
                ' it.
                For Each objId As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)
                    If TypeOf ent Is Polyline Then
                        polylines.Add(CType(ent, Polyline))
                    ElseIf TypeOf ent Is MText Then
                        Text.Add(CType(ent, MText))
                    End If

                    ' With several tables in the selection, the last one enumerated is the one
                    ' kept.
                    If TypeOf ent Is Table Then
                        GETblocktable = CType(ent, Table)
                    End If

                    If TypeOf ent Is Line Then
                        Dim lineEnt As Line = CType(ent, Line)
                        ' Only a line whose own color compares equal to ACI 2 has its endpoints
                        ' recorded.
                        If lineEnt.Color IsNot Nothing AndAlso lineEnt.Color.ColorValue = Color.FromColorIndex(ColorMethod.ByAci, 2).ColorValue Then
                            yellowLine.Add(New Tuple(Of Point3d, Point3d)(lineEnt.StartPoint, lineEnt.EndPoint))
                        End If
                    End If

                Next
            ' Leaving inside the Using block disposes the transaction without Commit, so nothing
            ' opened here is changed.
            If polylines.Count < 2 Then
                ed.WriteMessage("未找到截面图")
                Exit Sub
            End If
            '进行配对
            Dim closestPairs As New List(Of Tuple(Of Polyline, Polyline))()
            ' Greedy pairing: each polyline takes the nearest later polyline by vertex distance,
            ' and that partner is removed so it cannot be paired again.
            For i As Integer = 0 To polylines.Count - 2
                Dim minDist As Double = Double.MaxValue
                Dim closestPoly As Polyline = Nothing
                For j As Integer = i + 1 To polylines.Count - 1
                    Dim dist As Double = FindMinDistanceBetweenPolylines(polylines(i), polylines(j))

                    If dist < minDist Then
                        minDist = dist
                        closestPoly = polylines(j)
                    End If
                Next
                ' closestPoly stays Nothing only when no later polyline is left to compare.
                If closestPoly IsNot Nothing Then
                    closestPairs.Add(New Tuple(Of Polyline, Polyline)(polylines(i), closestPoly))
                    polylines.Remove(closestPoly)
                End If
            Next

            GJ = 1
            ' Exactly two pairs are accepted; any other count reports a message and leaves without
            ' Commit.
            If closestPairs.Count = 2 Then
                Box_polylinePairs(ed, acCurDb, closestPairs, GETblocktable)
            Else
                ed.WriteMessage("请选择合适的截面")
                Exit Sub
            End If
                ' Commit is reached only after Box_polylinePairs returns, so its changes are saved
                ' together.
                tr.Commit()
            End Using
        End If

    End Sub

    '找到polyline的最小距离
    Private Function FindMinDistanceBetweenPolylines(poly1 As Polyline, poly2 As Polyline) As Double
        ' Smallest distance between any vertex of one polyline and any vertex of the other, so
        ' arcs and segment interiors are not measured. For vertices (0,0),(10,0) against
        ' (0,3),(10,5) the result is 3, and a polyline with no vertices leaves Double.MaxValue.
        Dim minDist As Double = Double.MaxValue
        For a As Integer = 0 To poly1.NumberOfVertices - 1
            Dim pt1 As Point3d = poly1.GetPoint3dAt(a)
            For b As Integer = 0 To poly2.NumberOfVertices - 1
                Dim pt2 As Point3d = poly2.GetPoint3dAt(b)
                Dim dist As Double = pt1.DistanceTo(pt2)
                If dist < minDist Then
                    minDist = dist
                End If
            Next
        Next
        Return minDist
    End Function



    ''' <summary>
    ''' For each pair, derives the thickness from the first segments, chooses the red (ACI 1)
    ''' outline as the surface, orients it, then calls Getopen, which reads the polyline and
    ''' Thickness fields. Each polyline needs at least two vertices.
    ''' </summary>
    Public Sub GETblock(ED As Editor, db As Database, closestPairs As List(Of Tuple(Of Polyline, Polyline)))
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim inputPoint3d As New Point3d(startPoint.X, startPoint.Y, 0.0)
            For Each pair As Tuple(Of Polyline, Polyline) In closestPairs
                Dim polyLayer1 As String = pair.Item1.ToString()
                Dim polyColor2 As String = pair.Item2.Color.ToString()

                ' 获取第一个多段线的起始点和终点
                Dim poly1StartPoint As Point3d = pair.Item1.GetPoint3dAt(0)
                ' Only vertices 0 and 1 are used, so the first segment of each outline sets both
                ' thickness and orientation.
                Dim poly1EndPoint As Point3d = pair.Item1.GetPoint3dAt(1)

                ' 获取第二个多段线的起始点和终点
                Dim poly2StartPoint As Point3d = pair.Item2.GetPoint3dAt(0)
                Dim poly2EndPoint As Point3d = pair.Item2.GetPoint3dAt(1)

                '计算厚度
                Dim vector1 As Vector3d = poly1EndPoint - poly1StartPoint
                Dim vector2 As Vector3d = poly2EndPoint - poly2StartPoint
                Dim vector3 As Vector3d = poly2StartPoint - poly1StartPoint
                Dim vector4 As Vector3d = poly1StartPoint - poly2StartPoint
                ' 法线方向
                Dim cross1 As Double = vector1.X * vector3.Y - vector1.Y * vector3.X
                ' cross1 is the Z of Item1's first segment crossed with the vector to Item2's
                ' start, positive when Item2 starts to its left; cross2 is the same test from
                ' Item2 toward Item1. For a segment (0,0)–(10,0) and the other start at (0,2),
                ' cross1 = 10·2 − 0·0 = 20.
                Dim cross2 As Double = vector2.X * vector4.Y - vector2.Y * vector4.X
                Dim vector5 As Vector3d = poly2StartPoint - poly1StartPoint
                ' |v1 × v5| / |v1| is the distance from Item2's start to the line through Item1's
                ' first segment; with v1 = (10,0,0) and v5 = (0,2,0) the cross product has length
                ' 20, so Thickness = 20 / 10 = 2.
                Dim vector6 As Vector3d = vector1.CrossProduct(vector5)
                ' Thickness标量
                Thickness = vector6.Length / vector1.Length


                ' Reset per pair so a pair with no red outline cannot reuse the previous pair's
                ' surface.
                polyline = Nothing
                ' A red outline is kept as drawn when its partner lies on the positive side of the
                ' cross test; otherwise a reversed copy is used, so the surface always runs the
                ' same way relative to its partner.
                If pair.Item1.Color.ColorIndex = 1 Then
                    If cross2 > 0 Then
                        polyline = pair.Item1
                    Else
                        polyline = ReversePolyline(pair.Item1)
                    End If
                End If

                ' Checked after Item1, so if both outlines are red, Item2 is the surface.
                If pair.Item2.Color.ColorIndex = 1 Then
                    If cross1 > 0 Then
                        polyline = pair.Item2
                    Else
                        polyline = ReversePolyline(pair.Item2)
                    End If
                End If

                ' Stops the whole loop without Commit; pairs earlier in the list have already been
                ' through Getopen.
                If pair.Item1.Color.ColorIndex <> 1 And pair.Item2.Color.ColorIndex <> 1 Then
                    ED.WriteMessage(vbLf & "未识别到表面，请将表面颜色改为红色" & vbLf)
                    Exit Sub
                End If

                ' Called once per pair, in list order, after polyline and Thickness are set for
                ' that pair.
                Getopen()
            Next
            tr.Commit()
        End Using
    End Sub

    '多段线反向
    Private Function ReversePolyline(original As Polyline) As Polyline
        ' 创建新的多段线对象以存储反转后的顶点
        Dim reversedPolyline As New Polyline()
        ' Builds a new polyline, not added to any database, that walks the original's vertices
        ' backwards, carrying each segment's arc and widths with it.
        Dim nverts As Integer = original.NumberOfVertices

        ' 遍历原始多段线的顶点，按顺序反向添加到新的多段线中
        For i As Integer = nverts - 1 To 0 Step -1
            ' New vertex k comes from original vertex nverts−1−k; the segment leaving it in the
            ' new order is the original segment ending there, numbered i−1.
            Dim pt As Point2d = original.GetPoint2dAt(i)
            '读取 Bulge 值：Bulge 定义了从当前顶点到下一个顶点的弧度。因此，对于每个顶点索引 i，我们需要获取的是从 i 到 i+1 的弧段 Bulge 值。但是，由于新顶点的顺序是反向的，我们需要考虑从下一个顶点（i+1）到当前顶点（i）的弧段。
            '代码中的 GetBulgeAt 方法：原代码中的行 bulge = original.GetBulgeAt(i + 1) 会导致超出范围的错误。正确的做法是从原始多段线中获取与新顶点顺序相反的 Bulge 值。
            Dim bulge As Double
            ' For original vertex 0 the incoming segment is the closing one, stored at the last
            ' vertex; with nverts = 3 the segments read are 1, 0, then 2.
            If i = 0 Then
                bulge = original.GetBulgeAt(nverts - 1) ' 获取第一个顶点的 Bulge 值
            Else
                bulge = original.GetBulgeAt(i - 1) ' 获取当前顶点的 Bulge 值
            End If

            Dim seg As Integer = If(i = 0, nverts - 1, i - 1)
            ' The bulge is negated because the arc is now walked the other way, and start and end
            ' widths swap for the same reason.
            reversedPolyline.AddVertexAt(reversedPolyline.NumberOfVertices, pt, -bulge, original.GetEndWidthAt(seg), original.GetStartWidthAt(seg))


        Next

        ' 保持原多段线的闭合状态和其他属性
        reversedPolyline.Closed = original.Closed
        ' Only closure, layer, linetype and color are copied; every other property keeps the new
        ' object's default.
        reversedPolyline.Layer = original.Layer
        reversedPolyline.Linetype = original.Linetype
        reversedPolyline.Color = original.Color

        Return reversedPolyline
    End Function

    ''' <summary>
    ''' Inclusive bounding-box test: the point passes when its X and Y lie between the ends, with no
    ''' collinearity check or tolerance, so for (0,0)–(10,10) the point (10,0) also returns True.
    ''' </summary>
    Private Function IsPointOnLineSegment(startPoint As Point3d, endPoint As Point3d, pt As Point3d) As Boolean
        Dim isPointOnline As Boolean

        If pt.X >= Math.Min(startPoint.X, endPoint.X) And pt.X <= Math.Max(startPoint.X, endPoint.X) _
            And pt.Y >= Math.Min(startPoint.Y, endPoint.Y) And pt.Y <= Math.Max(startPoint.Y, endPoint.Y) Then
            isPointOnline = True
        Else
            isPointOnline = False
        End If
        Return isPointOnline
    End Function

    ''' <summary>
    ''' Collinearity and range test with a fixed 0.001 limit on the cross product.
    ''' </summary>
    Private Function IsPointOnSegment1(point As Point3d, segmentStart As Point3d, segmentEnd As Point3d) As Boolean
        Dim tolerance As Double = 0.001 ' 绝对容差

        Dim isPointOnTheSegment As Boolean
        Dim lineSegment As Vector3d = segmentEnd - segmentStart
        Dim pointVector As Vector3d = point - segmentStart

        ' 检查点是否在线段上
        Dim crossProduct As Vector3d = lineSegment.CrossProduct(pointVector)
        ' The cross product's length is the segment length times the point's distance from the
        ' line, so the allowed offset shrinks as the segment grows; for a 10-unit segment it is
        ' 0.0001.
        If crossProduct.Length > tolerance Then
            isPointOnTheSegment = False
            Return isPointOnTheSegment ' 不在线段直线上
        End If

        Dim dotProduct As Double = pointVector.DotProduct(lineSegment)
        ' The dot product is the projection times the segment length, so a value from 0 to length²
        ' puts the foot of the point between the ends; for (0,0)–(10,0) and point (5,0) it is 50,
        ' inside 0..100.
        If dotProduct < 0 OrElse dotProduct > (lineSegment.Length * lineSegment.Length) Then
            isPointOnTheSegment = False
        Else
            isPointOnTheSegment = True
        End If
        Return isPointOnTheSegment
    End Function

    ''' <summary>
    ''' Classifies the turn at centpoint from the Z of (p2−p1) × (p3−p2): positive, a
    ''' counter-clockwise turn, gives "左折", while zero or negative gives "右折". For
    ''' (0,0),(10,0),(10,5) the Z is 50, so "左折".
    ''' </summary>
    Private Function GETturnDirection(poly As Polyline, Startpoint As Integer, centpoint As Integer, endpoint As Integer) As String
        Dim p1 As Point3d = poly.GetPoint3dAt(Startpoint)
        Dim p2 As Point3d = poly.GetPoint3dAt(centpoint)
        Dim p3 As Point3d = poly.GetPoint3dAt(endpoint)

        Dim v1 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
        Dim v2 As New Vector3d(p3.X - p2.X, p3.Y - p2.Y, 0)

        Dim crossZ As Double = v1.X * v2.Y - v1.Y * v2.X

        If crossZ > 0 Then
            Return "左折"
        Else
            Return "右折"
        End If
    End Function


    Public F15CheckBox6 As String
    Public blueX As Double
    '*************************************上边块******************************************************
    Private Function GETK1(poly2_direction As String, poly As Polyline, SP As Double, Quadrant As Double, STx1 As Double, STy1 As Double, ENx1 As Double, ENy1 As Double, ByRef K1 As String, ByRef K2 As String) As String
        ' Searches on both sides of vertex SP for a segment matching the target offsets through
        ' GETaa, writing each side's result to K1 or K2 as the string "True" or "False". Any
        ' direction other than the two handled leaves both flags untouched.
        Dim startPoint, endPoint As Point3d
        If poly2_direction = "正竖" Then
            Dim a1 As Double = SP + 1
            Dim a2 As Double = poly.NumberOfVertices - 2
            Dim aa As Double = 0
            For i As Integer = a1 To a2
                startPoint = poly.GetPoint3dAt(i)
                endPoint = poly.GetPoint3dAt(i + 1)
                ' a1 is passed as the reference vertex, so forward searches measure from SP+1 and
                ' backward ones from SP; jj = 1 makes GETaa measure Y upward from that vertex.
                aa = GETaa(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 1)
                If aa = 1 Then
                    Exit For
                End If
            Next
            ' The first match stops the loop; with no match aa stays 0 and the flag becomes False.
            If aa = 1 Then
                K1 = True
            Else
                K1 = False
            End If
            a1 = SP
            a2 = 1
            aa = 0
            ' Backward search over segments (i, i−1) down to the one ending at vertex 0; it does
            ' not run when SP is below 1.
            For i As Integer = a1 To a2 Step -1
                startPoint = poly.GetPoint3dAt(i)
                endPoint = poly.GetPoint3dAt(i - 1)
                aa = GETaa(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 2)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K2 = True
            Else
                K2 = False
            End If
        End If
        ' Mirror of the case above: the backward search now feeds K1 and the forward one K2, each
        ' keeping its own jj value.
        If poly2_direction = "负竖" Then
            Dim a1 As Double = SP
            Dim a2 As Double = 1
            Dim aa As Double = 0
            '竖
            For i As Integer = a1 To a2 Step -1
                startPoint = poly.GetPoint3dAt(i)
                endPoint = poly.GetPoint3dAt(i - 1)
                aa = GETaa(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 1)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K1 = True
            Else
                K1 = False
            End If
            a1 = SP + 1
            a2 = poly.NumberOfVertices - 2
            aa = 0
            For i As Integer = a1 To a2
                startPoint = poly.GetPoint3dAt(i)
                endPoint = poly.GetPoint3dAt(i + 1)
                aa = GETaa(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 2)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K2 = True
            Else
                K2 = False
            End If
        End If
    End Function

    '************************************左边*************************************
    Private Function GETK2(poly1_direction As String, poly As Polyline, SP As Double, Quadrant As Double, STx1 As Double, STy1 As Double, ENx1 As Double, ENy1 As Double, ByRef K1 As String, ByRef K2 As String) As String
        ' Same scheme as GETK1 for horizontal directions, matching through GETbb. For "正横" the
        ' forward search uses jj = 2 and sets K2, and the backward one uses jj = 1 and sets K1;
        ' "负横" swaps the directions but keeps each jj with its flag.
        If poly1_direction = "正横" Then
            Dim a1 As Double = SP + 1
            Dim a2 As Double = poly.NumberOfVertices - 2
            Dim aa As Double = 0
            '横
            For i As Integer = a1 To a2
                Dim startPoint As Point3d = poly.GetPoint3dAt(i)
                Dim endPoint As Point3d = poly.GetPoint3dAt(i + 1)
                ' The forward loop covers segments (i, i+1) up to the last one and does not run
                ' when SP+1 exceeds NumberOfVertices−2.
                aa = GETbb(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 2)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K2 = True
            Else
                K2 = False
            End If
            a1 = SP
            a2 = 1
            aa = 0
            For i As Integer = a1 To a2 Step -1
                Dim startPoint As Point3d = poly.GetPoint3dAt(i)
                Dim endPoint As Point3d = poly.GetPoint3dAt(i - 1)
                aa = GETbb(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 1)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K1 = True
            Else
                K1 = False
            End If
        End If
        If poly1_direction = "负横" Then
            Dim a1 As Double = SP
            Dim a2 As Double = 1
            Dim aa As Double = 0
            '横
            For i As Integer = a1 To a2 Step -1
                Dim startPoint As Point3d = poly.GetPoint3dAt(i)
                Dim endPoint As Point3d = poly.GetPoint3dAt(i - 1)
                aa = GETbb(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 2)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K2 = True
            Else
                K2 = False
            End If
            a1 = SP + 1
            a2 = poly.NumberOfVertices - 2
            aa = 0
            For i As Integer = a1 To a2
                Dim startPoint As Point3d = poly.GetPoint3dAt(i)
                Dim endPoint As Point3d = poly.GetPoint3dAt(i + 1)
                aa = GETbb(startPoint, endPoint, a1, Quadrant, poly, STx1, STy1, ENx1, ENy1, 1)
                If aa = 1 Then
                    Exit For
                End If
            Next
            If aa = 1 Then
                K1 = True
            Else
                K1 = False
            End If
        End If
    End Function

    ''判断左折右折
    Private Function gettrun_L(p0 As Point3d, p1 As Point3d, p2 As Point3d, Quadrant As Double, ByRef angle As Double, ByRef turn As String, ByRef endCC As Double) As Double
        ' 创建两个向量
        Dim v1 As New Vector3d(p1.X - p0.X, p1.Y - p0.Y, 0) ' 从p0到p1的向量
        ' Measures the bend between p0→p1 and p1→p2, labels it a left or right fold for the left
        ' side using the quadrant, and writes the fold's end offset to endCC. Returns −1 for a
        ' left fold and 1 for a right one.
        Dim v2 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0) ' 从p1到p2的向量

        ' 计算两个向量的长度
        Dim len1 As Double = v1.Length
        ' The angle below is the deflection between the two directions, not the interior angle: a
        ' straight run gives 0 and a square corner 90. Rounding to 2 decimals lets the exact 90
        ' test catch values within about ±0.005°.
        Dim len2 As Double = v2.Length

        ' 计算点积
        Dim dotProduct As Double = v1.DotProduct(v2)

        ' 计算余弦值
        Dim cosTheta As Double = dotProduct / (len1 * len2)

        ' 确保余弦值在[-1, 1]范围内
        cosTheta = Math.Max(-1, Math.Min(1, cosTheta))

        ' 计算弧度角
        Dim theta As Double = Math.Acos(cosTheta)

        ' 将弧度角转换为度
        angle = Math.Round(theta * (180 / Math.PI), 2)

        ' 计算叉积的Z分量
        Dim crossZ As Double = v1.X * v2.Y - v1.Y * v2.X

        ' 判断拐弯方向
        If Quadrant = 4 Or Quadrant = 3 Then
            If crossZ > 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        Else
            If crossZ < 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        End If
        '*********************************************************************************************************************************************************
        '**********************************************************************************************************************************************************
        Dim poryR As Double
        ' Bend radius: Thickness × F15textbox6 when NOpc is set, otherwise paoyu; for Thickness 2
        ' and F15textbox6 0.5 that is 1.
        If NOpc = True Then
            poryR = Thickness * F15textbox6
        End If
        If NOpc = False Then
            poryR = paoyu
        End If

        ' Square folds use fixed offsets: a right fold gives −radius, and a left fold gives
        ' Thickness − radius under M201 or F6TextBox27 under M304. With neither flag set, endCC
        ' keeps whatever the caller passed in.
        If angle = 90 Then
            If M201 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = Thickness - poryR
                End If
            End If

            If M304 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = F6TextBox27
                End If
            End If

        End If

        '正常折弯参数
        Dim aa As Double = angle * Math.PI / 180
        ' Worked example for angle 45, poryR 1 and value_K 0.4: chang = Round(π·0.42·45/180,
        ' 2) = 0.33, dd = Round(2·1.02·tan 22.5° − 0.33, 2) = 0.51, ee = 0.4·tan 22.5° ≈ 0.166. A
        ' right fold then gets endCC ≈ −0.255 + 0.166 = −0.089.
        Dim chang As Double = Math.Round(Math.PI * (0.02 + (value_K * poryR)) * angle / 180, 2)
        ' dd and ee are worked out for every angle but only used below when the fold is not
        ' exactly 90 degrees.
        Dim dd As Double = Math.Round(2 * (0.02 + poryR) * Math.Tan(aa / 2) - chang, 2)
        Dim ee As Double = poryR * value_K * Math.Tan(angle / 2 * (Math.PI / 180))

        ' A right fold always uses −dd/2 + ee whatever M201 or M304 say; only a left fold depends
        ' on them.
        If angle <> 90 Then
            If turn = "右折" Then
                endCC = -dd / 2 + ee
            End If
            ' With angle 60, radius 1, Thickness 3 and value_K 0.5, chang = Round(π·0.52·60/180,
            ' 2) = 0.54, and the left offset is 0.27 + (2 + 1)·tan 30° ≈ 0.27 + 1.732 = 2.002.
            If M201 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ((Thickness - poryR) + ((Thickness - poryR) * value_K)) * Math.Tan((angle / 2) * (Math.PI / 180))
                End If
            End If

            If M304 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ee
                End If
            End If

        End If

        ' Every branch above sets turn to one of the two folds, so the result is always −1 or 1.
        If turn = "左折" Then
            gettrun_L = -1
        ElseIf turn = "右折" Then
            gettrun_L = 1
        End If
    End Function

    Public MAX_right As Double
    Public MAX_up As Double
    Public Getthening As Double
    Public JD_thening As String

    ''' <summary>
    ''' Same angle, radius and offset calculation as gettrun_L; only the mapping from cross sign to
    ''' fold differs, for the right side.
    ''' </summary>
    Private Function gettrun_R(p0 As Point3d, p1 As Point3d, p2 As Point3d, Quadrant As Double, ByRef angle As Double, ByRef turn As String, ByRef endCC As Double) As Double

        ' 创建两个向量
        Dim v1 As New Vector3d(p1.X - p0.X, p1.Y - p0.Y, 0) ' 从p0到p1的向量
        Dim v2 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0) ' 从p1到p2的向量

        ' 计算两个向量的长度
        Dim len1 As Double = v1.Length
        Dim len2 As Double = v2.Length

        ' 计算点积
        Dim dotProduct As Double = v1.DotProduct(v2)

        ' 计算余弦值
        Dim cosTheta As Double = dotProduct / (len1 * len2)

        ' 确保余弦值在[-1, 1]范围内
        cosTheta = Math.Max(-1, Math.Min(1, cosTheta))

        ' 计算弧度角
        Dim theta As Double = Math.Acos(cosTheta)

        ' 将弧度角转换为度
        angle = Math.Round(theta * (180 / Math.PI), 2)

        ' 计算叉积的Z分量
        Dim crossZ As Double = v1.X * v2.Y - v1.Y * v2.X

        ' 判断拐弯方向
        If Quadrant = 1 Or Quadrant = 2 Then
            If crossZ > 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        Else
            If crossZ < 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        End If

        '***************************************************************************************************************************************
        '*******************************************************************************************

        Dim poryR As Double
        ' With NOpc False and paoyu 1.5, the radius is 1.5 regardless of Thickness.
        If NOpc = True Then
            poryR = Thickness * F15textbox6
        End If
        If NOpc = False Then
            poryR = paoyu
        End If

        ' With Thickness 2, radius 1 and M201 set, a square right fold gives endCC −1 and a square
        ' left fold 1.
        If angle = 90 Then
            If M201 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = Thickness - poryR
                End If
            End If

            If M304 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = F6TextBox27
                End If
            End If

        End If

        '正常折弯参数
        Dim aa As Double = angle * Math.PI / 180
        ' With angle 30, radius 1 and value_K 0.5: chang = Round(π·0.52·30/180, 2) = 0.27, dd =
        ' Round(2·1.02·tan 15° − 0.27, 2) = 0.28, and ee = 0.5·tan 15° ≈ 0.134. A right fold
        ' therefore gives endCC ≈ −0.14 + 0.134 = −0.006.
        Dim chang As Double = Math.Round(Math.PI * (0.02 + (value_K * poryR)) * angle / 180, 2)
        Dim dd As Double = Math.Round(2 * (0.02 + poryR) * Math.Tan(aa / 2) - chang, 2)
        Dim ee As Double = poryR * value_K * Math.Tan(angle / 2 * (Math.PI / 180))

        If angle <> 90 Then
            If turn = "右折" Then
                endCC = -dd / 2 + ee
            End If

            If M201 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ((Thickness - poryR) + ((Thickness - poryR) * value_K)) * Math.Tan((angle / 2) * (Math.PI / 180))
                End If
            End If

            If M304 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ee
                End If
            End If

        End If
        ' The result sign follows turn, as in the other gettrun_* methods.
        If turn = "左折" Then
            gettrun_R = -1
        ElseIf turn = "右折" Then
            gettrun_R = 1
        End If
    End Function

    ''' <summary>
    ''' Up-side variant: same calculation as gettrun_L, with its own quadrant mapping.
    ''' </summary>
    Private Function gettrun_U(p0 As Point3d, p1 As Point3d, p2 As Point3d, Quadrant As Double, ByRef angle As Double, ByRef turn As String, ByRef endCC As Double) As Double

        ' 创建两个向量
        Dim v1 As New Vector3d(p1.X - p0.X, p1.Y - p0.Y, 0) ' 从p0到p1的向量
        Dim v2 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0) ' 从p1到p2的向量

        ' 计算两个向量的长度
        Dim len1 As Double = v1.Length
        Dim len2 As Double = v2.Length

        ' 计算点积
        Dim dotProduct As Double = v1.DotProduct(v2)

        ' 计算余弦值
        Dim cosTheta As Double = dotProduct / (len1 * len2)

        ' 确保余弦值在[-1, 1]范围内
        cosTheta = Math.Max(-1, Math.Min(1, cosTheta))

        ' 计算弧度角
        Dim theta As Double = Math.Acos(cosTheta)

        ' 将弧度角转换为度
        angle = Math.Round(theta * (180 / Math.PI), 2)

        ' 计算叉积的Z分量
        Dim crossZ As Double = v1.X * v2.Y - v1.Y * v2.X

        ' 判断拐弯方向
        If Quadrant = 1 Or Quadrant = 4 Then
            If crossZ < 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        Else
            If crossZ > 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        End If

        '***************************************************************************************************************************************
        '*******************************************************************************************

        Dim poryR As Double
        If NOpc = True Then
            poryR = Thickness * F15textbox6
        End If
        If NOpc = False Then
            poryR = paoyu
        End If

        ' Both M201 and M304 are tested; when both are set, the M304 branch runs last and decides
        ' endCC.
        If angle = 90 Then
            If M201 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = Thickness - poryR
                End If
            End If

            If M304 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = F6TextBox27
                End If
            End If

        End If

        '正常折弯参数
        Dim aa As Double = angle * Math.PI / 180
        Dim chang As Double = Math.Round(Math.PI * (0.02 + (value_K * poryR)) * angle / 180, 2)
        Dim dd As Double = Math.Round(2 * (0.02 + poryR) * Math.Tan(aa / 2) - chang, 2)
        Dim ee As Double = poryR * value_K * Math.Tan(angle / 2 * (Math.PI / 180))

        ' A straight run (angle 0) lands here with zero tangents, so chang, dd and ee are 0, and a
        ' left fold under M201 or M304 gives endCC 0.
        If angle <> 90 Then
            If turn = "右折" Then
                endCC = -dd / 2 + ee
            End If
            If M201 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ((Thickness - poryR) + ((Thickness - poryR) * value_K)) * Math.Tan((angle / 2) * (Math.PI / 180))
                End If
            End If

            If M304 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ee
                End If
            End If

        End If
        If turn = "左折" Then
            gettrun_U = -1
        ElseIf turn = "右折" Then
            gettrun_U = 1
        End If
    End Function
    ''' <summary>
    ''' Down-side variant; GETqueren also calls it, but only for the angle, passing throw-away
    ''' values for turn and endCC.
    ''' </summary>
    Private Function gettrun_D(p0 As Point3d, p1 As Point3d, p2 As Point3d, Quadrant As Double, ByRef angle As Double, ByRef turn As String, ByRef endCC As Double) As Double

        ' 创建两个向量
        Dim v1 As New Vector3d(p1.X - p0.X, p1.Y - p0.Y, 0) ' 从p0到p1的向量
        Dim v2 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0) ' 从p1到p2的向量

        ' 计算两个向量的长度
        Dim len1 As Double = v1.Length
        Dim len2 As Double = v2.Length

        ' 计算点积
        Dim dotProduct As Double = v1.DotProduct(v2)

        ' 计算余弦值
        Dim cosTheta As Double = dotProduct / (len1 * len2)

        ' 确保余弦值在[-1, 1]范围内
        cosTheta = Math.Max(-1, Math.Min(1, cosTheta))

        ' 计算弧度角
        Dim theta As Double = Math.Acos(cosTheta)

        ' 将弧度角转换为度
        angle = Math.Round(theta * (180 / Math.PI), 2)

        ' 计算叉积的Z分量
        Dim crossZ As Double = v1.X * v2.Y - v1.Y * v2.X

        ' 判断拐弯方向
        If Quadrant = 2 Or Quadrant = 3 Then
            If crossZ < 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        Else
            If crossZ > 0 Then
                turn = "右折"
            Else
                turn = "左折"
            End If
        End If

        '***************************************************************************************************************************************
        '*******************************************************************************************

        Dim poryR As Double
        If NOpc = True Then
            poryR = Thickness * F15textbox6
        End If
        If NOpc = False Then
            poryR = paoyu
        End If

        If angle = 90 Then
            If M201 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = Thickness - poryR
                End If
            End If

            If M304 = True Then
                If turn = "右折" Then
                    endCC = -poryR
                End If
                If turn = "左折" Then
                    endCC = F6TextBox27
                End If
            End If

        End If

        '正常折弯参数
        Dim aa As Double = angle * Math.PI / 180
        ' With angle 120, radius 2 and value_K 0.3: chang = Round(π·0.62·120/180, 2) = 1.30, and
        ' dd = Round(2·2.02·tan 60° − 1.30, 2) = 5.70.
        Dim chang As Double = Math.Round(Math.PI * (0.02 + (value_K * poryR)) * angle / 180, 2) '角度弯曲的长度   0.985
        Dim dd As Double = Math.Round(2 * (0.02 + poryR) * Math.Tan(aa / 2) - chang, 2) ' 2* 三角形的不含弧度的直线长度（黄虚线长度）  1.735
        Dim ee As Double = poryR * value_K * Math.Tan(angle / 2 * (Math.PI / 180))

        If angle <> 90 Then
            If turn = "右折" Then
                endCC = -dd / 2 + ee
            End If

            If M201 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ((Thickness - poryR) + ((Thickness - poryR) * value_K)) * Math.Tan((angle / 2) * (Math.PI / 180))
                End If
            End If

            If M304 = True Then
                If turn = "左折" Then
                    endCC = chang / 2 + ee
                End If
            End If

        End If

        If turn = "左折" Then
            gettrun_D = -1
        ElseIf turn = "右折" Then
            gettrun_D = 1
        End If


    End Function

    '*********************************************************************判断左右折弯，函数不同
    Private Function GETbb(startPoint As Point3d, endPoint As Point3d, SP As Double, Quadrant As Double, poly As Polyline, STx1 As Double, STy1 As Double, ENx1 As Double, ENy1 As Double, jj As Double) As Double
        ' Returns 1 when the segment, measured from vertex SP of poly, matches the target offsets
        ' with X and Y swapped within 0.01 each; otherwise it returns the default 0. GETK2 uses it
        ' for horizontal searches.
        Dim STy, STx, ENy, ENx As Double

        ' Y offsets are measured upward from vertex SP in quadrants 1 and 2 and downward in 3 and
        ' 4; for any other quadrant they stay 0.
        If Quadrant = 1 Or Quadrant = 2 Then
            STy = startPoint.Y - poly.GetPoint3dAt(SP).Y
            ENy = endPoint.Y - poly.GetPoint3dAt(SP).Y
        End If

        If Quadrant = 3 Or Quadrant = 4 Then
            STy = poly.GetPoint3dAt(SP).Y - startPoint.Y
            ENy = poly.GetPoint3dAt(SP).Y - endPoint.Y
        End If
        ' jj picks the X direction: 1 measures leftward from the reference vertex, 2 rightward.
        If jj = 1 Then
            STx = poly.GetPoint3dAt(SP).X - startPoint.X
            ENx = poly.GetPoint3dAt(SP).X - endPoint.X
        End If
        If jj = 2 Then
            STx = startPoint.X - poly.GetPoint3dAt(SP).X
            ENx = endPoint.X - poly.GetPoint3dAt(SP).X
        End If

        ' The comparison is crosswise: target X values are checked against measured Y offsets and
        ' target Y values against X offsets, so a target given along one axis finds a segment
        ' along the other.
        If Math.Abs(STx1 - STy) < 0.01 And Math.Abs(STy1 - STx) < 0.01 And Math.Abs(ENx1 - ENy) < 0.01 And Math.Abs(ENy1 - ENx) < 0.01 Then
            GETbb = 1
        End If

    End Function
    ''' <summary>
    ''' Vertical counterpart of GETbb, used by GETK1: the quadrant sets the X sign, jj sets the Y
    ''' sign, and the same crosswise 0.01 test returns 1 on a match.
    ''' </summary>
    Private Function GETaa(startPoint As Point3d, endPoint As Point3d, SP As Double, Quadrant As Double, poly As Polyline, STx1 As Double, STy1 As Double, ENx1 As Double, ENy1 As Double, jj As Double) As Double
        Dim STy, STx, ENy, ENx As Double

        If Quadrant = 1 Or Quadrant = 4 Then
            STx = startPoint.X - poly.GetPoint3dAt(SP).X
            ENx = endPoint.X - poly.GetPoint3dAt(SP).X
        End If

        If Quadrant = 2 Or Quadrant = 3 Then
            STx = poly.GetPoint3dAt(SP).X - startPoint.X
            ENx = poly.GetPoint3dAt(SP).X - endPoint.X
        End If
        ' jj = 1 measures Y upward from vertex SP, and jj = 2 downward.
        If jj = 1 Then
            STy = startPoint.Y - poly.GetPoint3dAt(SP).Y
            ENy = endPoint.Y - poly.GetPoint3dAt(SP).Y
        End If
        If jj = 2 Then
            STy = poly.GetPoint3dAt(SP).Y - startPoint.Y
            ENy = poly.GetPoint3dAt(SP).Y - endPoint.Y
        End If

        ' With reference vertex (0,0), quadrant 1, jj 1 and segment (3,5)–(3,8), the offsets are
        ' STx 3, ENx 3, STy 5 and ENy 8. This matches targets STx1 5, STy1 3, ENx1 8, ENy1 3.
        If Math.Abs(STx1 - STy) < 0.01 And Math.Abs(STy1 - STx) < 0.01 And Math.Abs(ENx1 - ENy) < 0.01 And Math.Abs(ENy1 - ENx) < 0.01 Then
            GETaa = 1
        End If
    End Function
    '**********************************************************************************************************************************************************
    ''两弧线内外长度,出自弯弧公式
    ''给defaultValue方程求出弯EK前的长度
    Function Side_arc(outerArcLength As Double, distanceBetweenArcs As Double, outerRadius As Double) As Double
        ' 计算弧度
        Dim arcAngle As Double = outerArcLength / outerRadius

        ' 计算内弧的半径
        Dim innerRadius As Double = outerRadius - distanceBetweenArcs

        ' 计算内弧的长度
        Dim innerArcLength As Double = arcAngle * innerRadius
        ' Side_arc scales an outer arc to a concentric inner arc with the same angle: length × (R
        ' − d) / R. Outer length 31.4, gap 2 and radius 20 give angle 1.57 and inner length 28.26.
        ' A zero radius gives a non-finite Double rather than an exception.
        Return innerArcLength
    End Function
    ''defaultValue方程求出贯EK后的长度
    Function Out_arc(innerArcLength As Double, distanceBetweenArcs As Double, innerRadius As Double) As Double
        ' 计算弧度
        Dim arcAngle As Double = innerArcLength / innerRadius

        ' 计算外层弧的半径
        Dim outerRadius As Double = innerRadius + distanceBetweenArcs

        ' 计算外层弧的长度
        Dim outerArcLength As Double = arcAngle * outerRadius
        ' Out_arc is the inverse: inner length 28.26, gap 2 and inner radius 18 give back 31.4.
        Return outerArcLength
    End Function

    '********************************************************************************************************************************************************
    Private Function GETqueren(poly1 As Polyline, poly2 As Polyline, Quadrant As Double) As Double
        ' Returns 1 when every bend found in both outlines is exactly 90 degrees and no segment is
        ' an arc. Returns 2 as soon as an arc or a bend of another angle appears. Returns 0 when
        ' the first outline has no bend at all, in which case the second is not checked.
        Dim B As Double = 0
        For i As Integer = 0 To poly1.NumberOfVertices - 2
            Dim startPoint As Point3d = poly1.GetPoint3dAt(i)
            Dim endPoint As Point3d = poly1.GetPoint3dAt(i + 1)

            Dim bulge As Double = poly1.GetBulgeAt(i)
            ' A bulge on any segment up to the last vertex pair means an arc, which counts as a
            ' non-square profile.
            If bulge <> 0 Then
                B = 2
                Exit For
            End If
            Dim bl1 As Double = 0
            ' The last segment has no following vertex, so its angle stays 0 and it is skipped
            ' like a straight joint.
            If i < poly1.NumberOfVertices - 2 Then
                Dim p11 As Point3d = poly1.GetPoint3dAt(i)
                Dim p22 As Point3d = poly1.GetPoint3dAt(i + 1)
                Dim p33 As Point3d = poly1.GetPoint3dAt(i + 2)
                ' gettrun_D is used only for its angle. The literal turn and endCC arguments are
                ' passed as temporaries, so nothing outside changes, and Quadrant has no effect on
                ' the angle.
                gettrun_D(p11, p22, p33, Quadrant, bl1, "", 0)
            End If
            If bl1 = 0 Then
                Continue For
            End If
            ' A square bend sets 1 but does not stop the scan, so a later non-square bend can
            ' still turn the result into 2.
            If bl1 = 90 Then
                B = 1
            End If
            If bl1 <> 90 Then
                B = 2
                Exit For
            End If
        Next
        ' The second outline is checked only when the first was all square; it can keep 1 or
        ' change it to 2.
        If B = 1 Then
            For j As Integer = 0 To poly2.NumberOfVertices - 2
                Dim startPoint As Point3d = poly2.GetPoint3dAt(j)
                Dim endPoint As Point3d = poly2.GetPoint3dAt(j + 1)

                Dim bulge As Double = poly2.GetBulgeAt(j)
                If bulge <> 0 Then
                    B = 2
                    Exit For
                End If
                Dim bl2 As Double = 0
                If j < poly2.NumberOfVertices - 2 Then
                    Dim p11 As Point3d = poly2.GetPoint3dAt(j)
                    Dim p22 As Point3d = poly2.GetPoint3dAt(j + 1)
                    Dim p33 As Point3d = poly2.GetPoint3dAt(j + 2)
                    gettrun_D(p11, p22, p33, Quadrant, bl2, "", 0)
                End If
                If bl2 = 0 Then
                    Continue For
                End If
                If bl2 = 90 Then
                    B = 1
                End If
                If bl2 <> 90 Then
                    B = 2
                    Exit For
                End If
            Next
        End If
        Return B
    End Function
    '*****************************************************************************************************************************************************************
    ''判断标注是否在图层上
    Public Function GETdimStyle_Layer(ACDim As RotatedDimension, acTrans As Transaction, db As Database, Type As Integer) As RotatedDimension
        '判断标注方式是否在图层上
        Dim DimTabl As DimStyleTable = acTrans.GetObject(db.DimStyleTableId, OpenMode.ForRead)
        ' Type 2 uses the dimension style named in F15textbox4 and Type 1 the one in F15textbox5.
        ' A blank or unknown name falls back to "CalbeTor" with explicit overrides on the
        ' dimension; a known name only gets its Dimscale set to 1 and becomes current. Any other
        ' Type changes nothing.
        If Type = 2 Then '根据左边的标注方式建立标注字体，用于右边
            If F15textbox4 = "" Or Not DimTabl.Has(F15textbox4) Then
                ACDim.Layer = layerName4
                ' The fallback style "CalbeTor" must already exist in the drawing; the table
                ' lookup fails otherwise.
                Dim DimSt1 As DimStyleTableRecord = acTrans.GetObject(DimTabl("CalbeTor"), OpenMode.ForWrite)  '自定义的记录
                ' Setting db.Dimstyle changes the drawing's current style, not the style of ACDim
                ' itself.
                db.Dimstyle = DimSt1.ObjectId

                '设置字体的Dxt与Dsp
                ACDim.Dimtxt = 20
                ACDim.Dimscale = 1
                ACDim.Dimlwd = LineWeight.LineWeight050
                ACDim.Dimdec = 2
                ' Dimzin 8 suppresses trailing zeros, so 12.50 shows as 12.5.
                ACDim.Dimzin = 8 '0只显示一个0
                ' Without ByLayer, the dimension line, text and extension lines take the ACI
                ' colors in acColor_BZX, acColor_BZWZ and acColor_CCJX.
                If Bylayer3 = False Then
                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)
                    ' F6checkbox1 is a string converted to Boolean, so it must read as "True" or
                    ' "False"; True gives the ACAD_ISO03W100 linetype, False gives Continuous.
                    If F6checkbox1 Then
                        ACDim.Linetype = "ACAD_ISO03W100"
                    End If
                    If Not CBool(F6checkbox1) Then
                        ACDim.Linetype = "Continuous"
                    End If
                End If

                ' With Bylayer3 set, all three colors and the linetype follow the dimension's
                ' layer, layerName4.
                If Bylayer3 = True Then
                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Linetype = "ByLayer"
                End If


            Else
                ' The style record is opened for write only to force its Dimscale to 1; the
                ' dimension object comes back unchanged in this branch.
                Dim DimSt1 As DimStyleTableRecord = acTrans.GetObject(DimTabl(F15textbox4), OpenMode.ForWrite)  '自定义的记录
                DimSt1.Dimscale = 1
                db.Dimstyle = DimSt1.ObjectId
            End If

        End If
        If Type = 1 Then
            ' Same fallback as Type 2, except the linetype is always Continuous when colors are
            ' explicit.
            If F15textbox5 = "" Or Not DimTabl.Has(F15textbox5) Then
                Dim DimSt1 As DimStyleTableRecord = acTrans.GetObject(DimTabl("CalbeTor"), OpenMode.ForWrite)  '自定义的记录
                db.Dimstyle = DimSt1.ObjectId
                ACDim.Layer = layerName4
                '设置字体的Dxt与Dsp
                ACDim.Dimtxt = 20
                ACDim.Dimscale = 1
                ACDim.Dimlwd = LineWeight.LineWeight050
                ACDim.Dimdec = 2
                ACDim.Dimzin = 8 '0只显示一个0
                If Bylayer3 = False Then
                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZX)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByAci, acColor_BZWZ)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByAci, acColor_CCJX)
                    ACDim.Linetype = "Continuous"
                End If

                If Bylayer3 = True Then
                    ACDim.Dimclrd = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclrt = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Dimclre = Color.FromColorIndex(ColorMethod.ByLayer, 0)
                    ACDim.Linetype = "ByLayer"
                End If
            Else
                Dim DimSt1 As DimStyleTableRecord = acTrans.GetObject(DimTabl(F15textbox5), OpenMode.ForWrite)  '自定义的记录
                DimSt1.Dimscale = 1
                db.Dimstyle = DimSt1.ObjectId
            End If

        End If
        ' The object passed in is the one returned, so callers can keep using their own reference.
        Return ACDim
    End Function
    '******************************************************************************************************************************************************************
    Public GT As New GETvalue

End Class
