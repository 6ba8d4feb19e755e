' Builds the dimension chains and slot-corner geometry for the four sides of a box and adds them
' to the given block table record inside the caller's transaction. basic_open seeds one
' outward-offset point per side, sets a category per side with getLRcat and getUDcat, and passes
' these to the Left, right, up and lower routines along with empty line and point lists. It then
' draws each side's dimensions with the GTdim routines, finishes the corners according to Slot,
' and appends the entities in all. The remaining members are geometry helpers: rotating a polyline
' copy about a vertex, testing a line against two polylines, pulling long green lines out of
' Deepen, and joining or arcing the corner line pairs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Newbox

    ''' <summary>
    ''' Odd input gives (num+1)/2 and even input gives num/2+1, so both 7 and 6 return 4; both
    ''' divisions come out whole before the Integer assignment.
    ''' </summary>
    Public Function GetMiddleValue(ByVal num As Integer) As Integer
        Dim middleValue As Integer
        If num Mod 2 = 1 Then
            ' 奇数
            middleValue = (num + 1) / 2
        Else
            ' 偶数
            middleValue = (num / 2) + 1
        End If

        Return middleValue
    End Function
    Private Function RotatePolyline(ByVal poly As Polyline, ByVal I As Integer, ByVal angle As Double) As Polyline
        ' The temporary Line exists only to read its Angle, measured in the XY plane, and is
        ' disposed on both the success and the error path.
        Dim line1 As New Line(poly.GetPoint3dAt(I - 1), poly.GetPoint3dAt(I))
        Dim angle1 As Double = line1.Angle
        Try
            ' 计算旋转角度差
            Dim angleDiff As Double = angle - angle1
            ' 创建旋转矩阵
            Dim rotationCenter As Point3d = poly.GetPoint3dAt(I)
            Dim rotationMatrix As Matrix3d = Matrix3d.Rotation(angleDiff, Vector3d.ZAxis, rotationCenter)
            ' 创建旋转后的副本
            Dim rotatedPoly As Polyline = poly.Clone()
            ' 应用旋转矩阵到副本
            rotatedPoly.TransformBy(rotationMatrix)
            Dim newStartPoint As Point3d = rotatedPoly.GetPoint3dAt(I)
            Dim newEndPoint As Point3d = rotatedPoly.GetPoint3dAt(I + 1)
            line1.Dispose()
            Return rotatedPoly
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            line1?.Dispose()
            ' Any AutoCAD failure during the transform is rethrown as InvalidInput with the
            ' original message appended.
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "旋转错误 " & ex.Message)

        End Try
    End Function
    ''' <summary>
    ''' The entities created here are appended and registered with trans but not committed;
    ''' committing or aborting stays with the caller.
    ''' </summary>
    Private Sub basic_open(ByVal TWpoly As TWpoly, ByVal TWpoly_RP As TWpoly, ByVal poly1_direction As String, ByVal poly2_direction As String, ByVal leftopen As Open, ByVal Rightopen As Open, ByVal upopen As Open, ByVal loweropen As Open, ByVal poly1_startpoint As Integer, ByVal poly2_startpoint As Integer, ByVal AllStpt As AllStpt, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database, ByVal all As List(Of Entity), ByVal W As Double, ByVal H As Double)
        Dim leftst12 As New List(Of Line)
        Dim rightst12 As New List(Of Line)
        Dim upst12 As New List(Of Line)
        Dim lowerst12 As New List(Of Line)
        Dim leftdim As New List(Of Point3d)
        Dim rightdim As New List(Of Point3d)
        Dim updim As New List(Of Point3d)
        Dim lowerdim As New List(Of Point3d)
        ' Each list starts with the side's st point pushed outward by that side's cc: left toward
        ' -X, right toward +X, up toward +Y, lower toward -Y. The GTdim routines use this seed as
        ' the anchor for centring their chain.
        leftdim.Add(New Point3d(AllStpt.left.st.X - AllStpt.left.cc, AllStpt.left.st.Y, 0))
        rightdim.Add(New Point3d(AllStpt.right.st.X + AllStpt.right.cc, AllStpt.right.st.Y, 0))
        updim.Add(New Point3d(AllStpt.up.st.X, AllStpt.up.st.Y + AllStpt.up.cc, 0))
        lowerdim.Add(New Point3d(AllStpt.lower.st.X, AllStpt.lower.st.Y - AllStpt.lower.cc, 0))
        ' A category stays 3 when the direction and start index match none of the end cases in
        ' getLRcat or getUDcat.
        Dim leftcategory As Integer = 3
        Dim rightcategory As Integer = 3
        Dim upcategory As Integer = 3
        Dim lowercategory As Integer = 3
        ' Left and right categories come from poly2's direction and start index, while up and
        ' lower come from poly1's. The side calls below pair them the other way round, with left
        ' and right taking poly1's direction and start.
        getLRcat(poly2_direction, poly2_startpoint, TWpoly, leftcategory, rightcategory)
        getUDcat(poly1_direction, poly1_startpoint, TWpoly, upcategory, lowercategory)
        Left(poly1_direction, AllStpt, leftopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, leftst12, leftdim, leftcategory)
        right(poly1_direction, AllStpt, Rightopen, TWpoly, TWpoly_RP, poly1_startpoint, acBlkTblRec, trans, rightst12, rightdim, rightcategory)
        up(poly2_direction, AllStpt, upopen, TWpoly, TWpoly_RP, poly2_startpoint, acBlkTblRec, trans, upst12, updim, upcategory)
        lower(poly2_direction, AllStpt, loweropen, TWpoly, TWpoly_RP, poly2_startpoint, acBlkTblRec, trans, lowerst12, lowerdim, lowercategory)


        ' Because each dimension list already holds its seed point, the GTdim routines can always
        ' index it; with only that point they draw nothing. Left and right chains are laid out
        ' over H, up and lower over W.
        GTdimleft(leftdim, H, acBlkTblRec, trans, db)
        GTdimright(rightdim, H, acBlkTblRec, trans, db)
        GTdimup(updim, W, acBlkTblRec, trans, db)
        GTdimlower(lowerdim, W, acBlkTblRec, trans, db)
        ' Slot selects how the corners are finished: 0 joins the lines, 1 and 3 use REC and REC_P,
        ' and 2 adds corner arcs. Any other value adds no corner geometry.
        If Slot = 0 Then
            ' NOSlot moves the start points of the line objects held in the four lists. Only the
            ' entries it returns are appended by this loop.
            Dim lastcopypoly = NOSlot(leftst12, rightst12, upst12, lowerst12)
            For Each line In lastcopypoly

                line.Layer = SM.layerName1
                line.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(line)
                trans.AddNewlyCreatedDBObject(line, True)
            Next


        End If
        If Slot = 1 Then
            Dim lastREC = REC(leftst12, rightst12, upst12, lowerst12)
            For Each line In lastREC

                line.Layer = SM.layerName1
                line.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(line)
                trans.AddNewlyCreatedDBObject(line, True)
            Next

        End If
        If Slot = 2 Then
            Dim lastREC = ARC(leftst12, rightst12, upst12, lowerst12)
            For Each line In lastREC

                line.Layer = SM.layerName1
                line.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(line)
                trans.AddNewlyCreatedDBObject(line, True)
            Next

        End If
        Dim Maxbaseplate As Point3d = Me.Maxbaseplate
        Dim Minbaseplate As Point3d = Me.Minbaseplate

        ' REC_P is the only corner routine that also receives the baseplate extents, read from the
        ' instance fields just above.
        If Slot = 3 Then
            Dim lastREC = REC_P(leftst12, rightst12, upst12, lowerst12, Maxbaseplate, Minbaseplate)
            For Each line In lastREC

                line.Layer = SM.layerName1
                line.ColorIndex = SM.acColor_JG
                acBlkTblRec.AppendEntity(line)
                trans.AddNewlyCreatedDBObject(line, True)
            Next

        End If

        ' The collected entities in all are added last, after any slot geometry, each registered
        ' as a newly created object of this transaction.
        For Each item In all
            acBlkTblRec.AppendEntity(item)
            trans.AddNewlyCreatedDBObject(item, True)
        Next
    End Sub
    ''' <summary>
    ''' Results come back only through the ByRef arguments, and both sides always receive the same
    ''' value. With outside2 holding 5 vertices, "负竖" gives 1 for start index 4 and 2 for start 0;
    ''' an index in between keeps the caller's value. With a single vertex, both checks match and
    ''' the later one wins, giving 2.
    ''' </summary>
    Private Function getLRcat(ByVal poly2_direction As String, ByVal poly2_startpoint As Integer, ByVal TWpoly As TWpoly, ByRef leftCat As Integer, ByRef rightCat As Integer)
        If poly2_direction = "正竖" Then '左右旋转了，左右面退化
            If poly2_startpoint = 0 Then
                leftCat = 1
                rightCat = 1
            End If
            If poly2_startpoint = TWpoly.outside2.NumberOfVertices - 1 Then
                leftCat = 2
                rightCat = 2
            End If
        End If
        If poly2_direction = "负竖" Then
            If poly2_startpoint = TWpoly.outside2.NumberOfVertices - 1 Then
                leftCat = 1
                rightCat = 1
            End If
            If poly2_startpoint = 0 Then
                leftCat = 2
                rightCat = 2
            End If
        End If
    End Function
    ''' <summary>
    ''' Same scheme as getLRcat, applied to outside1 with the "正横" and "负横" directions.
    ''' </summary>
    Private Function getUDcat(ByVal poly1_direction As String, ByVal poly1_startpoint As Integer, ByVal TWpoly As TWpoly, ByRef upCat As Integer, ByRef lowerCat As Integer)
        If poly1_direction = "正横" Then
            If poly1_startpoint = 0 Then
                upCat = 1
                lowerCat = 1
            End If
            If poly1_startpoint = TWpoly.outside1.NumberOfVertices - 1 Then
                upCat = 2
                lowerCat = 2
            End If
        End If
        If poly1_direction = "负横" Then
            If poly1_startpoint = TWpoly.outside1.NumberOfVertices - 1 Then
                upCat = 1
                lowerCat = 1
            End If
            If poly1_startpoint = 0 Then
                upCat = 2
                lowerCat = 2
            End If
        End If
    End Function
    ''' <summary>
    ''' Reverses the caller's list in place, so the seed point ends up last. Each dimension measures
    ''' the X distance between consecutive points, and the chain is stacked downward and centred on
    ''' Length. Example: Length 800 with 4 points gives dimwidth 100, gap 120 and bias (800-240)/2 =
    ''' 280, so the dimensions sit 280, 400 and 520 below the seed's Y.
    ''' </summary>
    Private Sub GTdimleft(ByVal leftdim As List(Of Point3d), ByVal Length As Double, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database)
        leftdim.Reverse()
        Dim dimwidth As Double = Length / 8
        Dim gap As Double = dimwidth * 1.2
        ' With exactly two points there is a single dimension, so no spacing is needed.
        If leftdim.Count - 2 = 0 Then gap = 0
        If gap > dimwidth * 3 Then gap = dimwidth * 2
        Dim startdimbias As Double = (Length - gap * (leftdim.Count - 2)) / 2
        Dim currentdimY As Double = leftdim(leftdim.Count - 1).Y - startdimbias

        Dim startdimpt As New Point3d(leftdim(0).X - (dimwidth * 2), leftdim(0).Y, 0)
        For i = 0 To leftdim.Count - 2
            Dim firstdim As New RotatedDimension
            ' The overrides below are assigned after SM.GETdimStyle_Layer, so for these properties
            ' they win over whatever it sets.
            SM.GETdimStyle_Layer(firstdim, trans, db, 2)
            firstdim.Dimtxt = dimwidth / 1.8

            firstdim.XLine1Point = New Point3d(leftdim(i).X, currentdimY, 0)
            firstdim.XLine2Point = New Point3d(leftdim(i + 1).X, currentdimY, 0)
            ' The text is placed two dimwidths left of leftdim(0), which after the reverse is the
            ' last point the side routine added.
            firstdim.TextPosition = New Point3d(startdimpt.X, currentdimY, 0)
            firstdim.DimLinePoint = leftdim(i)
            firstdim.Dimasz = firstdim.Dimtxt / 2
            firstdim.Dimexe = 0
            firstdim.Dimexo = 0

            acBlkTblRec.AppendEntity(firstdim)
            trans.AddNewlyCreatedDBObject(firstdim, True)
            currentdimY -= gap
        Next
    End Sub
    ''' <summary>
    ''' Mirrors GTdimleft without the reverse: the seed is already at index 0, and the text column
    ''' sits two dimwidths right of the last point.
    ''' </summary>
    Private Sub GTdimright(ByVal rightdim As List(Of Point3d), ByVal Length As Double, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database)
        Dim dimwidth As Double = Length / 8
        Dim gap As Double = dimwidth * 1.2
        If rightdim.Count - 2 = 0 Then gap = 0
        If gap > dimwidth * 3 Then gap = dimwidth * 2
        Dim startdimbias As Double = (Length - gap * (rightdim.Count - 2)) / 2
        Dim currentdimY As Double = rightdim(0).Y - startdimbias

        Dim startdimpt As New Point3d(rightdim(rightdim.Count - 1).X + (dimwidth * 2), rightdim(rightdim.Count - 1).Y, 0)
        For i = 0 To rightdim.Count - 2
            Dim firstdim As New RotatedDimension
            SM.GETdimStyle_Layer(firstdim, trans, db, 2)
            firstdim.Dimtxt = dimwidth / 1.8

            firstdim.XLine1Point = New Point3d(rightdim(i).X, currentdimY, 0)
            firstdim.XLine2Point = New Point3d(rightdim(i + 1).X, currentdimY, 0)
            firstdim.TextPosition = New Point3d(startdimpt.X, currentdimY, 0)
            firstdim.DimLinePoint = rightdim(i)
            firstdim.Dimasz = firstdim.Dimtxt / 2
            firstdim.Dimexe = 0
            firstdim.Dimexo = 0

            acBlkTblRec.AppendEntity(firstdim)
            trans.AddNewlyCreatedDBObject(firstdim, True)
            currentdimY -= gap
        Next
    End Sub
    ''' <summary>
    ''' The dimensions are rotated a quarter turn, so each measures the Y distance between
    ''' consecutive points. Successive ones step right by gap from the seed's X plus the centring
    ''' bias, and the text row sits two dimwidths above the last point.
    ''' </summary>
    Private Sub GTdimup(ByVal updim As List(Of Point3d), ByVal Length As Double, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database)
        Dim dimwidth As Double = Length / 8
        Dim gap As Double = dimwidth * 1.2
        If updim.Count - 2 = 0 Then gap = 0
        If gap > dimwidth * 3 Then gap = dimwidth * 2
        Dim startdimbias As Double = (Length - gap * (updim.Count - 2)) / 2
        Dim currentdimX As Double = updim(0).X + startdimbias

        Dim startdimpt As New Point3d(updim(updim.Count - 1).X, updim(updim.Count - 1).Y + (dimwidth * 2), 0)
        For i = 0 To updim.Count - 2
            Dim firstdim As New RotatedDimension
            SM.GETdimStyle_Layer(firstdim, trans, db, 2)
            firstdim.Dimtxt = dimwidth / 1.8

            firstdim.XLine1Point = New Point3d(currentdimX, updim(i).Y, 0)
            firstdim.XLine2Point = New Point3d(currentdimX, updim(i + 1).Y, 0)
            firstdim.TextPosition = New Point3d(currentdimX, startdimpt.Y, 0)
            firstdim.DimLinePoint = New Point3d(firstdim.TextPosition.X, firstdim.TextPosition.Y, 0)
            firstdim.Dimasz = firstdim.Dimtxt / 2
            firstdim.Dimexe = 10
            firstdim.Dimexo = 10
            firstdim.Rotation = Math.PI / 2
            firstdim.TextRotation = Math.PI / 2
            ' DIMTAD 0 centres the text on the dimension line. DIMTMOVE 2 lets the text sit away
            ' from the dimension line without a leader.
            firstdim.Dimtad = 0
            firstdim.Dimtmove = 2

            acBlkTblRec.AppendEntity(firstdim)
            trans.AddNewlyCreatedDBObject(firstdim, True)
            currentdimX += gap
        Next
    End Sub
    ''' <summary>
    ''' Mirrors GTdimup, with the list reversed in place so the seed is last and the text row two
    ''' dimwidths below lowerdim(0).
    ''' </summary>
    Private Sub GTdimlower(ByVal lowerdim As List(Of Point3d), ByVal Length As Double, ByVal acBlkTblRec As BlockTableRecord, ByVal trans As Transaction, ByVal db As Database)
        lowerdim.Reverse()
        Dim dimwidth As Double = Length / 8
        Dim gap As Double = dimwidth * 1.2
        If lowerdim.Count - 2 = 0 Then gap = 0
        If gap > dimwidth * 3 Then gap = dimwidth * 2
        Dim startdimbias As Double = (Length - gap * (lowerdim.Count - 2)) / 2
        Dim currentdimX As Double = lowerdim(lowerdim.Count - 1).X + startdimbias

        Dim startdimpt As New Point3d(lowerdim(0).X, lowerdim(0).Y - (dimwidth * 2), 0)
        For i = 0 To lowerdim.Count - 2
            Dim firstdim As New RotatedDimension
            SM.GETdimStyle_Layer(firstdim, trans, db, 2)
            firstdim.Dimtxt = dimwidth / 1.8

            firstdim.XLine1Point = New Point3d(currentdimX, lowerdim(i).Y, 0)
            firstdim.XLine2Point = New Point3d(currentdimX, lowerdim(i + 1).Y, 0)
            firstdim.TextPosition = New Point3d(currentdimX, startdimpt.Y, 0)
            firstdim.DimLinePoint = New Point3d(firstdim.TextPosition.X, firstdim.TextPosition.Y, 0)
            firstdim.Dimasz = firstdim.Dimtxt / 2
            firstdim.Dimexe = 10
            firstdim.Dimexo = 10
            firstdim.Rotation = Math.PI / 2
            firstdim.TextRotation = Math.PI / 2
            firstdim.Dimtad = 0
            firstdim.Dimtmove = 2

            acBlkTblRec.AppendEntity(firstdim)
            trans.AddNewlyCreatedDBObject(firstdim, True)
            currentdimX += gap
        Next
    End Sub
    ''' <summary>
    ''' Takes out of Deepen every line with colour index 3 that is longer than twice Thickness and
    ''' returns those lines. The removal runs in a second loop so that Deepen is not changed while
    ''' it is being enumerated.
    ''' </summary>
    Private Function GETLBline() As List(Of Line)
        Dim leftbeard As New List(Of Line)
        For Each line In Deepen
            If line.ColorIndex = 3 And line.Length > Thickness * 2 Then
                leftbeard.Add(line)
            End If
        Next
        For Each item In leftbeard
            Deepen.Remove(item)
        Next
        Return leftbeard
    End Function
    ''' <summary>
    ''' Returns True only when the line meets both polylines within their actual extents, because of
    ''' OnBothOperands. Any AutoCAD error counts as no crossing.
    ''' </summary>
    Private Function IsLineCrossingBothPolylines(ByVal line1 As Line, ByVal outside1 As Polyline, ByVal outside2 As Polyline) As Boolean
        Try
            ' 获取Line1与Outside1的交点
            Dim intersectionsWithOutside1 As Point3dCollection = GetIntersections(line1, outside1)

            ' 获取Line1与Outside2的交点
            Dim intersectionsWithOutside2 As Point3dCollection = GetIntersections(line1, outside2)

            ' 检查是否同时存在相交的交点
            Return (intersectionsWithOutside1 IsNot Nothing AndAlso intersectionsWithOutside1.Count > 0) AndAlso
                   (intersectionsWithOutside2 IsNot Nothing AndAlso intersectionsWithOutside2.Count > 0)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' 处理可能出现的错误
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Never returns Nothing. When IntersectWith fails, a message box is shown and the collection
    ''' is returned with whatever it held, which may be empty.
    ''' </summary>
    Private Function GetIntersections(ByVal line1 As Line, ByVal polyline As Polyline) As Point3dCollection
        Dim intersections As New Point3dCollection()
        Try
            line1.IntersectWith(polyline, Intersect.OnBothOperands, intersections, IntPtr.Zero, IntPtr.Zero)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' 处理可能出现的错误
            MsgBox("错误")
        End Try
        Return intersections
    End Function
    ''' <summary>
    ''' Each corner is handled only when both neighbouring sides hold exactly four lines. The pairs
    ''' are right(2)/up(2), left(2)/up(3), left(3)/lower(3) and right(3)/lower(2). Both lines in a
    ''' pair get their StartPoint set to the point from CalculateExtendedIntersection, so they meet
    ''' at one shared vertex. The changes are made to the caller's line objects.
    ''' </summary>
    Private Function NOSlot(ByVal leftst12 As List(Of Line), ByVal rightst12 As List(Of Line), ByVal upst12 As List(Of Line), ByVal lowerst12 As List(Of Line)) As List(Of Polyline)
        Dim lastcopypoly As New List(Of Polyline)
        '目前只考虑4槽
        If rightst12.Count = 4 And upst12.Count = 4 Then

            Dim ertx As Point3d = CalculateExtendedIntersection(rightst12(2), upst12(2))
            rightst12(2).StartPoint = ertx
            upst12(2).StartPoint = ertx
        End If
        If leftst12.Count = 4 And upst12.Count = 4 Then
            Dim ertx As Point3d = CalculateExtendedIntersection(leftst12(2), upst12(3))
            leftst12(2).StartPoint = ertx
            upst12(3).StartPoint = ertx
        End If
        If leftst12.Count = 4 And lowerst12.Count = 4 Then
            Dim ertx As Point3d = CalculateExtendedIntersection(leftst12(3), lowerst12(3))
            leftst12(3).StartPoint = ertx
            lowerst12(3).StartPoint = ertx
        End If
        If rightst12.Count = 4 And lowerst12.Count = 4 Then
            Dim ertx As Point3d = CalculateExtendedIntersection(rightst12(3), lowerst12(2))
            rightst12(3).StartPoint = ertx
            lowerst12(2).StartPoint = ertx
        End If
        Return lastcopypoly
    End Function
    ''' <summary>
    ''' Uses the same four corner pairs and the same four-line condition as NOSlot, but leaves the
    ''' lines unchanged. It adds one arc per qualifying corner, built by CreateCenteredArc with
    ''' corner codes 1 to 4 for right-up, left-up, left-lower and right-lower, so fewer than four
    ''' arcs come back when a side lacks four lines.
    ''' </summary>
    Private Function ARC(ByVal leftst12 As List(Of Line), ByVal rightst12 As List(Of Line), ByVal upst12 As List(Of Line), ByVal lowerst12 As List(Of Line)) As List(Of Arc)
        Dim lastarc As New List(Of Arc)
        '目前只考虑4槽
        If rightst12.Count = 4 And upst12.Count = 4 Then


            Dim ertx As Point3d = CalculateExtendedIntersection(rightst12(2), upst12(2))

            Dim cornerArc As Autodesk.AutoCAD.DatabaseServices.Arc = CreateCenteredArc(ertx, rightst12(2), upst12(2), 1)
            lastarc.Add(cornerArc)
        End If
        If leftst12.Count = 4 And upst12.Count = 4 Then
            Dim ertx As Point3d = CalculateExtendedIntersection(leftst12(2), upst12(3))

            Dim cornerArc As Autodesk.AutoCAD.DatabaseServices.Arc = CreateCenteredArc(ertx, leftst12(2), upst12(3), 2)
            lastarc.Add(cornerArc)

        End If
        If leftst12.Count = 4 And lowerst12.Count = 4 Then

            Dim ertx As Point3d = CalculateExtendedIntersection(leftst12(3), lowerst12(3))

            Dim cornerArc As Autodesk.AutoCAD.DatabaseServices.Arc = CreateCenteredArc(ertx, leftst12(3), lowerst12(3), 3)
            lastarc.Add(cornerArc)
        End If
        If rightst12.Count = 4 And lowerst12.Count = 4 Then
            Dim ertx As Point3d = CalculateExtendedIntersection(rightst12(3), lowerst12(2))

            Dim cornerArc As Autodesk.AutoCAD.DatabaseServices.Arc = CreateCenteredArc(ertx, rightst12(3), lowerst12(2), 4)
            lastarc.Add(cornerArc)
        End If
        Return lastarc
    End Function
End Class
