' Lays out sheet-metal parts for a profile that is swept around a circle or along a circular arc,
' in the active AutoCAD drawing. OpenrouteCir is the entry point. It finds which side of the
' circle the red profile polyline lies nearest to, turns the red and white profile polylines in
' place to one orientation, and builds a reference arc from either an equal share of the circle or
' a given arc length. With bending on, the arc or circle is approximated by a polyline, moved onto
' the profile by CTpolyline and handed to GETopen, which builds lettered PolyPT records and feeds
' them to the route_open object's OPEN3. Otherwise open (arc) or open_1 (full circle) draw a flat
' development of every profile segment, a scaled weld diagram and a frame, and return the frame's
' right edge. A swept preview surface can be rotated, moved beside the layout and added to model
' space.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' The class has no fields. State passes between its methods only through arguments, return values,
''' ByRef outputs, the route_open object and the polylines that are changed in place.
''' </summary>
Public Class CircleRouteBuilder
    ''' <summary>
    ''' The caller's PolyPT polylines are rotated in place, so the caller sees the reoriented
    ''' profile afterwards; stPoint is passed by value and is only read here. RO supplies every
    ''' option used: LenAndSet picks the reference arc (1 = one share of the circle, 2 = a given arc
    ''' length), CIRbend picks the polygon route through GETopen or the flat development through
    ''' open/open_1, and Rendering adds the 3D preview surface.
    ''' </summary>
    Public Sub OpenrouteCir(poly As obmelia.PrileNor.PolyPT, Cir As Circle, stPoint As Point3d, RO As route_open, CMline As List(Of Line))
        '创建圆弧长
        Dim QT As Integer = GETrouteCirQT(poly.Poly_red, Cir)
        Dim arclenght1 As Double '方便图形在一起
        Dim arc1ro As Arc
        ' One share of the full turn. With CIRsegmentation = 4 this is 2π/4 ≈ 1.5708 rad, so the
        ' share arc runs from 0 to 90°.
        Dim anglestep As Double = (2 * Math.PI) / RO.CIRsegmentation
        '创建下料切和自定义
        If RO.LenAndSet = 1 Then
            ' Share arc on the circle's own centre and radius, from angle 0 to one share.
            arc1ro = New Arc(Cir.Center, Cir.Radius, 0, anglestep)
        End If
        If RO.LenAndSet = 2 Then
            ' Arc of the requested length, starting at angle 0. CreateArcByLength throws when the
            ' length is not positive or reaches the circumference.
            arc1ro = CreateArcByLength(Cir, RO.ArcLenght)
        End If
        arclenght1 = Cir.Circumference
        ' QT is 1, 2, 3 or 4 for the top, bottom, left or right point of the circle, whichever is
        ' nearest the red profile. For the top point, both the red and the white polylines turn by
        ' -90° about the red polyline's first vertex. That vertex stays fixed, and the two
        ' outlines stay aligned with each other.
        If QT = 1 Then
            Dim rotationMatrix As Matrix3d = Matrix3d.Rotation(-Math.PI / 2, Vector3d.ZAxis, poly.Poly_red.GetPoint3dAt(0))
            poly.Poly_red.TransformBy(rotationMatrix)
            poly.Poly_white.TransformBy(rotationMatrix)
        End If
        ' Bottom point: +90° about the same pivot.
        If QT = 2 Then
            Dim rotationMatrix As Matrix3d = Matrix3d.Rotation(Math.PI / 2, Vector3d.ZAxis, poly.Poly_red.GetPoint3dAt(0))
            poly.Poly_red.TransformBy(rotationMatrix)
            poly.Poly_white.TransformBy(rotationMatrix)
        End If
        ' Left point: half a turn about the same pivot. The right point (QT 4) gets no turn. Each
        ' case leaves the profile oriented as it would be at the circle's right point, without
        ' moving its first vertex.
        If QT = 3 Then
            Dim sssstPoint As Point3d = poly.Poly_red.GetPoint3dAt(0)
            Dim rotationMatrix As Matrix3d = Matrix3d.Rotation(Math.PI, Vector3d.ZAxis, poly.Poly_red.GetPoint3dAt(0))
            poly.Poly_red.TransformBy(rotationMatrix)
            poly.Poly_white.TransformBy(rotationMatrix)
        End If
        ' Bend route: the reference arc or circle is approximated by straight chords, and that
        ' polygon is treated as an open-angle route by GETopen.
        If RO.CIRbend = True Then '转折下料弯角切
            Dim PLarcro As Polyline
            If RO.LenAndSet = 1 Then
                ' With more than one share, the share arc is split into CIRbend_Section equal
                ' chords.
                If RO.CIRsegmentation > 1 Then
                    PLarcro = ArcinPolyline(arc1ro, RO.CIRbend_Section) '打断弧并创建pl线
                End If
                ' With one share or fewer, the whole circle becomes a closed regular polygon with
                ' CIRbend_Section sides. CircleinPolyline throws if that count is below 3.
                If RO.CIRsegmentation <= 1 Then
                    PLarcro = CircleinPolyline(Cir, RO.CIRbend_Section)
                End If
            End If
            ' An arc of given length is always split as an open polyline, whatever CIRsegmentation
            ' holds.
            If RO.LenAndSet = 2 Then
                PLarcro = ArcinPolyline(arc1ro, RO.CIRbend_Section) '打断弧并创建pl线
            End If
            ' CTpolyline turns the route so its first segment points along +Y and moves its first
            ' vertex onto a vertex of the red profile. It returns the same Polyline object it
            ' received.
            Dim Cir_CT As Polyline = CTpolyline(PLarcro, poly, RO) '创建CT线
            ' GETopen flips the CT flags and derives joint thickness only while Join is set, so
            ' Join is switched on before the call. The change stays on the RO object after this
            ' method returns.
            RO.Join = True
            GETopen(RO:=RO, Poly:=poly, Route:=Cir_CT, Startpoint:=stPoint)
            '编辑口加强筋
            '创建缠绕结构 ------------  弯弧上料长
            '  创建一个Arc对象来表示上半圆
            If RO.Rendering = True Then
                ' Preview path: the upper half circle, from 0 to π on the original circle.
                Dim arcAngle As Double = Math.PI
                Dim arc As Arc = New Arc(Cir.Center, Cir.Radius, 0, arcAngle)
                '创建扫成CMH面
                Dim TD As New SweepSurfaceBuilder
                ' The red profile, already rotated above, is the shape swept along that half
                ' circle.
                Dim SSCMH As SweptSurface = TD.CreateSweepSurface_arc(poly.Poly_red, arc, True)
                '旋转
                Dim rotationMatrix1 As Matrix3d = Matrix3d.Rotation(-Math.PI * 35 / 180, Vector3d.YAxis, arc1ro.Center)
                ' The surface is tilted by three rotations about the reference arc's centre,
                ' applied in this order: -35° about Y, 45° about X, then 5π/18 = 50° about Z.
                ' Rotations about different axes do not commute, so reordering them changes the
                ' final pose.
                SSCMH.TransformBy(rotationMatrix1)
                Dim rotationMatrix2 As Matrix3d = Matrix3d.Rotation(Math.PI / 4, Vector3d.XAxis, arc1ro.Center)
                SSCMH.TransformBy(rotationMatrix2)
                Dim rotationMatrix3 As Matrix3d = Matrix3d.Rotation(Math.PI * 5 / 18, Vector3d.ZAxis, arc1ro.Center)
                SSCMH.TransformBy(rotationMatrix3)
                'ssCMH偏移
                Dim PNT As Point3d = arc1ro.Center
                ' The arc centre is moved to two radii right of stPoint, at stPoint's Y and Z = 0.
                ' For example, stPoint (1000, 500) and radius 100 put it at (1200, 500, 0).
                Dim DPT As Point3d = New Point3d(stPoint.X + arc1ro.Radius * 2, stPoint.Y, 0)
                Dim MOVE2 As Matrix3d = Matrix3d.Displacement(DPT - PNT)
                SSCMH.TransformBy(MOVE2)
                'ssCMH图层和颜色
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim ed As Editor = doc.Editor
                Dim db As Database = doc.Database
                ' The surface gets its own short transaction. Without Commit, disposing the
                ' transaction at End Using would discard the appended surface.
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite) '打开模型空间
                    SSCMH.ColorIndex = 9
                    btr.AppendEntity(SSCMH)
                    trans.AddNewlyCreatedDBObject(SSCMH, True) '添加创建对象
                    trans.Commit()
                End Using
            End If
        End If

        ' Flat development route. open handles an arc (one share or a given length) and open_1 the
        ' whole circle; each returns through Mx the X of the right edge of the frame it drew.
        If RO.CIRbend = False Then '转折下料弯角切
            ' Mx stays 0 when none of the calls below runs, for example when LenAndSet is neither
            ' 1 nor 2.
            Dim Mx As Double
            If RO.LenAndSet = 1 Then
                If RO.CIRsegmentation > 1 Then
                    open(poly, arc1ro, stPoint, RO, CMline, anglestep, Mx)
                End If
                If RO.CIRsegmentation <= 1 Then
                    open_1(poly, Cir, stPoint, RO, CMline, anglestep, Mx)
                End If
            End If
            If RO.LenAndSet = 2 Then
                open(poly, arc1ro, stPoint, RO, CMline, anglestep, Mx)
            End If
            '创建缠绕结构 ------------  弯弧上料长
            '  创建一个Arc对象来表示上半圆
            If RO.Rendering = True Then
                Dim arcAngle As Double = Math.PI
                Dim arc As Arc = New Arc(Cir.Center, Cir.Radius, 0, arcAngle)
                '创建扫成CMH面
                Dim TD As New SweepSurfaceBuilder
                Dim SSCMH As SweptSurface = TD.CreateSweepSurface_arc(poly.Poly_red, arc, True)
                '旋转
                Dim rotationMatrix1 As Matrix3d = Matrix3d.Rotation(-Math.PI * 35 / 180, Vector3d.YAxis, arc1ro.Center)
                SSCMH.TransformBy(rotationMatrix1)
                Dim rotationMatrix2 As Matrix3d = Matrix3d.Rotation(Math.PI / 4, Vector3d.XAxis, arc1ro.Center)
                SSCMH.TransformBy(rotationMatrix2)
                Dim rotationMatrix3 As Matrix3d = Matrix3d.Rotation(Math.PI * 5 / 18, Vector3d.ZAxis, arc1ro.Center)
                SSCMH.TransformBy(rotationMatrix3)
                'ssCMH偏移
                Dim PNT As Point3d = arc1ro.Center
                ' Here the preview is placed from Mx rather than stPoint, two radii right of the
                ' development's frame. For example, Mx 3000 and radius 100 give X = 3200.
                Dim DPT As Point3d = New Point3d(Mx + arc1ro.Radius * 2, stPoint.Y, 0)
                Dim MOVE2 As Matrix3d = Matrix3d.Displacement(DPT - PNT)
                SSCMH.TransformBy(MOVE2)
                'ssCMH图层和颜色
                Dim doc As Document = Application.DocumentManager.MdiActiveDocument
                Dim ed As Editor = doc.Editor
                Dim db As Database = doc.Database
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite) '打开模型空间
                    SSCMH.ColorIndex = 9
                    btr.AppendEntity(SSCMH)
                    trans.AddNewlyCreatedDBObject(SSCMH, True) '添加创建对象
                    trans.Commit()
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds an arc in the circle's plane (its centre, normal and radius) that starts at angle 0
    ''' and sweeps arcLength / radius radians. For example, radius 100 and length 157.08 give a
    ''' sweep of 1.5708 rad, so the arc runs from 0° to 90°.
    ''' </summary>
    Private Function CreateArcByLength(cir As Circle, arcLength As Double) As Arc
        Dim startAngle As Double = 0 ' 弧的起始角度，可根据需要选择
        ' 检查参数是否有效
        If cir Is Nothing Then Throw New ArgumentNullException("cir")
        If cir.Radius <= 0 Then Throw New ArgumentException("Circle 的半径必须大于 0。", "cir")
        If arcLength <= 0 Then Throw New ArgumentException("弧长必须大于 0。", "arcLength")
        ' 计算圆的周长
        Dim circumference As Double = 2 * Math.PI * cir.Radius
        ' A length equal to or longer than the circumference cannot be an arc. With radius 100,
        ' lengths must be below about 628.32.
        If arcLength >= circumference Then
            Throw New ArgumentException("弧长必须小于圆的周长。如果需要完整圆，请直接使用 Circle。", "arcLength")
        End If
        ' 计算弧的角度跨度（以弧度为单位）
        Dim arcAngleSpan As Double = arcLength / cir.Radius
        ' 创建并返回 Arc
        Dim endAngle As Double = startAngle + arcAngleSpan
        ' The explicit normal keeps the arc in the circle's plane even when the circle is not in
        ' the world XY plane.
        Return New Autodesk.AutoCAD.DatabaseServices.Arc(cir.Center, cir.Normal, cir.Radius, startAngle, endAngle)
    End Function
    '路由 开放角度路由
    Private Sub GETopen(Ro As route_open, Poly As obmelia.PrileNor.PolyPT, Route As Polyline, Startpoint As Point3d)
        ' Compares the route polyline (the polygonised arc or circle) with the red profile.
        ' route_open's ComputeOffsetDirection returns two polylines, and each segment of the first
        ' becomes a PolyPT with a letter label, a length and two end angles. The records are then
        ' passed one by one to OPEN3, together with a ROandSM object that carries flags from call
        ' to call. Nothing is built or drawn unless allack comes back True.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim pline1 As Polyline
        Dim pline2 As Polyline
        Dim quantity As Integer
        Dim QT As Boolean
        Dim allack As Boolean = False '判断是边角料还是内铰边
        Dim Nokj1 As Line
        ' The outputs are pline1 and pline2, whose vertices are paired index by index below;
        ' quantity, which is copied into every record; QT, which is passed into routePT; and
        ' allack, which gates all the work below.
        Ro.ComputeOffsetDirection(Poly.Poly_red, Route, ed, pline1, pline2, quantity, QT, allack, Nokj1)
        ' Missing polylines or a zero quantity end the method with nothing drawn. VB's Or
        ' evaluates all three tests, which is harmless here because none of them dereferences a
        ' polyline.
        If pline1 Is Nothing Or pline2 Is Nothing Or quantity = 0 Then
            Exit Sub
        End If
        ' Every vertex index of pline1 is also read from pline2, so the two vertex counts must
        ' match.
        If pline1.NumberOfVertices <> pline2.NumberOfVertices Then
            Exit Sub
        End If
        '数据准备
        If allack = True Then
            Dim hdL As New List(Of obmelia.PrileNor.PolyPT)
            Dim LppS As New List(Of obmelia.PrileNor.routePT) '创建star和en点
            Dim SN As String
            Dim SNLIST As New List(Of String)
            Dim Length, R As Double
            '读取pl图所有数据并赋值给hd
            For i = 0 To pline1.NumberOfVertices - 2
                Dim point01 As Point3d = pline1.GetPoint3dAt(i) '获取起点
                Dim point02 As Point3d = pline1.GetPoint3dAt(i + 1) '获取终点
                Dim point11 As Point3d = pline2.GetPoint3dAt(i) '获取起点
                Dim point12 As Point3d = pline2.GetPoint3dAt(i + 1) '获取终点
                ' Labels count up from Chr(65): segments 0, 1 and 2 get A, B and C.
                SN = Chr(65 + i)
                SNLIST.Add(SN)
                Dim polyline1light As New Line(point01, point02)
                '进出角度计算
                Dim Angle1, Angle2 As Double
                Dim SSS As String
                ' Each end angle comes from the direction helper. The start angle uses the
                ' segment's own endpoints plus pline2's end vertex; the end angle uses the
                ' reversed segment plus pline2's start vertex.
                Ro.Sheet_Metal.direction(point01, point02, point12, Angle1, SSS)
                Ro.Sheet_Metal.direction(point02, point01, point11, Angle2, SSS)
                Length = polyline1light.Length '长度
                ' For a closed polyline whose closing segment is an arc, the first segment also
                ' passes that arc's centre to the helper for R.
                If pline1.Closed = True And i = 0 Then
                    If pline1.GetBulgeAt(pline1.NumberOfVertices - 1) <> 0 Then
                        Dim arc As CircularArc2d = pline1.GetArcSegment2dAt(pline1.NumberOfVertices - 1)
                        Ro.Sheet_Metal.direction(New Point3d(arc.Center.X, arc.Center.Y, 0), point01, point02, R, "")
                    End If
                End If
                ' When the following segment is curved, the helper is called again with that arc's
                ' centre as its third point to get R.
                If pline1.GetBulgeAt(i + 1) <> 0 Then
                    Dim arc As CircularArc2d = pline1.GetArcSegment2dAt(i + 1)
                    Ro.Sheet_Metal.direction(point01, point02, New Point3d(arc.Center.X, arc.Center.Y, 0), R, "")
                End If
                ' The two angles are passed as 180 minus the helper's values. For example, a
                ' helper angle of 30 is passed as 150. The loop below takes 180 minus
                ' hdL(i).Angle1 and hdL(i).Angle2 again.
                hdL.Add(New obmelia.PrileNor.PolyPT(Poly.Poly_red, Poly.Poly_white, Poly.Thickness, Poly.RMthickness,
                                               Length, 180 - Angle1, 180 - Angle2, quantity, Poly.K, 1, SN, Nothing))
            Next
            '查找一同的首尾角度
            R = pline1.GetBulgeAt(pline1.NumberOfVertices - 1)
            ' A closed polyline also has a segment from the last vertex back to vertex 0. Its
            ' label is the next letter: with 4 vertices the open segments are A, B and C, and the
            ' closing one is D.
            If pline1.Closed = True Then
                '获取第一段的起始角（Angle1）和上一段的终止角（Angle2）  
                SN = Chr(65 + pline1.NumberOfVertices - 1)
                ' A straight closing segment gets its own record, built exactly like those in the
                ' loop.
                If R = 0 Then
                    Dim point01 As Point3d = pline1.GetPoint3dAt(pline1.NumberOfVertices - 1) '获取起点
                    Dim point02 As Point3d = pline1.GetPoint3dAt(0) '获取终点
                    Dim point11 As Point3d = pline2.GetPoint3dAt(pline2.NumberOfVertices - 1) '获取起点
                    Dim point12 As Point3d = pline2.GetPoint3dAt(0) '获取终点
                    Dim polyline1light01 As New Line(point01, point02)
                    '进出角度计算
                    Dim Angle1, Angle2, length01 As Double
                    Dim SSS As String
                    Ro.Sheet_Metal.direction(point01, point02, point12, Angle1, SSS)
                    Ro.Sheet_Metal.direction(point02, point01, point11, Angle2, SSS)
                    length01 = polyline1light01.Length '长度
                    hdL.Add(New obmelia.PrileNor.PolyPT(Poly.Poly_red, Poly.Poly_white, Poly.Thickness, Poly.RMthickness,
                                                   length01, 180 - Angle1, 180 - Angle2, quantity, Poly.K, 1, SN, Nothing))
                Else

                    ' A curved closing segment gets no new record. It goes into LppS as a routePT
                    ' between the last index and 0, carrying the profile's own length and angles.
                    Dim pl1CT As New obmelia.PrileNor.PolyPT(Poly.Poly_red, Poly.Poly_white, Poly.Thickness, Poly.RMthickness,
                                                   Poly.Lenght, Poly.Angle1, Poly.Angle2, quantity, Poly.K, 1, SN, Nothing)
                    LppS.Add(New obmelia.PrileNor.routePT(pline1, pline2, pl1CT, pline1.NumberOfVertices - 1, 0, QT, False, False, SN))
                End If
            End If
            '标注文字  圆弧展开数 展开
            If Ro.LenAndSet = 1 Then
                ' In share mode, a note with the number of shares is written vertically, one
                ' character per line.
                Dim Text01 As String = "当前材料下料" & Ro.CIRsegmentation & "份"
                Dim sb As New Text.StringBuilder
                ' Each character is followed by \P, MText's paragraph break. For the text "AB"
                ' this builds "A\PB\P".
                For Each c As Char In Text01 : sb.Append(c) : sb.Append("\P") : Next
                ' Cutting the last two characters removes the trailing \P, leaving "A\PB". The
                ' guard keeps a short string from getting a negative length.
                If sb.Length >= 2 Then sb.Length -= 2
                '创建标注点defpoint
                Dim TEXTPoint As New Point3d(Startpoint.X - 20, Startpoint.Y - hdL(0).Lenght, 0)
                Dim TEXT1 As New MText()
                TEXT1.Location = TEXTPoint
                TEXT1.TextHeight = 20
                TEXT1.Contents = sb.ToString
                TEXT1.Attachment = AttachmentPoint.BottomCenter
                TEXT1.ColorIndex = 1
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite) '打开模型空间
                    btr.AppendEntity(TEXT1)
                    trans.AddNewlyCreatedDBObject(TEXT1, True) '添加创建对象
                    trans.Commit()
                End Using
            End If
            ' startpoint01 keeps the original Y, so the row can be reset after each piece.
            Dim startpoint01 As Point3d = Startpoint
            Dim SMObj As New valrirel.ROandSM
            Dim numColl As Integer = 0
            ' Records are laid out by OPEN3 in list order, and the same SMObj is passed to every
            ' call.
            For i = 0 To hdL.Count - 1
                hdL(i).StartPoint = Startpoint
                '直线处理   用于平板拼接
                If i < hdL.Count - 1 Then
                    ' lastp is True only for the final record, so OPEN3 can recognise the last
                    ' piece.
                    SMObj.lastp = False
                Else
                    SMObj.lastp = True
                End If
                ' With Join set, CT_st and CT_en each flip on every iteration, so consecutive
                ' records see opposite values.
                If Ro.Join Then
                    If SMObj.CT_st Then
                        SMObj.CT_st = False
                    ElseIf SMObj.CT_st = False Then
                        SMObj.CT_st = True
                    End If
                    If SMObj.CT_en Then
                        SMObj.CT_en = False
                    ElseIf SMObj.CT_en = False Then
                        SMObj.CT_en = True
                    End If
                End If
                ' Once numColl is above zero, each end angle other than 90° gives a joint
                ' thickness. The bend is twice the angle's distance from 90°, and the thickness is
                ' Thickness·sin(bend). For example, angle 60 and Thickness 2 give |90−60|·2 = 60°,
                ' and 2·sin 60° ≈ 1.732.
                If Ro.Join And numColl > 0 Then
                    Dim angle11 As Double = 180 - hdL(i).Angle1
                    Dim angle22 As Double = 180 - hdL(i).Angle2
                    If angle11 <> 90 Then
                        Dim ABJ As Double = Math.Abs((90 - angle11) * 2)
                        Dim ABJRD As Double = ABJ * Math.PI / 180
                        SMObj.Thinckness_CT_st = hdL(i).Thickness * Math.Sin(ABJRD)
                    End If
                    If angle22 <> 90 Then
                        Dim ABJ As Double = Math.Abs((90 - angle22) * 2)
                        Dim ABJRD As Double = ABJ * Math.PI / 180
                        SMObj.Thinckness_CT_en = hdL(i).Thickness * Math.Sin(ABJRD)
                    End If
                End If
                ' Records without a red profile are skipped. Before OPEN3 runs, the record's label
                ' is cleared and JoinPC is switched off.
                If hdL(i).Poly_red IsNot Nothing Then
                    hdL(i).SN = ""
                    Ro.JoinPC = False
                    Ro.OPEN3(hdL, i, SMObj, New List(Of Line), Startpoint, numColl)
                End If
                ' While numColl is still zero after OPEN3, the next piece starts again at the
                ' original Y, keeping the current X.
                If Ro.Join And numColl = 0 Then
                    Startpoint = New Point3d(Startpoint.X, startpoint01.Y, 0)
                End If
            Next
        End If
    End Sub
    '圆弧路由的 CT
    Private Function CTpolyline(poly As Polyline, polypt As obmelia.PrileNor.PolyPT, RO As route_open) As Polyline
        '旋转bian
        Dim line As New Line(poly.GetPoint3dAt(0), poly.GetPoint3dAt(1))
        '直接使用 Angle 属性得到角度（以弧度为单位）
        Dim angle As Double = line.Angle - Math.PI / 2
        Dim RME As Matrix3d = Matrix3d.Rotation(-angle, Vector3d.ZAxis, poly.GetPoint3dAt(0))
        poly.TransformBy(RME)
        Dim midpt1 As Point3d = New Point3d
        Dim MAXpt As Point3d = New Point3d
        ' GETbox yields two points for the red profile. Only the first one's X is used, to pick
        ' the profile vertex that lies at that X.
        RO.GETbox(polypt.Poly_red, midpt1, MAXpt)
        Dim DXbase As Point3d = poly.GetPoint3dAt(0)
        ' The displacement carries the route's first vertex onto that profile vertex, so the route
        ' starts on the profile.
        Dim DXMOVE As Matrix3d = Matrix3d.Displacement(getmaxXpoly(midpt1.X, polypt.Poly_red) - DXbase)
        poly.TransformBy(DXMOVE)
        Return poly
    End Function
    ''' <summary>
    ''' Returns the first vertex of Poly whose X equals MAX_X exactly. If no vertex matches, the
    ''' function ends without a Return, and VB then yields the default Point3d, the origin.
    ''' </summary>
    Private Function getmaxXpoly(MAX_X As Double, Poly As Polyline) As Point3d
        For i = 0 To Poly.NumberOfVertices - 1
            Dim pt As Point3d = Poly.GetPoint3dAt(i)
            If pt.X = MAX_X Then
                Return pt
            End If
        Next
    End Function
    ''' <summary>
    ''' Builds a closed regular polygon inscribed in the circle, with sideCount vertices at equal
    ''' angles starting at startAngle degrees. Vertices are computed in the circle's plane
    ''' coordinates, and Normal plus Elevation map those 2D vertices back onto the circle in world
    ''' space. Layer, colour and similar properties are copied from the circle.
    ''' </summary>
    Public Function CircleinPolyline(cir As Circle, sideCount As Integer, Optional startAngle As Double = 0) As Polyline
        ' 检查参数是否有效
        If cir Is Nothing Then Throw New ArgumentNullException("cir")
        If cir.Radius <= 0 Then Throw New ArgumentException("圆的半径必须大于0。", "cir")
        If sideCount < 3 Then Throw New ArgumentOutOfRangeException("sideCount", "正多边形的边数不能小于3。")
        ' 获取圆所在平面的坐标系
        Dim normal As Vector3d = cir.Normal.GetNormal()
        ' WorldToPlane maps world points into the plane of the normal. The transformed centre's Z
        ' becomes the polygon's elevation.
        Dim matrix As Matrix3d = Matrix3d.WorldToPlane(normal)
        Dim transformedCenter As Point3d = cir.Center.TransformBy(matrix)
        ' 创建多边形
        Dim polygon As New Polyline(sideCount)
        polygon.Normal = normal
        polygon.Elevation = transformedCenter.Z
        ' 计算多边形顶点
        Dim radius As Double = cir.Radius
        ' startAngle arrives in degrees. For example, radius 10, centre (0,0), sideCount 4 and
        ' startAngle 0 give vertices (10,0), (0,10), (−10,0) and (0,−10).
        Dim angleOffset As Double = startAngle * Math.PI / 180.0
        Dim angleStep As Double = (2 * Math.PI) / sideCount
        For i As Integer = 0 To sideCount - 1
            Dim angle As Double = angleOffset + i * angleStep
            Dim x As Double = transformedCenter.X + radius * Math.Cos(angle)
            Dim y As Double = transformedCenter.Y + radius * Math.Sin(angle)
            Dim vertex As New Point2d(x, y)
            polygon.AddVertexAt(i, vertex, 0.0, 0.0, 0.0) ' bulge设置为0，不是圆弧段
        Next
        ' 闭合多边形
        polygon.Closed = True
        ' 设置多边形其他属性
        polygon.SetPropertiesFrom(cir)
        polygon.Thickness = cir.Thickness
        Return polygon
    End Function
    ''' <summary>
    ''' Approximates an arc by an open polyline of segmentCount straight chords. The segmentCount+1
    ''' points are taken at equal parameter steps and include both arc ends, so segmentCount 1 gives
    ''' a single chord between the end points.
    ''' </summary>
    Public Function ArcinPolyline(arc As Arc, segmentCount As Integer) As Polyline
        ' 检查参数是否有效
        If arc Is Nothing Then
            Throw New ArgumentNullException("arc")
        End If
        If segmentCount < 1 Then
            Throw New ArgumentOutOfRangeException("segmentCount", "多段线段数必须大于或等于1。")
        End If
        ' 获取圆弧所在平面的坐标系
        Dim normal As Vector3d = arc.Normal.GetNormal()
        ' The same plane mapping as in CircleinPolyline; Normal and Elevation below carry the 2D
        ' vertices back onto the arc.
        Dim matrix As Matrix3d = Matrix3d.WorldToPlane(normal)
        Dim center As Point3d = arc.Center.TransformBy(matrix)
        ' 创建新的多段线对象
        Dim polyline As New Polyline(segmentCount + 1) ' +1 确保包括圆弧的终点
        polyline.Normal = normal
        polyline.Elevation = center.Z
        polyline.Closed = False ' 多段线不闭合
        ' 计算起始参数和总的参数范围
        Dim startParam As Double = arc.StartParam
        Dim totalParam As Double = arc.EndParam - startParam
        ' 从圆弧获取点并将其添加到多段线上
        For i As Integer = 0 To segmentCount
            Dim fraction As Double = i / segmentCount
            Dim paramValue As Double = startParam + totalParam * fraction
            Dim pointOnArc As Point3d = arc.GetPointAtParameter(paramValue)
            Dim transformedPoint As Point3d = pointOnArc.TransformBy(matrix)
            ' 添加顶点到多段线
            polyline.AddVertexAt(i, New Point2d(transformedPoint.X, transformedPoint.Y), 0.0, 0.0, 0.0) ' bulge设置为0
        Next
        ' 设置多段线属性以匹配圆弧
        polyline.SetPropertiesFrom(arc)
        Return polyline
    End Function
    ''' <summary>
    ''' Draws the flat development of the profile swept along ARCro. Each straight profile segment
    ''' becomes either a rectangular strip (offset radii of its ends equal within 0.01 and arc
    ''' longer than 5) or a ring sector, numbered 1, 2, 3 and so on. A scaled weld diagram carrying
    ''' the same numbers is added, then a frame around everything. The next layout position is
    ''' stored in RO.ArcSpacing, and the frame's right edge is returned through MAx_X. Everything is
    ''' appended in one transaction.
    ''' </summary>
    Private Sub open(polyPT As obmelia.PrileNor.PolyPT, ARCro As Arc, StartPoint As Point3d, RO As route_open, CMline As List(Of Line), includedAngle As Double, ByRef MAx_X As Double)
        Dim hdf As New dalbeno.LengthHelpers.ArcCenterHelper
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim pl As Polyline = polyPT.Poly_red
        Dim MINpt As Point3d = New Point3d
        Dim MAXpt As Point3d = New Point3d
        ' The first point from GETbox is used as the X origin: a vertex's X distance from it is
        ' the offset distance for that vertex's arc.
        RO.GETbox(pl, MINpt, MAXpt)
        Dim dimN As Integer = 1
        Dim Jalist As New List(Of Line)
        Dim AllMtextList As New List(Of MText)
        Dim alongST As Boolean
        ' along 1 and 2 set alongST. For along 3, GETnewSTEN1 is called below instead, and alongST
        ' keeps its default of False.
        If RO.along = 1 Then
            alongST = True
        End If
        If RO.along = 2 Then
            alongST = False
        End If
        ' bulgeLast holds the previous segment's bulge (0 before the first segment), which tells a
        ' straight segment whether an arc precedes it.
        Dim bulgeLast As Double
        Dim ssagcutList As New List(Of Entity)
        Dim ssup As Boolean = False
        '开始计算CMH的面积
        ''开始计算圆弧的坐标
        Dim maxPoint As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim minPoint As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        ' Text heights, gaps and offsets below are all multiples of TXTHi, so the whole layout
        ' scales with the value MinSegmentLength returns for the profile.
        Dim TXTHi As Double = RO.MinSegmentLength(pl)
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite) '打开模型空间
            '计算方式一Arctoarc 再把原弧子拉出来求交点
            '求长度直线
            Dim lenght As Double = Math.Sqrt((ARCro.EndPoint.X - ARCro.StartPoint.X) * (ARCro.EndPoint.X - ARCro.StartPoint.X) + (ARCro.EndPoint.Y - ARCro.StartPoint.Y) * (ARCro.EndPoint.Y - ARCro.StartPoint.Y))
            ' First sector centre: half the reference arc's chord right of StartPoint and 5·TXTHi
            ' above it. For example, chord 141.42 and TXTHi 10 give (X+70.71, Y+50).
            Dim startptCir As New Point3d(StartPoint.X + lenght / 2, StartPoint.Y + TXTHi * 5, 0)
            ' Segments j → j+1 up to the last vertex. The closing segment of a closed profile is
            ' not visited.
            For j = 0 To pl.NumberOfVertices - 2
                Dim startpt As Point3d = pl.GetPoint3dAt(j)
                Dim endpt As Point3d = pl.GetPoint3dAt(j + 1)
                Dim bulg1 As Double = pl.GetBulgeAt(j)
                Dim bulg2 As Double = pl.GetBulgeAt(j + 1)
                ' Offset arcs for the segment's two ends, each offset by that end's X distance
                ' from the box origin. GETarc_off returns Nothing when no arc results.
                Dim leftarc As Arc = GETarc_off(ARCro, startpt.X - MINpt.X)
                Dim rightarc As Arc = GETarc_off(ARCro, endpt.X - MINpt.X)
                ''画图
                ''下料线
                If bulg1 = 0 Then
                    ' LT and RT receive the ends of this segment's cut line from GETnewSTEN or
                    ' GETnewSTEN1.
                    Dim LT As Point3d = New Point3d
                    Dim RT As Point3d = New Point3d
                    Dim Angle As Double = Math.Round(RO.GETAngle(startpt, endpt), 5)
                    If RO.along = 3 Then
                        ' Jalist is passed along here and later drawn, transformed, as part of the
                        ' weld diagram.
                        RO.GETnewSTEN1(pl, polyPT.Poly_white, LT, RT, j, Angle, alongST, polyPT.Thickness, Jalist, CMline)
                    Else
                        RO.GETnewSTEN(pl, polyPT.Poly_white, LT, RT, j, Angle, alongST, polyPT.Thickness, Jalist, CMline)
                    End If
                    ' Next to a curved segment, the computed end is replaced by the profile vertex
                    ' itself: LT when the previous segment was curved, RT when the next one is.
                    If bulgeLast <> 0 Then
                        LT = startpt
                    End If
                    If bulg2 <> 0 Then
                        RT = endpt
                    End If
                    ' thickLine, the helper's measure of the LT→RT line, becomes the strip's
                    ' height.
                    Dim thickLine As Double = hdf.lineL(New Line(LT, RT))
                    ' Equal offset radii (within 0.01) mean both ends sit at the same distance
                    ' from the arc centre, so the segment unrolls to a rectangle as long as that
                    ' offset arc. Arcs of length 5 or less go to the sector branch.
                    If Math.Abs(leftarc.Radius - rightarc.Radius) < 0.01 And leftarc.Length > 5 Then
                        ' When the next segment is curved and InHoleBend is set, this strip's
                        ' entities are held in ssagcutList and appended after the loop rather than
                        ' at once.
                        If bulg2 <> 0 And RO.InHoleBend = True Then
                            ssup = True '开始更新ssup
                        Else
                            ssup = False
                        End If
                        ' The rectangle hangs down from StartPoint with width equal to the arc
                        ' length and height thickLine. For example, StartPoint (0,0), length 300
                        ' and thickLine 40 give corners (0,0), (0,−40), (300,−40) and (300,0).
                        Dim poly As New Polyline
                        poly.AddVertexAt(0, New Point2d(StartPoint.X, StartPoint.Y), 0, 0, 0)
                        poly.AddVertexAt(1, New Point2d(StartPoint.X, StartPoint.Y - thickLine), 0, 0, 0)
                        poly.AddVertexAt(2, New Point2d(StartPoint.X + leftarc.Length, StartPoint.Y - thickLine), 0, 0, 0)
                        poly.AddVertexAt(3, New Point2d(StartPoint.X + leftarc.Length, StartPoint.Y), 0, 0, 0)
                        '提取最大xy值
                        If poly.GetPoint3dAt(2).X > maxPoint.X Then
                            maxPoint = New Point3d(poly.GetPoint3dAt(2).X, maxPoint.Y, 0)
                        End If
                        If poly.GetPoint3dAt(0).Y > maxPoint.Y Then
                            maxPoint = New Point3d(maxPoint.X, poly.GetPoint3dAt(0).Y, 0)
                        End If
                        poly.Closed = True
                        poly.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then
                            poly.ColorIndex = RO.Sheet_Metal.acColor_JG
                            poly.Linetype = "Continuous"
                        End If
                        If ssup = False Then
                            btr.AppendEntity(poly)
                            trans.AddNewlyCreatedDBObject(poly, True)
                        Else
                            ssagcutList.Add(poly)
                            '添加到aglist
                        End If
                        '标数字
                        Dim Mtext As New MText()
                        ' The running number sits 4·TXTHi left of the strip, at half its height.
                        Mtext.Location = New Point3d(StartPoint.X - TXTHi * 4, StartPoint.Y - thickLine / 2, 0)
                        Mtext.TextHeight = TXTHi * 2
                        Mtext.Contents = dimN
                        Mtext.Attachment = AttachmentPoint.MiddleCenter
                        Mtext.ColorIndex = 2
                        If ssup = False Then
                            btr.AppendEntity(Mtext)
                            trans.AddNewlyCreatedDBObject(Mtext, True)
                        Else
                            ssagcutList.Add(Mtext)
                        End If
                        If Mtext.Location.X < minPoint.X Then
                            minPoint = New Point3d(Mtext.Location.X, minPoint.Y, 0)
                        End If
                        '标数  同图文一样文字
                        Dim Mtext1 As New MText()
                        ' A second copy of the number goes at the segment's midpoint in profile
                        ' coordinates. It is only collected here, then moved and drawn with the
                        ' weld diagram.
                        Dim JATXTLocation As New Point3d((startpt.X + endpt.X) / 2, (startpt.Y + endpt.Y) / 2, 0)
                        Mtext1.Location = JATXTLocation
                        Mtext1.TextHeight = polyPT.Thickness * 2
                        Mtext1.Contents = dimN
                        Mtext1.Attachment = AttachmentPoint.MiddleCenter
                        Mtext1.ColorIndex = 2
                        AllMtextList.Add(Mtext1)
                        ' Optional part number: the Numst prefix plus the running number, placed
                        ' beside the strip's left edge.
                        If RO.Num Then
                            Dim Linejax As New Line(poly.GetPoint3dAt(0), poly.GetPoint3dAt(1))
                            Dim txct As New Point3d((Linejax.StartPoint.X + Linejax.EndPoint.X) / 2, (Linejax.StartPoint.Y + Linejax.EndPoint.Y) / 2, 0)
                            Dim MtextNum5 As New MText()
                            MtextNum5.Location = New Point3d(txct.X + RO.NumberHeight * 3, txct.Y, 0)
                            MtextNum5.TextHeight = RO.NumberHeight
                            MtextNum5.Contents = RO.Numst & dimN
                            MtextNum5.Attachment = AttachmentPoint.MiddleCenter
                            MtextNum5.ColorIndex = RO.Sheet_Metal.SNcolor
                            If ssup = False Then
                                btr.AppendEntity(MtextNum5)
                                trans.AddNewlyCreatedDBObject(MtextNum5, True)
                            Else
                                ssagcutList.Add(MtextNum5)
                            End If
                        End If
                        ''标注展开数
                        StartPoint = New Point3d(StartPoint.X, StartPoint.Y - thickLine - 50 - TXTHi * 2, 0)
                        ' Before this line, StartPoint stepped down by the strip height plus 50
                        ' plus 2·TXTHi; thickLine 40 and TXTHi 10 move it down by 110. StartPoint
                        ' is a ByVal copy, so the caller's point is unchanged.
                        Dim dimLinear As New RotatedDimension()
                        RO.Sheet_Metal.GETdimStyle_Layer(dimLinear, trans, db, 1)
                        dimLinear.Dimtxt = TXTHi
                        ' The horizontal dimension of the strip length runs along the top edge,
                        ' with its text 2·TXTHi above.
                        dimLinear.XLine1Point = poly.GetPoint3dAt(0)
                        dimLinear.XLine2Point = poly.GetPoint3dAt(3)
                        dimLinear.TextPosition = New Point3d(poly.GetPoint3dAt(0).X + (poly.GetPoint3dAt(3).X - poly.GetPoint3dAt(0).X) / 2, poly.GetPoint3dAt(0).Y + dimLinear.Dimtxt * 2, 0)
                        dimLinear.DimLinePoint = poly.GetPoint3dAt(0)
                        dimLinear.Dimasz = dimLinear.Dimtxt / 2
                        dimLinear.Dimexe = dimLinear.Dimtxt
                        dimLinear.Dimexo = dimLinear.Dimtxt
                        dimLinear.Layer = RO.Sheet_Metal.layerName3
                        If ssup = False Then
                            btr.AppendEntity(dimLinear)
                            trans.AddNewlyCreatedDBObject(dimLinear, True)
                        Else
                            ssagcutList.Add(dimLinear)
                        End If
                        '标铰接
                        Dim dimLinear1 As New RotatedDimension()
                        RO.Sheet_Metal.GETdimStyle_Layer(dimLinear1, trans, db, 1)
                        dimLinear1.Dimtxt = TXTHi / 1.5
                        dimLinear1.XLine1Point = poly.GetPoint3dAt(0)
                        dimLinear1.XLine2Point = poly.GetPoint3dAt(1)
                        dimLinear1.TextPosition = New Point3d(poly.GetPoint3dAt(0).X - dimLinear1.Dimtxt * 2, poly.GetPoint3dAt(0).Y - (poly.GetPoint3dAt(0).Y - poly.GetPoint3dAt(1).Y) / 2, 0)
                        dimLinear1.DimLinePoint = poly.GetPoint3dAt(0)
                        dimLinear1.Dimasz = dimLinear1.Dimtxt / 2
                        dimLinear1.Dimexe = dimLinear1.Dimtxt
                        dimLinear1.Dimexo = dimLinear1.Dimtxt
                        dimLinear1.Layer = RO.Sheet_Metal.layerName3
                        dimLinear1.Rotation = Math.PI / 2
                        If ssup = False Then
                            btr.AppendEntity(dimLinear1)
                            trans.AddNewlyCreatedDBObject(dimLinear1, True)
                        Else
                            ssagcutList.Add(dimLinear1)
                        End If
                        ' dimN grows only when a piece is drawn, so numbers stay consecutive when
                        ' curved segments are skipped.
                        dimN += 1
                    Else
                        Dim U As Double = 0
                        Dim ANGLE1 As Double = Angle
                        ' Cone-sector branch. The slant radius is the offset radius divided by the
                        ' cosine of the segment angle; the constant is π/180, converting degrees
                        ' to radians. For example, radius 100 and Angle 60° give lenr1 = 100/0.5 =
                        ' 200. An arc length of 50 then spans 50/200 = 0.25 rad, centred on 90°,
                        ' from π/2−0.125 to π/2+0.125.
                        Dim lenr1 As Double = Math.Abs(leftarc.Radius / Math.Cos(Math.Abs(ANGLE1) * 0.017453292519943295))
                        Dim angleLeft As Double = leftarc.Length / lenr1
                        Dim angleST1 As Double = Math.PI / 2 - angleLeft / 2
                        Dim angleEN1 As Double = Math.PI / 2 + angleLeft / 2
                        'bias
                        Dim bia1 As Double = U * angleLeft
                        'rigjt
                        Dim lenr2 As Double = Math.Abs(rightarc.Radius / Math.Cos(Math.Abs(ANGLE1) * 0.017453292519943295))
                        Dim angleright As Double = rightarc.Length / lenr2
                        ' With U at 0, the right arc starts at the same angle as the left one.
                        ' Both offset arcs keep ARCro's sweep θ, so each sector angle is
                        ' r·θ·cos(A)/r = θ·cos(A). The two arcs therefore span the same angle, and
                        ' l1 and l2 below join matching ends.
                        Dim angleST2 As Double = angleST1 - bia1
                        Dim angleEN2 As Double = angleright + angleST2
                        ' thck becomes the smaller slant radius; it stays 0 when both are equal.
                        Dim thck As Double
                        '获取偏移量
                        If lenr2 > lenr1 Then
                            thck = lenr1
                        End If
                        If lenr2 < lenr1 Then
                            thck = lenr2
                        End If
                        ' oughtZ is the height of the smaller arc's start point above the centre.
                        ' The next line moves the centre down by oughtZ and up by 5·TXTHi, so that
                        ' point ends 5·TXTHi above the centre's old Y. For example, thck 200 and
                        ' angleST2 ≈ 1.4458 rad give oughtZ ≈ 198.4.
                        Dim oughtZ As Double = thck * Math.Sin(angleST2)
                        '定义新圆心
                        startptCir = New Point3d(startptCir.X, startptCir.Y - oughtZ + TXTHi * 5, 0)
                        Dim ARCL As New Arc(startptCir, lenr1, angleST1, angleEN1)
                        ARCL.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then
                            ARCL.ColorIndex = RO.Sheet_Metal.acColor_JG
                            ARCL.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(ARCL)
                        trans.AddNewlyCreatedDBObject(ARCL, True)
                        Dim ARCR As New Arc(startptCir, lenr2, angleST2, angleEN2)
                        ARCR.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then
                            ARCR.ColorIndex = RO.Sheet_Metal.acColor_JG
                            ARCR.Linetype = "Continuous"
                        End If
                        btr.AppendEntity(ARCR)
                        trans.AddNewlyCreatedDBObject(ARCR, True)
                        '器材下料线的弧
                        Dim l1 As New Line(ARCL.StartPoint, ARCR.StartPoint)
                        ' l1, on the line above, joins the two arcs' start points, and l2 joins
                        ' their end points; together they close the sector outline.
                        Dim l2 As New Line(ARCL.EndPoint, ARCR.EndPoint)
                        Dim Line11, Line12, Line21, Line22 As Line
                        RO.GETline(ARCL, ARCR, Line11, Line12, Line21, Line22)
                        l1.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then l1.ColorIndex = RO.Sheet_Metal.acColor_JG : l1.Linetype = "Continuous"
                        btr.AppendEntity(l1)
                        trans.AddNewlyCreatedDBObject(l1, True)
                        l2.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then l2.ColorIndex = RO.Sheet_Metal.acColor_JG : l2.Linetype = "Continuous"
                        btr.AppendEntity(l2)
                        trans.AddNewlyCreatedDBObject(l2, True)
                        '标注
                        Dim MaxX = RO.getmaxlineX(l1, l2)
                        If MaxX > maxPoint.X Then
                            maxPoint = New Point3d(MaxX, maxPoint.Y, 0)
                        End If
                        Dim MaxYpt2 As New Point3d
                        If lenr1 > lenr2 Then
                            MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + lenr1 + TXTHi * 2, 0)
                        End If
                        If lenr1 < lenr2 Then
                            MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + lenr2 + TXTHi * 2, 0)
                        End If
                        ' A vertical dimension between the two radii, measured straight up from
                        ' the centre, gives the sector's radial width.
                        Dim dimLinear As New RotatedDimension()
                        RO.Sheet_Metal.GETdimStyle_Layer(dimLinear, trans, db, 1)
                        dimLinear.Dimtxt = TXTHi
                        dimLinear.XLine1Point = New Point3d(startptCir.X, startptCir.Y + lenr1, 0)
                        dimLinear.XLine2Point = New Point3d(startptCir.X, startptCir.Y + lenr2, 0)
                        dimLinear.TextPosition = MaxYpt2
                        dimLinear.DimLinePoint = dimLinear.XLine1Point
                        dimLinear.Dimasz = dimLinear.Dimtxt / 2
                        dimLinear.Dimexe = dimLinear.Dimtxt
                        dimLinear.Dimexo = dimLinear.Dimtxt
                        dimLinear.Layer = RO.Sheet_Metal.layerName3
                        dimLinear.Rotation = Math.PI / 2
                        btr.AppendEntity(dimLinear)
                        trans.AddNewlyCreatedDBObject(dimLinear, True)
                        If MaxYpt2.Y > maxPoint.Y Then
                            maxPoint = New Point3d(maxPoint.X, MaxYpt2.Y, 0)
                        End If
                        '标铰接
                        Dim MINXPointJAJ As Point3d = RO.getminlineX(l1, l2)
                        Dim MTextJAJ As New MText
                        ' The number sits 2·TXTHi left of the leftmost point that the helper finds
                        ' on the closing lines.
                        MTextJAJ.Location = New Point3d(MINXPointJAJ.X - TXTHi * 2, MINXPointJAJ.Y, 0)
                        MTextJAJ.TextHeight = TXTHi * 2
                        MTextJAJ.Contents = dimN
                        MTextJAJ.Attachment = AttachmentPoint.MiddleCenter
                        MTextJAJ.ColorIndex = 2
                        btr.AppendEntity(MTextJAJ)
                        trans.AddNewlyCreatedDBObject(MTextJAJ, True)
                        If MTextJAJ.Location.X < minPoint.X Then
                            minPoint = New Point3d(MTextJAJ.Location.X, minPoint.Y, 0)
                        End If
                        '标数
                        Dim JATXTLocation As New Point3d((startpt.X + endpt.X) / 2, (startpt.Y + endpt.Y) / 2, 0)
                        Dim MtextNum2 As New MText()
                        MtextNum2.Location = JATXTLocation
                        MtextNum2.TextHeight = polyPT.Thickness * 2
                        MtextNum2.Contents = dimN
                        MtextNum2.Attachment = AttachmentPoint.MiddleCenter
                        MtextNum2.ColorIndex = 2
                        AllMtextList.Add(MtextNum2)
                        Dim MaxXLINE As Double
                        If lenr2 > lenr1 Then
                            MaxXLINE = lenr2
                        End If
                        If lenr2 < lenr1 Then
                            MaxXLINE = lenr1
                        End If
                        Dim Cpoll2 As Double = 0
                        If RO.Num Then
                            Dim center2 As Point3d = RO.getcenlineX(l1, l2)
                            Dim MtextNum5 As New MText()
                            MtextNum5.Location = New Point3d(center2.X, center2.Y + RO.NumberHeight * 2, 0)
                            MtextNum5.TextHeight = RO.NumberHeight
                            MtextNum5.Contents = RO.Numst & dimN
                            MtextNum5.Attachment = AttachmentPoint.MiddleCenter
                            MtextNum5.ColorIndex = RO.Sheet_Metal.SNcolor
                            btr.AppendEntity(MtextNum5)
                            trans.AddNewlyCreatedDBObject(MtextNum5, True)
                        End If
                        ' The next centre moves up by the larger slant radius; Cpoll2 adds 0.
                        startptCir = New Point3d(startptCir.X, startptCir.Y + MaxXLINE + Cpoll2, 0)
                        dimN += 1
                    End If
                End If
                ' This is updated for straight and curved segments alike, so the next iteration
                ' sees this segment's bulge.
                bulgeLast = bulg1
            Next
            ' Deferred strips are appended only now, after every segment has been handled.
            For Each ssag In ssagcutList
                btr.AppendEntity(ssag)
                trans.AddNewlyCreatedDBObject(ssag, True)
            Next
            ' The last line in Jalist is dropped before the diagram is drawn. Jalist must hold at
            ' least one line at this point, or this call throws.
            Jalist.Remove(Jalist(Jalist.Count - 1))
            '移动到下面
            '创作用于焊接的SMH
            Dim midle As New Point3d(StartPoint.X + (maxPoint.X - StartPoint.X) / 1.5 / 2, StartPoint.Y - (maxPoint.X - StartPoint.X) / 1.5, 0)
            ' The weld diagram goes below the final StartPoint, which by now has stepped below the
            ' lowest strip. D = (maxPoint.X − StartPoint.X)/1.5 sets both its size and its
            ' position. For example, a layout width of 1500 gives D = 1000 and a point 500 right
            ' of and 1000 below StartPoint.
            Dim DIsss As Double = (maxPoint.X - StartPoint.X) / 1.5
            Dim RTM1, RTM2 As Matrix3d
            Dim SCALE As Double
            ' GETM3D returns two transforms and the scale. Every diagram entity receives RTM1 and
            ' then RTM2, in that order.
            RO.GETM3D(pl, midle, DIsss, RTM1, RTM2, SCALE)
            '_________________
            Dim GAIOPLSS As Polyline = polyPT.Poly_red.Clone
            ' The profile is cloned before it is transformed, so the caller's polylines keep their
            ' place.
            Dim gaiopL2 As Polyline = polyPT.Poly_white.Clone
            GAIOPLSS.TransformBy(RTM1)
            gaiopL2.TransformBy(RTM1)
            GAIOPLSS.TransformBy(RTM2)
            gaiopL2.TransformBy(RTM2)
            For Each jacl In Jalist
                jacl.TransformBy(RTM1)
                jacl.TransformBy(RTM2)
                jacl.ColorIndex = 1
                btr.AppendEntity(jacl)
                trans.AddNewlyCreatedDBObject(jacl, True)
            Next
            For Each mtextItem In AllMtextList
                mtextItem.TransformBy(RTM1)
                mtextItem.TransformBy(RTM2)
                btr.AppendEntity(mtextItem)
                trans.AddNewlyCreatedDBObject(mtextItem, True)
            Next
            btr.AppendEntity(GAIOPLSS)
            trans.AddNewlyCreatedDBObject(GAIOPLSS, True)
            btr.AppendEntity(gaiopL2)
            trans.AddNewlyCreatedDBObject(gaiopL2, True)
            Dim minpt1 As New Point3d
            Dim maxpt1 As New Point3d
            RO.GETbox(GAIOPLSS, minpt1, maxpt1)
            '标比例
            Dim MtextBL As New MText()
            MtextBL.Location = New Point3d(StartPoint.X + (maxPoint.X - StartPoint.X) / 1.5 / 2, minpt1.Y + (minpt1.X - maxpt1.X) / 15 * 2, 0)
            MtextBL.TextHeight = (minpt1.X - maxpt1.X) / 15
            ' Math.Round(SCALE, 2) prints a scale of 2.3456 as 1 : 2.35.
            MtextBL.Contents = "焊接示意图---比例  1 : " & Math.Round(SCALE, 2)
            MtextBL.Attachment = AttachmentPoint.MiddleCenter
            MtextBL.ColorIndex = 2
            btr.AppendEntity(MtextBL)
            trans.AddNewlyCreatedDBObject(MtextBL, True)
            ' minPoint.Y is lowered to maxpt1.Y when that is lower, extending the frame down
            ' toward the diagram.
            If maxpt1.Y < minPoint.Y Then
                minPoint = New Point3d(minPoint.X, maxpt1.Y, 0)
            End If
            '标个区域
            Dim RECTarea As New Polyline
            ' The frame rectangle keeps a 100-unit margin around the tracked bounds. Colour 0 is
            ' ByBlock.
            RECTarea.AddVertexAt(0, New Point2d(minPoint.X - 100, minPoint.Y - 100), 0, 0, 0) : RECTarea.AddVertexAt(1, New Point2d(maxPoint.X + 100, minPoint.Y - 100), 0, 0, 0)
            RECTarea.AddVertexAt(2, New Point2d(maxPoint.X + 100, maxPoint.Y + 100), 0, 0, 0) : RECTarea.AddVertexAt(3, New Point2d(minPoint.X - 100, maxPoint.Y + 100), 0, 0, 0)
            RECTarea.ColorIndex = 0
            RECTarea.Closed = True
            btr.AppendEntity(RECTarea)
            trans.AddNewlyCreatedDBObject(RECTarea, True)
            ' MAx_X is the frame's right edge, so maxPoint.X 2500 gives 2600; OpenrouteCir places
            ' its preview from this value.
            MAx_X = maxPoint.X + 100
            '圆弧下料件正式
            RO.ArcSpacing = New Point3d(maxPoint.X + 500, maxPoint.Y, 0)
            'D 标相关信息
            If RO.LenAndSet = 1 Then
                Dim Text01 As String = "当前材料下料" & RO.CIRsegmentation & "份"
                ' In share mode, a one-line note is centred above the frame. Its height is one
                ' sixteenth of the bounds' width, so a width of 1600 gives height 100, and the
                ' note is placed 100 above the frame's top edge.
                Dim sz As Double = (maxPoint.X - minPoint.X) / 2 / 8
                Dim X1 As Double = minPoint.X + (maxPoint.X - minPoint.X) / 2
                Dim TEXTPoint As New Point3d(X1, RECTarea.GetPoint3dAt(3).Y + sz, 0)
                Dim TEXT1 As New MText()
                TEXT1.Location = TEXTPoint
                TEXT1.TextHeight = sz
                TEXT1.Contents = Text01
                TEXT1.Attachment = AttachmentPoint.MiddleCenter
                TEXT1.ColorIndex = 1
                btr.AppendEntity(TEXT1)
                trans.AddNewlyCreatedDBObject(TEXT1, True)
            End If
            trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Full-circle counterpart of open: offset circles replace offset arcs, and circumferences
    ''' replace arc lengths. Equal offset radii still unroll to a strip. Otherwise a horizontal
    ''' segment (Angle 0 or 180) gives a flat ring drawn as two concentric circles, and any other
    ''' angle gives a cone sector as in open. The weld diagram and frame are drawn the same way, but
    ''' no share-count note is added.
    ''' </summary>
    Private Sub open_1(polyPT As obmelia.PrileNor.PolyPT, Cirro As Circle, StartPoint As Point3d, RO As route_open, CMline As List(Of Line), includedAngle As Double, ByRef MAx_X As Double)
        Dim hdf As New dalbeno.LengthHelpers.ArcCenterHelper
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim pl As Polyline = polyPT.Poly_red
        Dim MINpt As Point3d = New Point3d
        Dim MAXpt As Point3d = New Point3d
        RO.GETbox(pl, MINpt, MAXpt)
        Dim dimN As Integer = 1
        Dim Jalist As New List(Of Line)
        Dim AllMtextList As New List(Of MText)
        Dim alongST As Boolean
        If RO.along = 1 Then
            alongST = True
        End If
        If RO.along = 2 Then
            alongST = False
        End If
        Dim bulgeLast As Double
        Dim ssagcutList As New List(Of Entity)
        Dim ssup As Boolean = False
        '开始计算CMH的面积
        ''开始计算圆弧的坐标
        Dim maxPoint As New Point3d(Double.MinValue, Double.MinValue, Double.MinValue)
        Dim minPoint As New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Dim TXTHi As Double = RO.MinSegmentLength(pl)
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite) '打开模型空间
            ' The first centre sits one circle radius right of and one radius above StartPoint.
            Dim startptCir As New Point3d(StartPoint.X + Cirro.Radius, StartPoint.Y + Cirro.Radius, 0)
            For j = 0 To pl.NumberOfVertices - 2
                Dim startpt As Point3d = pl.GetPoint3dAt(j)
                Dim endpt As Point3d = pl.GetPoint3dAt(j + 1)
                Dim bulg1 As Double = pl.GetBulgeAt(j)
                Dim bulg2 As Double = pl.GetBulgeAt(j + 1)
                ' Offset circles for the segment's two ends. GETCir_off returns Nothing when no
                ' circle results.
                Dim leftarc As Circle = GETCir_off(Cirro, startpt.X - MINpt.X)
                Dim rightarc As Circle = GETCir_off(Cirro, endpt.X - MINpt.X)
                ''画图
                ''下料线
                If bulg1 = 0 Then
                    Dim LT As Point3d = New Point3d
                    Dim RT As Point3d = New Point3d
                    ' The angle is rounded to 5 decimals before the exact tests against 0 and 180
                    ' below, so a value such as 179.9999999 counts as 180.
                    Dim Angle As Double = Math.Round(RO.GETAngle(startpt, endpt), 5)
                    If RO.along = 3 Then
                        RO.GETnewSTEN1(pl, polyPT.Poly_white, LT, RT, j, Angle, alongST, polyPT.Thickness, Jalist, CMline)
                    Else
                        RO.GETnewSTEN(pl, polyPT.Poly_white, LT, RT, j, Angle, alongST, polyPT.Thickness, Jalist, CMline)
                    End If
                    If bulgeLast <> 0 Then
                        LT = startpt
                    End If
                    If bulg2 <> 0 Then
                        RT = endpt
                    End If
                    Dim thickLine As Double = hdf.lineL(New Line(LT, RT))
                    ' The same strip test as in open, with the circumference as length; radius 100
                    ' unrolls to a strip about 628.32 long.
                    If Math.Abs(leftarc.Radius - rightarc.Radius) < 0.01 And leftarc.Circumference > 5 Then
                        If bulg2 <> 0 And RO.InHoleBend = True Then
                            ssup = True '开始更新ssup
                        Else
                            ssup = False
                        End If
                        Dim poly As New Polyline
                        poly.AddVertexAt(0, New Point2d(StartPoint.X, StartPoint.Y), 0, 0, 0)
                        poly.AddVertexAt(1, New Point2d(StartPoint.X, StartPoint.Y - thickLine), 0, 0, 0)
                        poly.AddVertexAt(2, New Point2d(StartPoint.X + leftarc.Circumference, StartPoint.Y - thickLine), 0, 0, 0)
                        poly.AddVertexAt(3, New Point2d(StartPoint.X + leftarc.Circumference, StartPoint.Y), 0, 0, 0)
                        '提取最大xy值
                        If poly.GetPoint3dAt(2).X > maxPoint.X Then
                            maxPoint = New Point3d(poly.GetPoint3dAt(2).X, maxPoint.Y, 0)
                        End If
                        If poly.GetPoint3dAt(0).Y > maxPoint.Y Then
                            maxPoint = New Point3d(maxPoint.X, poly.GetPoint3dAt(0).Y, 0)
                        End If
                        poly.Closed = True
                        poly.Layer = RO.Sheet_Metal.layerName1
                        If RO.Sheet_Metal.Bylayer1 = False Then
                            poly.ColorIndex = RO.Sheet_Metal.acColor_JG
                            poly.Linetype = "Continuous"
                        End If
                        If ssup = False Then
                            btr.AppendEntity(poly)
                            trans.AddNewlyCreatedDBObject(poly, True)
                        Else
                            ssagcutList.Add(poly)
                            '添加到aglist
                        End If
                        '标数字
                        Dim Mtext As New MText()
                        Mtext.Location = New Point3d(StartPoint.X - TXTHi * 4, StartPoint.Y - thickLine / 2, 0)
                        Mtext.TextHeight = TXTHi * 2
                        Mtext.Contents = dimN
                        Mtext.Attachment = AttachmentPoint.MiddleCenter
                        Mtext.ColorIndex = 2
                        If ssup = False Then
                            btr.AppendEntity(Mtext)
                            trans.AddNewlyCreatedDBObject(Mtext, True)
                        Else
                            ssagcutList.Add(Mtext)
                        End If
                        If Mtext.Location.X < minPoint.X Then
                            minPoint = New Point3d(Mtext.Location.X, minPoint.Y, 0)
                        End If
                        '标数  同图文一样文字
                        Dim Mtext1 As New MText()
                        Dim JATXTLocation As New Point3d((startpt.X + endpt.X) / 2, (startpt.Y + endpt.Y) / 2, 0)
                        Mtext1.Location = JATXTLocation
                        Mtext1.TextHeight = polyPT.Thickness * 2
                        Mtext1.Contents = dimN
                        Mtext1.Attachment = AttachmentPoint.MiddleCenter
                        Mtext1.ColorIndex = 2
                        AllMtextList.Add(Mtext1)
                        If RO.Num Then
                            Dim Linejax As New Line(poly.GetPoint3dAt(0), poly.GetPoint3dAt(1))
                            Dim txct As New Point3d((Linejax.StartPoint.X + Linejax.EndPoint.X) / 2, (Linejax.StartPoint.Y + Linejax.EndPoint.Y) / 2, 0)
                            Dim MtextNum5 As New MText()
                            MtextNum5.Location = New Point3d(txct.X + RO.NumberHeight * 3, txct.Y, 0)
                            MtextNum5.TextHeight = RO.NumberHeight
                            MtextNum5.Contents = RO.Numst & dimN
                            MtextNum5.Attachment = AttachmentPoint.MiddleCenter
                            MtextNum5.ColorIndex = RO.Sheet_Metal.SNcolor
                            If ssup = False Then
                                btr.AppendEntity(MtextNum5)
                                trans.AddNewlyCreatedDBObject(MtextNum5, True)
                            Else
                                ssagcutList.Add(MtextNum5)
                            End If
                        End If
                        ''标注展开数
                        StartPoint = New Point3d(StartPoint.X, StartPoint.Y - thickLine - 50 - TXTHi * 2, 0)
                        Dim dimLinear As New RotatedDimension()
                        RO.Sheet_Metal.GETdimStyle_Layer(dimLinear, trans, db, 1)
                        dimLinear.Dimtxt = TXTHi
                        dimLinear.XLine1Point = poly.GetPoint3dAt(0)
                        dimLinear.XLine2Point = poly.GetPoint3dAt(3)
                        dimLinear.TextPosition = New Point3d(poly.GetPoint3dAt(0).X + (poly.GetPoint3dAt(3).X - poly.GetPoint3dAt(0).X) / 2, poly.GetPoint3dAt(0).Y + dimLinear.Dimtxt * 2, 0)
                        dimLinear.DimLinePoint = poly.GetPoint3dAt(0)
                        dimLinear.Dimasz = dimLinear.Dimtxt / 2
                        dimLinear.Dimexe = dimLinear.Dimtxt
                        dimLinear.Dimexo = dimLinear.Dimtxt
                        dimLinear.Layer = RO.Sheet_Metal.layerName3
                        If ssup = False Then
                            btr.AppendEntity(dimLinear)
                            trans.AddNewlyCreatedDBObject(dimLinear, True)
                        Else
                            ssagcutList.Add(dimLinear)
                        End If
                        '标铰接
                        Dim dimLinear1 As New RotatedDimension()
                        RO.Sheet_Metal.GETdimStyle_Layer(dimLinear1, trans, db, 1)
                        dimLinear1.Dimtxt = TXTHi / 1.5
                        dimLinear1.XLine1Point = poly.GetPoint3dAt(0)
                        dimLinear1.XLine2Point = poly.GetPoint3dAt(1)
                        dimLinear1.TextPosition = New Point3d(poly.GetPoint3dAt(0).X - dimLinear1.Dimtxt * 2, poly.GetPoint3dAt(0).Y - (poly.GetPoint3dAt(0).Y - poly.GetPoint3dAt(1).Y) / 2, 0)
                        dimLinear1.DimLinePoint = poly.GetPoint3dAt(0)
                        dimLinear1.Dimasz = dimLinear1.Dimtxt / 2
                        dimLinear1.Dimexe = dimLinear1.Dimtxt
                        dimLinear1.Dimexo = dimLinear1.Dimtxt
                        dimLinear1.Layer = RO.Sheet_Metal.layerName3
                        dimLinear1.Rotation = Math.PI / 2
                        If ssup = False Then
                            btr.AppendEntity(dimLinear1)
                            trans.AddNewlyCreatedDBObject(dimLinear1, True)
                        Else
                            ssagcutList.Add(dimLinear1)
                        End If
                        dimN += 1
                    Else
                        '完全不一样
                        Dim U As Double = 0
                        Dim ANGLE1 As Double = Angle
                        ' A horizontal segment unrolls to a flat ring between the two offset
                        ' radii, drawn as two full circles on one centre.
                        If ANGLE1 = 0 Or ANGLE1 = 180 Then
                            Dim MAXRADIUS As Double = Math.Max(leftarc.Radius, rightarc.Radius)
                            ' The centre first moves up by 1.5 times the larger radius, and after
                            ' drawing it moves up by the larger radius again. Rings of radius 100
                            ' and 150 therefore advance it by 225 and then by 150.
                            startptCir = New Point3d(startptCir.X, startptCir.Y + MAXRADIUS * 1.5, 0)
                            Dim CIR1 As New Circle(startptCir, Vector3d.ZAxis, leftarc.Radius)
                            CIR1.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then
                                CIR1.ColorIndex = RO.Sheet_Metal.acColor_JG
                                CIR1.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(CIR1)
                            trans.AddNewlyCreatedDBObject(CIR1, True)
                            Dim CIR2 As New Circle(startptCir, Vector3d.ZAxis, rightarc.Radius)
                            CIR2.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then
                                CIR2.ColorIndex = RO.Sheet_Metal.acColor_JG
                                CIR2.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(CIR2)
                            trans.AddNewlyCreatedDBObject(CIR2, True)
                            '标准弧angle 11
                            Dim MaxYpt2 As New Point3d
                            If CIR1.Radius > CIR2.Radius Then
                                MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + CIR1.Radius + TXTHi * 2, 0)
                            End If
                            If CIR1.Radius < CIR2.Radius Then
                                MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + CIR2.Radius + TXTHi * 2, 0)
                            End If
                            Dim dimLinear As New RotatedDimension()
                            RO.Sheet_Metal.GETdimStyle_Layer(dimLinear, trans, db, 1)
                            dimLinear.Dimtxt = TXTHi
                            dimLinear.XLine1Point = New Point3d(startptCir.X, startptCir.Y + CIR1.Radius, 0)
                            dimLinear.XLine2Point = New Point3d(startptCir.X, startptCir.Y + CIR2.Radius, 0)
                            dimLinear.TextPosition = MaxYpt2
                            dimLinear.DimLinePoint = dimLinear.XLine1Point
                            dimLinear.Dimasz = dimLinear.Dimtxt / 2
                            dimLinear.Dimexe = dimLinear.Dimtxt
                            dimLinear.Dimexo = dimLinear.Dimtxt
                            dimLinear.Layer = RO.Sheet_Metal.layerName3
                            dimLinear.Rotation = Math.PI / 2
                            btr.AppendEntity(dimLinear)
                            trans.AddNewlyCreatedDBObject(dimLinear, True)
                            If MaxYpt2.Y > maxPoint.Y Then
                                maxPoint = New Point3d(maxPoint.X, MaxYpt2.Y, 0)
                            End If
                            '标铰接
                            Dim MaxXpoint As Double = Math.Min(startptCir.X - CIR1.Radius, startptCir.X - CIR2.Radius)
                            ' The number sits 2·TXTHi left of the ring's leftmost edge, which is
                            ' the smaller of the centre X minus either radius.
                            Dim MaxXpt As New Point3d(MaxXpoint, startptCir.Y, 0)
                            Dim MaxXText As New MText
                            MaxXText.Location = New Point3d(MaxXpt.X - TXTHi * 2, MaxXpt.Y, 0)
                            MaxXText.TextHeight = TXTHi * 2
                            MaxXText.Contents = dimN
                            MaxXText.Attachment = AttachmentPoint.MiddleCenter
                            MaxXText.ColorIndex = 2
                            btr.AppendEntity(MaxXText)
                            trans.AddNewlyCreatedDBObject(MaxXText, True)
                            If MaxXText.Location.X < minPoint.X Then
                                minPoint = New Point3d(MaxXText.Location.X, minPoint.Y, 0)
                            End If
                            ''标数
                            Dim JATXTLocation As New Point3d((startpt.X + endpt.X) / 2, (startpt.Y + endpt.Y) / 2, 0)
                            Dim MtextNum2 As New MText()
                            MtextNum2.Location = JATXTLocation
                            MtextNum2.TextHeight = polyPT.Thickness * 2
                            MtextNum2.Contents = dimN
                            MtextNum2.Attachment = AttachmentPoint.MiddleCenter
                            MtextNum2.ColorIndex = 2
                            AllMtextList.Add(MtextNum2)
                            Dim Circleadd2 As Double
                            If CIR1.Radius < CIR2.Radius Then
                                Circleadd2 = CIR2.Radius
                            End If
                            If CIR1.Radius > CIR2.Radius Then
                                Circleadd2 = CIR1.Radius
                            End If
                            Dim CircleADD1 As Double = 0
                            ' The optional part number goes above the middle of the ring's left
                            ' band, between the two radii.
                            Dim Linenum As New Line(New Point3d(startptCir.X - CIR1.Radius, startptCir.Y, 0), New Point3d(startptCir.X - CIR2.Radius, startptCir.Y, 0))
                            Dim Linenumcan As Point3d = New Point3d((Linenum.StartPoint.X + Linenum.EndPoint.X) / 2, (Linenum.StartPoint.Y + Linenum.EndPoint.Y) / 2, 0)
                            If RO.Num Then
                                Dim Num As Point3d = Linenumcan
                                Dim MtextNum As MText = New MText
                                MtextNum.Location = New Point3d(Num.X, Num.Y + RO.NumberHeight * 2, 0)
                                MtextNum.TextHeight = RO.NumberHeight
                                MtextNum.Contents = RO.Numst & dimN
                                MtextNum.Attachment = AttachmentPoint.MiddleCenter
                                MtextNum.ColorIndex = RO.Sheet_Metal.SNcolor
                                btr.AppendEntity(MtextNum)
                                trans.AddNewlyCreatedDBObject(MtextNum, True)
                            End If
                            startptCir = New Point3d(startptCir.X, startptCir.Y + Circleadd2 + CircleADD1, 0)
                            dimN += 1
                        End If
                        '两个值不一样
                        If ANGLE1 <> 0 And ANGLE1 <> 180 Then
                            ' Cone sector for a full circle: with a sweep of 2π, the sector angle
                            ' is 2π·cos(A). For example, radius 100 at 60° gives slant radius 200
                            ' and angle 628.32/200 ≈ 3.1416 rad, a half ring from 0 to π.
                            Dim lenr1 As Double = Math.Abs(leftarc.Radius / Math.Cos(Math.Abs(ANGLE1) * 0.017453292519943295))
                            Dim angleLeft As Double = leftarc.Circumference / lenr1
                            Dim angleST1 As Double = Math.PI / 2 - angleLeft / 2
                            Dim angleEN1 As Double = Math.PI / 2 + angleLeft / 2
                            'bias
                            Dim bia1 As Double = U * angleLeft
                            'rigjt
                            Dim lenr2 As Double = Math.Abs(rightarc.Radius / Math.Cos(Math.Abs(ANGLE1) * 0.017453292519943295))
                            Dim angleright As Double = rightarc.Circumference / lenr2
                            Dim angleST2 As Double = angleST1 - bia1
                            Dim angleEN2 As Double = angleright + angleST2
                            Dim thck As Double
                            '获取偏移量
                            If lenr2 > lenr1 Then
                                thck = lenr1
                            End If
                            If lenr2 < lenr1 Then
                                thck = lenr2
                            End If
                            Dim oughtZ As Double = thck * Math.Sin(angleST2)
                            '定义新圆心
                            startptCir = New Point3d(startptCir.X, startptCir.Y - oughtZ + TXTHi * 5, 0)
                            Dim ARCL As New Arc(startptCir, lenr1, angleST1, angleEN1)
                            ARCL.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then
                                ARCL.ColorIndex = RO.Sheet_Metal.acColor_JG
                                ARCL.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(ARCL)
                            trans.AddNewlyCreatedDBObject(ARCL, True)
                            Dim ARCR As New Arc(startptCir, lenr2, angleST2, angleEN2)
                            ARCR.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then
                                ARCR.ColorIndex = RO.Sheet_Metal.acColor_JG
                                ARCR.Linetype = "Continuous"
                            End If
                            btr.AppendEntity(ARCR)
                            trans.AddNewlyCreatedDBObject(ARCR, True)
                            '器材下料线的弧
                            Dim l1 As New Line(ARCL.StartPoint, ARCR.StartPoint)
                            Dim l2 As New Line(ARCL.EndPoint, ARCR.EndPoint)
                            Dim Line11, Line12, Line21, Line22 As Line
                            RO.GETline(ARCL, ARCR, Line11, Line12, Line21, Line22)
                            l1.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then l1.ColorIndex = RO.Sheet_Metal.acColor_JG : l1.Linetype = "Continuous"
                            btr.AppendEntity(l1)
                            trans.AddNewlyCreatedDBObject(l1, True)
                            l2.Layer = RO.Sheet_Metal.layerName1
                            If RO.Sheet_Metal.Bylayer1 = False Then l2.ColorIndex = RO.Sheet_Metal.acColor_JG : l2.Linetype = "Continuous"
                            btr.AppendEntity(l2)
                            trans.AddNewlyCreatedDBObject(l2, True)
                            '标注
                            Dim MaxX = RO.getmaxlineX(l1, l2)
                            If MaxX > maxPoint.X Then
                                maxPoint = New Point3d(MaxX, maxPoint.Y, 0)
                            End If
                            Dim MaxYpt2 As New Point3d
                            If lenr1 > lenr2 Then
                                MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + lenr1 + TXTHi * 2, 0)
                            End If
                            If lenr1 < lenr2 Then
                                MaxYpt2 = New Point3d(startptCir.X, startptCir.Y + lenr2 + TXTHi * 2, 0)
                            End If
                            Dim dimLinear As New RotatedDimension()
                            RO.Sheet_Metal.GETdimStyle_Layer(dimLinear, trans, db, 1)
                            dimLinear.Dimtxt = TXTHi
                            dimLinear.XLine1Point = New Point3d(startptCir.X, startptCir.Y + lenr1, 0)
                            dimLinear.XLine2Point = New Point3d(startptCir.X, startptCir.Y + lenr2, 0)
                            dimLinear.TextPosition = MaxYpt2
                            dimLinear.DimLinePoint = dimLinear.XLine1Point
                            dimLinear.Dimasz = dimLinear.Dimtxt / 2
                            dimLinear.Dimexe = dimLinear.Dimtxt
                            dimLinear.Dimexo = dimLinear.Dimtxt
                            dimLinear.Layer = RO.Sheet_Metal.layerName3
                            dimLinear.Rotation = Math.PI / 2
                            btr.AppendEntity(dimLinear)
                            trans.AddNewlyCreatedDBObject(dimLinear, True)
                            If MaxYpt2.Y > maxPoint.Y Then
                                maxPoint = New Point3d(maxPoint.X, MaxYpt2.Y, 0)
                            End If
                            '标铰接
                            Dim MINXPointJAJ As Point3d = RO.getminlineX(l1, l2)
                            Dim MTextJAJ As New MText
                            MTextJAJ.Location = New Point3d(MINXPointJAJ.X - TXTHi * 2, MINXPointJAJ.Y, 0)
                            MTextJAJ.TextHeight = TXTHi * 2
                            MTextJAJ.Contents = dimN
                            MTextJAJ.Attachment = AttachmentPoint.MiddleCenter
                            MTextJAJ.ColorIndex = 2
                            btr.AppendEntity(MTextJAJ)
                            trans.AddNewlyCreatedDBObject(MTextJAJ, True)
                            If MTextJAJ.Location.X < minPoint.X Then
                                minPoint = New Point3d(MTextJAJ.Location.X, minPoint.Y, 0)
                            End If
                            '标数
                            Dim JATXTLocation As New Point3d((startpt.X + endpt.X) / 2, (startpt.Y + endpt.Y) / 2, 0)
                            Dim MtextNum2 As New MText()
                            MtextNum2.Location = JATXTLocation
                            MtextNum2.TextHeight = polyPT.Thickness * 2
                            MtextNum2.Contents = dimN
                            MtextNum2.Attachment = AttachmentPoint.MiddleCenter
                            MtextNum2.ColorIndex = 2
                            AllMtextList.Add(MtextNum2)
                            Dim MaxXLINE As Double
                            If lenr2 > lenr1 Then
                                MaxXLINE = lenr2
                            End If
                            If lenr2 < lenr1 Then
                                MaxXLINE = lenr1
                            End If
                            Dim Cpoll2 As Double = 0
                            If RO.Num Then
                                Dim center2 As Point3d = RO.getcenlineX(l1, l2)
                                Dim MtextNum5 As New MText()
                                MtextNum5.Location = New Point3d(center2.X, center2.Y + RO.NumberHeight * 2, 0)
                                MtextNum5.TextHeight = RO.NumberHeight
                                MtextNum5.Contents = RO.Numst & dimN
                                MtextNum5.Attachment = AttachmentPoint.MiddleCenter
                                MtextNum5.ColorIndex = RO.Sheet_Metal.SNcolor
                                btr.AppendEntity(MtextNum5)
                                trans.AddNewlyCreatedDBObject(MtextNum5, True)
                            End If
                            startptCir = New Point3d(startptCir.X, startptCir.Y + MaxXLINE + Cpoll2, 0)
                            dimN += 1
                        End If
                    End If
                End If
                bulgeLast = bulg1
            Next
            For Each ssag In ssagcutList
                btr.AppendEntity(ssag)
                trans.AddNewlyCreatedDBObject(ssag, True)
            Next
            ' As in open, Jalist must hold at least one line here.
            Jalist.Remove(Jalist(Jalist.Count - 1))
            '移动到下面
            '创作用于焊接的SMH
            Dim midle As New Point3d(StartPoint.X + (maxPoint.X - StartPoint.X) / 1.5 / 2, StartPoint.Y - (maxPoint.X - StartPoint.X) / 1.5, 0)
            Dim DIsss As Double = (maxPoint.X - StartPoint.X) / 1.5
            Dim RTM1, RTM2 As Matrix3d
            Dim SCALE As Double
            RO.GETM3D(pl, midle, DIsss, RTM1, RTM2, SCALE)
            '_________________
            Dim GAIOPLSS As Polyline = polyPT.Poly_red.Clone
            Dim gaiopL2 As Polyline = polyPT.Poly_white.Clone
            GAIOPLSS.TransformBy(RTM1)
            gaiopL2.TransformBy(RTM1)
            GAIOPLSS.TransformBy(RTM2)
            gaiopL2.TransformBy(RTM2)
            For Each jacl In Jalist
                jacl.TransformBy(RTM1)
                jacl.TransformBy(RTM2)
                jacl.ColorIndex = 1
                btr.AppendEntity(jacl)
                trans.AddNewlyCreatedDBObject(jacl, True)
            Next
            For Each mtextItem In AllMtextList
                mtextItem.TransformBy(RTM1)
                mtextItem.TransformBy(RTM2)
                btr.AppendEntity(mtextItem)
                trans.AddNewlyCreatedDBObject(mtextItem, True)
            Next
            btr.AppendEntity(GAIOPLSS)
            trans.AddNewlyCreatedDBObject(GAIOPLSS, True)
            btr.AppendEntity(gaiopL2)
            trans.AddNewlyCreatedDBObject(gaiopL2, True)
            Dim minpt1 As New Point3d
            Dim maxpt1 As New Point3d
            RO.GETbox(GAIOPLSS, minpt1, maxpt1)
            '标比例
            Dim MtextBL As New MText()
            MtextBL.Location = New Point3d(StartPoint.X + (maxPoint.X - StartPoint.X) / 1.5 / 2, minpt1.Y + (minpt1.X - maxpt1.X) / 15 * 2, 0)
            MtextBL.TextHeight = (minpt1.X - maxpt1.X) / 15
            MtextBL.Contents = "焊接示意图---比例  1 : " & Math.Round(SCALE, 2)
            MtextBL.Attachment = AttachmentPoint.MiddleCenter
            MtextBL.ColorIndex = 2
            btr.AppendEntity(MtextBL)
            trans.AddNewlyCreatedDBObject(MtextBL, True)
            If maxpt1.Y < minPoint.Y Then
                minPoint = New Point3d(minPoint.X, maxpt1.Y, 0)
            End If
            '标个区域
            Dim RECTarea As New Polyline
            RECTarea.AddVertexAt(0, New Point2d(minPoint.X - 100, minPoint.Y - 100), 0, 0, 0) : RECTarea.AddVertexAt(1, New Point2d(maxPoint.X + 100, minPoint.Y - 100), 0, 0, 0)
            RECTarea.AddVertexAt(2, New Point2d(maxPoint.X + 100, maxPoint.Y + 100), 0, 0, 0) : RECTarea.AddVertexAt(3, New Point2d(minPoint.X - 100, maxPoint.Y + 100), 0, 0, 0)
            RECTarea.Closed = True
            btr.AppendEntity(RECTarea)
            trans.AddNewlyCreatedDBObject(RECTarea, True)
            ' The frame's right edge is returned to the caller. This frame keeps its default
            ' colour.
            MAx_X = maxPoint.X + 100
            '圆弧下料件正式
            RO.ArcSpacing = New Point3d(maxPoint.X + 500, maxPoint.Y, 0)
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first curve from GetOffsetCurves when it is an Arc, otherwise Nothing. Positive
    ''' and negative D offset to opposite sides.
    ''' </summary>
    Public Function GETarc_off(arc As Arc, D As Double) As Arc
        Dim arc1 As DBObjectCollection = arc.GetOffsetCurves(D)
        Dim arc2 As Arc
        If arc1.Count > 0 Then
            arc2 = TryCast(arc1(0), Arc)
        End If
        Return arc2
    End Function
    ''' <summary>
    ''' The circle version of GETarc_off: the first offset curve as a Circle, or Nothing.
    ''' </summary>
    Public Function GETCir_off(cir As Circle, D As Double) As Circle
        Dim cir1 As DBObjectCollection = cir.GetOffsetCurves(D)
        Dim cir2 As Circle
        If cir1.Count > 0 Then
            cir2 = TryCast(cir1(0), Circle)
        End If
        Return cir2
    End Function
    ''' <summary>
    ''' Checks the circle's four axis points (top, bottom, left and right, numbered 1 to 4) and
    ''' returns the number of the one nearest the polyline.
    ''' </summary>
    Function GETrouteCirQT(poly As Polyline, Cir As Circle) As Integer
        If poly Is Nothing Then Throw New ArgumentNullException("poly")
        If Cir Is Nothing Then Throw New ArgumentNullException("Cir")
        Dim circleCenter As Point3d = Cir.Center
        Dim circleRadius As Double = Cir.Radius
        ' 计算初始点（上下左右）
        Dim points As Point3d() = {
        New Point3d(circleCenter.X, circleCenter.Y + circleRadius, circleCenter.Z),    ' 上方
        New Point3d(circleCenter.X, circleCenter.Y - circleRadius, circleCenter.Z),    ' 下方
        New Point3d(circleCenter.X - circleRadius, circleCenter.Y, circleCenter.Z),    ' 左方
        New Point3d(circleCenter.X + circleRadius, circleCenter.Y, circleCenter.Z)     ' 右方
    }
        ' Starts at 1 (top). The first point always replaces it, since any distance is smaller
        ' than Double.MaxValue.
        Dim closestIndex As Integer = 1 ' 默认是上方
        Dim smallestDistance As Double = Double.MaxValue
        ' 循环遍历四个方向的点
        For i As Integer = 0 To points.Length - 1
            Dim point As Point3d = points(i)
            ' With extend = False, only the drawn polyline counts, not its extension beyond the
            ' ends.
            Dim closestPoint As Point3d = poly.GetClosestPointTo(point, False)
            Dim distance As Double = point.DistanceTo(closestPoint)
            ' 更新最近距离和索引
            If distance < smallestDistance Then
                ' Strict < keeps the earlier point on ties, so a profile equally near the top and
                ' the right point yields 1.
                smallestDistance = distance
                closestIndex = i + 1 ' 加1是因为我们从1开始计数
            End If
        Next
        Return closestIndex
    End Function
End Class
