' Sets up an AutoCAD drawing's dimension style and layers, computes offset corrections along four
' ordered point chains, and places a block of note text. CallBZ works inside a transaction the
' caller supplies, creating or resetting the CalbeTor dimension style and adding any missing
' layers named layerName1 to layerName4. Each of the four edge functions walks one point list
' (left_points, right_points, lower_points, up_points) and detects 90-degree corners. Each
' accumulates a material-dependent offset until it reaches the segment lying on that edge's
' extreme line, and each stores a segment length in leftboard, rightboard, lowerboard or upboard
' as a side effect. GetText gathers the optional note lines into one MText in model space, commits
' its own transaction and records the placed text's extents in TEXTminPt and TEXTmaxPt.
#Region "引用"

Imports System.IO

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports System.Reflection

Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Dynamic

#End Region
Namespace SoftKey
Partial Public Class Cabinet

    ''' <summary>
    ''' The caller owns the transaction. This method never commits or aborts it.
    ''' </summary>
    Public Sub CallBZ(trans As Transaction)
        ' The table ids read below come from the active document's database, so the passed
        ' transaction is expected to belong to that same database.
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        Dim HDpath As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        Try
            ' The table is opened for read and is only upgraded when a new record must be added,
            ' so an existing style is edited without write-opening the table.
            Dim dimStyles As DimStyleTable = trans.GetObject(db.DimStyleTableId, OpenMode.ForRead)
            If Not dimStyles.Has("CalbeTor") Then
                ' Both branches assign the same text height, scale, lineweight, precision, zero
                ' suppression and the three colours from acColor_BZX, acColor_BZWZ and
                ' acColor_CCJX, so after this block the style holds these values whether it
                ' existed or not.
                Dim originalDimStyle As New DimStyleTableRecord With {
                        .Name = "CalbeTor",
                        .Dimtxt = 20,
                        .Dimscale = 1,
                        .Dimlwd = 50,
                        .Dimdec = 2,'精度
                        .Dimzin = 8,
                        .Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZX),
                        .Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZWZ),
                        .Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_CCJX)
                    }
                dimStyles.UpgradeOpen()
                Dim originalDimStyleId As ObjectId = dimStyles.Add(originalDimStyle)
                ' Registering the new record with the caller's transaction means it is kept or
                ' discarded with that transaction's commit or abort.
                trans.AddNewlyCreatedDBObject(originalDimStyle, True)
                ' Setting db.Dimstyle makes the style current for dimensions created afterwards;
                ' the else branch does the same for an existing style.
                db.Dimstyle = originalDimStyleId
            Else
                ' An existing CalbeTor is reopened for write and overwritten, so any edits made to
                ' these properties in the drawing are replaced on every call.
                Dim originalDimStyle As DimStyleTableRecord = trans.GetObject(dimStyles("CalbeTor"), OpenMode.ForWrite)
                originalDimStyle.Dimtxt = 20
                originalDimStyle.Dimscale = 1
                originalDimStyle.Dimlwd = 50
                originalDimStyle.Dimdec = 2
                originalDimStyle.Dimzin = 8
                originalDimStyle.Dimclrd = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZX)
                originalDimStyle.Dimclrt = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_BZWZ)
                originalDimStyle.Dimclre = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, acColor_CCJX)
                db.Dimstyle = originalDimStyle.ObjectId
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught; the message goes to the command line and
            ' execution continues to the layer step, so a style failure does not prevent layer
            ' creation.
            doc.Editor.WriteMessage("Error: " & ex.Message & vbCrLf)
        End Try
        '添加图层
        Dim LayerarrName As String() = {layerName1, layerName2, layerName3, layerName4}

        Try
            Dim layers As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            For Each layerName As String In LayerarrName
                ' Layers are matched by name; an existing layer is left untouched, and a new one
                ' gets only its name, so its colour, linetype and other properties stay at the
                ' defaults of a new LayerTableRecord.
                If Not layers.Has(layerName) Then
                    Dim myLayerTableRecord As New LayerTableRecord()
                    myLayerTableRecord.Name = layerName

                    ' 切换到写模式，并将层表记录添加到层表中
                    layers.UpgradeOpen()
                    layers.Add(myLayerTableRecord)
                    ' If a name appears twice in the array, the second pass finds it through Has
                    ' and skips it, because the record added on the first pass is already in the
                    ' table.
                    trans.AddNewlyCreatedDBObject(myLayerTableRecord, True)
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' A failure here stops the remaining names but is reported rather than rethrown, and
            ' nothing is aborted because the caller owns the transaction.
            doc.Editor.WriteMessage("ErrorBZ: " & ex.Message & vbCrLf)
        End Try
    End Sub

    ' 私有字段


    Function ComputeLeftEdgeOffset() As Double

        ' Walks consecutive point pairs of left_points; the return value is leftDEED as it stands
        ' when the walk reaches the first segment whose two ends both have exactly left_minX.X,
        ' and it stays 0 if no such segment exists or the list has fewer than two points.
        Dim leftDEED As Double = 0.0
        ' PCcha holds the corner offset computed on the previous segment, so each segment adds its
        ' own Pcvalue plus the carried value; VB initializes it to 0 for the first segment.
        Dim PCcha As Double
        Dim result As Double
        Dim Pcvalue As Double
        Dim angleDegrees As Double
        For i As Integer = 1 To left_points.Count - 1
            ' Each segment starts from BaseOffset; a DEEP entry whose position equals this segment
            ' index replaces it with BaseOffset plus that entry's value, and when several entries
            ' match, the last one wins because each match restarts from BaseOffset. Example:
            ' BaseOffset 0.5 and an entry with position 3 and value 0.2 give 0.7 for i = 3 only.
            Dim SpecialValueH As Double = BaseOffset
            For Each doubleValue As DEEP In left_DEEP
                If i = doubleValue.position Then
                    SpecialValueH = BaseOffset + doubleValue.value

                End If
            Next
            ' The deltas come from mytest with KeyPath rather than a plain subtraction, and they
            ' feed only the segment length used for leftboard.
            Dim deltaX As Double = mytest(left_points(i - 1).X, left_points(i).X, KeyPath)
            Dim deltaY As Double = mytest(left_points(i - 1).Y, left_points(i).Y, KeyPath)

            Dim distance As Double = Math.Sqrt(deltaX ^ 2 + deltaY ^ 2)

            ' leftboard is written only when the last segment lies within valueRCha of left_maxY.Y
            ' at both ends; if the loop exits earlier on the left_minX test, this check is never
            ' reached and leftboard keeps its previous value.
            If i = left_points.Count - 1 And Math.Abs(left_points(i).Y - left_maxY.Y) < valueRCha And Math.Abs(left_points(i - 1).Y - left_maxY.Y) < valueRCha Then
                leftboard = distance
            End If


            ' The flags and Pcvalue are reset per segment so a corner found at one point does not
            ' leak into the next.
            Dim convexValue As Double = 0
            Dim concaveValue As Double = 0
            Pcvalue = 0

            ' A corner is measured at left_points(i) between the incoming and outgoing segments,
            ' which needs a following point; on the last segment this block is skipped, the flags
            ' stay 0, and angleDegrees keeps the value from the previous iteration.
            If i + 1 <= left_points.Count - 1 Then
                Dim p1 As Point3d = left_points(i - 1)
                Dim p2 As Point3d = left_points(i)
                Dim p3 As Point3d = left_points(i + 1)
                Dim vector1 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
                Dim vector2 As New Vector3d(p3.X - p2.X, p3.Y - p2.Y, 0)

                Dim length1 As Double = vector1.Length
                Dim length2 As Double = vector2.Length
                ' Normalizing the dot product gives the cosine of the turn; the clamp keeps
                ' rounding error such as 1.0000000002 inside the domain of Acos. Coincident points
                ' make a length 0 and the ratio NaN, which the clamp passes on, so the 90 test
                ' below fails and no offset applies.
                Dim dotProduct As Double = vector1.DotProduct(vector2) / (length1 * length2)
                dotProduct = Math.Max(-1, Math.Min(1, dotProduct))
                Dim angleRadians As Double = Math.Acos(dotProduct)
                ' Rounding to two decimals lets the exact comparison with 90 accept results like
                ' 89.999999. Example: vector1 (100, 0) and vector2 (0, 50) give a dot product of
                ' 0, and Acos(0) = π/2, so 90.
                angleDegrees = Math.Round(angleRadians * (180.0 / Math.PI), 2)


                ' The 2D cross product gives the turn direction: for the example above, 100*50 -
                ' 0*0 = 5000 > 0 marks a counterclockwise (convex) turn. A negative value marks a
                ' clockwise (concave) one, and 0 (straight or reversed) sets neither flag.
                Dim crossProduct As Double = vector1.X * vector2.Y - vector1.Y * vector2.X
                If crossProduct > 0 Then
                    convexValue = 1
                ElseIf crossProduct < 0 Then
                    concaveValue = 1
                End If
            End If

            ' When F2checkbox7 is set, the final point counts as a concave corner although no
            ' angle is measured there, so the result depends on angleDegrees from the preceding
            ' corner being 90.
            If i = left_points.Count - 1 And F2checkbox7 = True Then
                concaveValue = 1
            End If


            ' For 201, a convex right angle contributes -SpecialValueH and a concave one Thickness
            ' - SpecialValueH; the 304 block runs afterwards, so if both material flags are true
            ' its values take precedence.
            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = Thickness - SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = F6TextBox27
                End If
            End If

            ' The terminating segment is tested before accumulation, so it contributes nothing;
            ' the comparison is exact, so a segment only nearly at left_minX.X does not stop the
            ' walk.
            If left_points(i).X = left_minX.X And left_points(i - 1).X = left_minX.X Then
                result = leftDEED
                Exit For
            End If
            ' The sign follows the segment's X direction: toward smaller X subtracts and toward
            ' larger X adds, while equal X ends add nothing but still carry PCcha forward. Example
            ' with Material201 and SpecialValueH 0.5: a convex right angle ending an X-decreasing
            ' segment gives 0 - (-0.5 + 0) = 0.5; PCcha then becomes -0.5, and a plain
            ' X-increasing next segment brings the total back to 0.
            If (left_points(i - 1).X - left_points(i).X > 0) Then
                leftDEED = leftDEED - (Pcvalue + PCcha)
            End If

            If (left_points(i - 1).X - left_points(i).X < 0) Then
                leftDEED = leftDEED + (Pcvalue + PCcha)
            End If

            ' PCcha is recomputed with the same rules as Pcvalue after it has been used, so the
            ' corner at left_points(i) is counted on this segment and again on the next one.
            PCcha = 0

            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = Thickness - SpecialValueH
                End If

            End If


            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = F6TextBox27
                End If
            End If

        Next
        Return result
    End Function


    '右边
    Function right() As Double
        ' Mirrors the left walk over right_points with the signs reversed: it stops at the first
        ' segment with both ends exactly on right_maxX.X, and X-decreasing segments add while
        ' X-increasing ones subtract. Here PCcha holds the current corner and Pcvalue the carried
        ' one, the reverse of the left walk, but the sum used is the same.
        Dim rightDEED As Double = 0.0
        Dim PCcha As Double
        Dim Pcvalue As Double
        Dim result As Double
        Dim angleDegrees As Double
        For i As Integer = 1 To right_points.Count - 1
            Dim SpecialValueH As Double = BaseOffset
            For Each doubleValue As DEEP In right_DEEP
                If i = doubleValue.position Then
                    SpecialValueH = BaseOffset + doubleValue.value
                End If
            Next
            Dim deltaX As Double = mytest(right_points(i - 1).X, right_points(i).X, KeyPath)
            Dim deltaY As Double = mytest(right_points(i - 1).Y, right_points(i).Y, KeyPath)

            Dim distance As Double = Math.Sqrt(deltaX ^ 2 + deltaY ^ 2)

            Dim convexValue As Double = 0
            Dim concaveValue As Double = 0
            PCcha = 0

            ' rightboard comes from the first segment (i = 1) when both ends are within valueRCha
            ' of right_maxY.Y, and it is checked before the exit test, so even a walk that stops
            ' at i = 1 sets it.
            If i = 1 And Math.Abs(right_points(i).Y - right_maxY.Y) < valueRCha And Math.Abs(right_points(i - 1).Y - right_maxY.Y) < valueRCha Then
                rightboard = distance
            End If


            ' Unlike the left walk, there is no F2checkbox7 override here, so the final point
            ' never counts as a corner.
            If i + 1 <= right_points.Count - 1 Then
                Dim p1 As Point3d = right_points(i - 1)
                Dim p2 As Point3d = right_points(i)
                Dim p3 As Point3d = right_points(i + 1)
                Dim vector1 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
                Dim vector2 As New Vector3d(p3.X - p2.X, p3.Y - p2.Y, 0)

                Dim length1 As Double = vector1.Length
                Dim length2 As Double = vector2.Length
                Dim dotProduct As Double = vector1.DotProduct(vector2) / (length1 * length2)
                dotProduct = Math.Max(-1, Math.Min(1, dotProduct))
                Dim angleRadians As Double = Math.Acos(dotProduct)
                angleDegrees = Math.Round(angleRadians * (180.0 / Math.PI), 2)

                Dim crossProduct As Double = vector1.X * vector2.Y - vector1.Y * vector2.X
                If crossProduct > 0 Then
                    convexValue = 1
                ElseIf crossProduct < 0 Then
                    concaveValue = 1
                End If
            End If

            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = Thickness - SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = F6TextBox27
                End If
            End If
            ' The exact-equality stop comes after PCcha is computed but before accumulation, so
            ' the terminating segment's own corner value is discarded.
            If right_points(i).X = right_maxX.X And right_points(i - 1).X = right_maxX.X Then
                result = rightDEED
                Exit For
            End If
            If (right_points(i - 1).X - right_points(i).X > 0) Then
                rightDEED = rightDEED + (PCcha + Pcvalue)
            End If
            If (right_points(i - 1).X - right_points(i).X < 0) Then
                rightDEED = rightDEED - (PCcha + Pcvalue)
            End If

            ' Pcvalue is reset here rather than at the top of the loop, so it carries this
            ' segment's corner into the next iteration.
            Pcvalue = 0

            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = Thickness - SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = F6TextBox27
                End If
            End If
        Next
        Return result
    End Function
    '下边
    Function lower() As Double
        ' Walks lower_points with Y as the driving axis and stops at the first segment whose two
        ' ends are exactly at lower_minY.Y, returning the running total there, or 0 if none is
        ' found. Convex and concave are swapped relative to the left and right walks: under
        ' Material201 a convex right angle gives Thickness - SpecialValueH and a concave one
        ' -SpecialValueH.
        Dim lowerDEED As Double = 0.0
        Dim PCcha As Double
        Dim result As Double
        Dim Pcvalue As Double
        Dim angleDegrees As Double
        For i As Integer = 1 To lower_points.Count - 1
            Dim SpecialValueH As Double = BaseOffset
            For Each doubleValue As DEEP In lower_DEEP
                If i = doubleValue.position Then
                    SpecialValueH = BaseOffset + doubleValue.value
                End If
            Next
            Dim deltaX As Double = mytest(lower_points(i - 1).X, lower_points(i).X, KeyPath)
            Dim deltaY As Double = mytest(lower_points(i - 1).Y, lower_points(i).Y, KeyPath)

            Dim distance As Double = Math.Sqrt(deltaX ^ 2 + deltaY ^ 2)

            Dim convexValue As Double = 0
            Dim concaveValue As Double = 0
            Pcvalue = 0

            ' lowerboard comes from the last segment when both ends are within valueRCha of
            ' lower_maxX.X, tested on X instead of Y.
            If i = lower_points.Count - 1 And Math.Abs(lower_points(i).X - lower_maxX.X) < valueRCha And Math.Abs(lower_points(i - 1).X - lower_maxX.X) < valueRCha Then
                lowerboard = distance
            End If

            If i + 1 <= lower_points.Count - 1 Then
                Dim p1 As Point3d = lower_points(i - 1)
                Dim p2 As Point3d = lower_points(i)
                Dim p3 As Point3d = lower_points(i + 1)
                Dim vector1 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
                Dim vector2 As New Vector3d(p3.X - p2.X, p3.Y - p2.Y, 0)

                Dim length1 As Double = vector1.Length
                Dim length2 As Double = vector2.Length
                Dim dotProduct As Double = vector1.DotProduct(vector2) / (length1 * length2)
                dotProduct = Math.Max(-1, Math.Min(1, dotProduct))
                Dim angleRadians As Double = Math.Acos(dotProduct)
                angleDegrees = Math.Round(angleRadians * (180.0 / Math.PI), 2)

                Dim crossProduct As Double = vector1.X * vector2.Y - vector1.Y * vector2.X
                If crossProduct > 0 Then
                    convexValue = 1
                ElseIf crossProduct < 0 Then
                    concaveValue = 1
                End If
            End If


            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = Thickness - SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = F6TextBox27
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
            End If

            If lower_points(i).Y = lower_minY.Y And lower_points(i - 1).Y = lower_minY.Y Then
                result = lowerDEED
                Exit For
            End If

            ' Direction uses valueRCha as a tolerance: a Y rise greater than it adds, a drop
            ' greater than it subtracts, and a change within it adds nothing. Example with
            ' valueRCha 0.01: moving from Y 100 to 100.005 counts as flat.
            If (lower_points(i).Y - lower_points(i - 1).Y > valueRCha) Then
                lowerDEED = lowerDEED + (Pcvalue + PCcha)
            End If

            If (lower_points(i - 1).Y - lower_points(i).Y > valueRCha) Then
                lowerDEED = lowerDEED - (Pcvalue + PCcha)
            End If

            ' As in the other walks, the corner value is recomputed after use and carried to the
            ' next segment.
            PCcha = 0

            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = Thickness - SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = -SpecialValueH
                End If

            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = F6TextBox27
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = -SpecialValueH
                End If
            End If
        Next

        Return result
    End Function
    '上边
    Function ComputeUpperEdgeOffset() As Double
        ' Runs the same walk as the lower one over up_points, stopping on the first segment lying
        ' exactly on up_maxY.Y, with the same swapped convex and concave values.
        Dim upDEED As Double = 0.0
        Dim PCcha As Double
        Dim result As Double
        Dim Pcvalue As Double
        Dim angleDegrees As Double
        For i As Integer = 1 To up_points.Count - 1
            Dim SpecialValueH As Double = BaseOffset
            For Each doubleValue As DEEP In up_DEEP
                If i = doubleValue.position Then
                    SpecialValueH = BaseOffset + doubleValue.value
                End If
            Next
            Dim deltaX As Double = mytest(up_points(i - 1).X, up_points(i).X, KeyPath)
            Dim deltaY As Double = mytest(up_points(i - 1).Y, up_points(i).Y, KeyPath)

            Dim distance As Double = Math.Sqrt(deltaX ^ 2 + deltaY ^ 2)
            Dim convexValue As Double = 0
            Dim concaveValue As Double = 0
            Pcvalue = 0

            ' upboard comes from the first segment when both ends are within valueRCha of
            ' up_maxX.X, checked before any exit.
            If i = 1 And Math.Abs(up_points(i).X - up_maxX.X) < valueRCha And Math.Abs(up_points(i - 1).X - up_maxX.X) < valueRCha Then
                upboard = distance
            End If

            If i + 1 <= up_points.Count - 1 Then
                Dim p1 As Point3d = up_points(i - 1)
                Dim p2 As Point3d = up_points(i)
                Dim p3 As Point3d = up_points(i + 1)
                Dim vector1 As New Vector3d(p2.X - p1.X, p2.Y - p1.Y, 0)
                Dim vector2 As New Vector3d(p3.X - p2.X, p3.Y - p2.Y, 0)

                Dim length1 As Double = vector1.Length
                Dim length2 As Double = vector2.Length
                Dim dotProduct As Double = vector1.DotProduct(vector2) / (length1 * length2)
                dotProduct = Math.Max(-1, Math.Min(1, dotProduct))
                Dim angleRadians As Double = Math.Acos(dotProduct)
                angleDegrees = Math.Round(angleRadians * (180.0 / Math.PI), 2)


                Dim crossProduct As Double = vector1.X * vector2.Y - vector1.Y * vector2.X
                If crossProduct > 0 Then
                    convexValue = 1
                ElseIf crossProduct < 0 Then
                    concaveValue = 1
                End If
            End If


            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = Thickness - SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    Pcvalue = F6TextBox27
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    Pcvalue = -SpecialValueH
                End If
            End If

            If up_points(i).Y = up_maxY.Y And up_points(i - 1).Y = up_maxY.Y Then
                result = upDEED
                Exit For
            End If

            ' Rising Y adds and falling Y subtracts, each only beyond the valueRCha tolerance,
            ' matching the lower walk's sign convention.
            If (up_points(i).Y - up_points(i - 1).Y > valueRCha) Then
                upDEED = upDEED + (Pcvalue + PCcha)
            End If

            If (up_points(i - 1).Y - up_points(i).Y > valueRCha) Then
                upDEED = upDEED - (Pcvalue + PCcha)
            End If

            PCcha = 0

            If Material201 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = Thickness - SpecialValueH
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = -SpecialValueH
                End If
            End If

            If Material304 = True Then
                If angleDegrees = 90 And convexValue = 1 Then
                    PCcha = F6TextBox27
                End If
                If angleDegrees = 90 And concaveValue = 1 Then
                    PCcha = -SpecialValueH
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Collects optional note lines and, when there are at least two, writes them as one MText into
    ''' model space in its own committed transaction; with zero or one line nothing is drawn, and
    ''' TEXTminPt and TEXTmaxPt stay unchanged.
    ''' </summary>
    Public Sub GetText()

        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database


        Dim timeStr As String
        Dim textContent As New List(Of String)()

        If time = True Then
            ' The fixed yyyy-MM-dd pattern keeps the date text independent of the machine's
            ' culture settings.
            timeStr = "日期: " & System.DateTime.Now.ToString("yyyy-MM-dd")
            textContent.Add(timeStr)
        End If

        ' If both material flags are true, both material lines are added.
        If ShowMaterial = True Then
            If Material201 = True Then
                textContent.Add("材质: 201#")
            End If
            If Material304 = True Then
                textContent.Add("材质: 304#")
            End If
        End If


        If GetArea = True Then
            ' Area is divided by 1,000,000 and rounded to two decimals before the square-metre
            ' label; for example, 2,345,678 becomes 2.35.
            textContent.Add("展开面积: " & Math.Round(Area / 1000000, 2) & "平方米")
        End If

        If HDPClENGTH = 1 Then
            ' HDPClENGTH is compared with 1 rather than used as a flag, and ALLPClength is divided
            ' by 1000 without rounding, so the quotient appears with however many decimals it has.
            textContent.Add("总刨槽长度: " & ALLPClength / 1000 & "米")
        End If

        ' The free text lines Text1 to Text13 keep their order and are skipped when null, empty or
        ' whitespace only.
        If Not String.IsNullOrWhiteSpace(Text1) Then
            textContent.Add(Text1)
        End If

        If Not String.IsNullOrWhiteSpace(Text2) Then
            textContent.Add(Text2)
        End If

        If Not String.IsNullOrWhiteSpace(Text3) Then
            textContent.Add(Text3)
        End If

        If Not String.IsNullOrWhiteSpace(Text4) Then
            textContent.Add(Text4)
        End If

        If Not String.IsNullOrWhiteSpace(Text5) Then
            textContent.Add(Text5)
        End If

        If Not String.IsNullOrWhiteSpace(Text6) Then
            textContent.Add(Text6)
        End If

        If Not String.IsNullOrWhiteSpace(Text7) Then
            textContent.Add(Text7)
        End If

        If Not String.IsNullOrWhiteSpace(Text8) Then
            textContent.Add(Text8)
        End If

        If Not String.IsNullOrWhiteSpace(Text9) Then
            textContent.Add(Text9)
        End If

        If Not String.IsNullOrWhiteSpace(Text10) Then
            textContent.Add(Text10)
        End If

        If Not String.IsNullOrWhiteSpace(Text11) Then
            textContent.Add(Text11)
        End If

        If Not String.IsNullOrWhiteSpace(Text12) Then
            textContent.Add(Text12)
        End If

        If Not String.IsNullOrWhiteSpace(Text13) Then
            textContent.Add(Text13)
        End If
        ' The threshold is more than one line, so a single line such as the date alone is not
        ' placed.
        If textContent.Count > 1 Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()

                ' This first MText is never added to the database; it only measures the combined
                ' text, so the placement can be computed before the visible copy is created.
                Using myText As New MText()
                    myText.SetDatabaseDefaults()
                    Dim combinedText As String = String.Join(vbCrLf, textContent)
                    myText.Contents = combinedText

                    myText.TextHeight = TextH
                    myText.ColorIndex = acColor_BQ
                    myText.Location = New Point3d(0, 0, 0)

                    ' Only the width and height differences of the extents are used, so placing
                    ' the measuring text at the origin does not affect them.
                    Dim textExtents As Extents3d = myText.GeometricExtents
                    Dim textMinPoint As Point3d = textExtents.MinPoint
                    Dim textMaxPoint As Point3d = textExtents.MaxPoint

                    Dim textWidth As Double = textMaxPoint.X - textMinPoint.X
                    Dim textHeight As Double = textMaxPoint.Y - textMinPoint.Y

                    ' Horizontal placement is a fixed 300 units to the right of textstart_X.
                    Dim placeX As Double = textstart_X + 300
                    Dim placeY As Double = CalculatePlaceY(textHeight)

                    Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' A second MText with the same content, height and colour is the one appended
                    ' to model space.
                    Using myText2 As New MText()
                        myText2.SetDatabaseDefaults()
                        myText2.Contents = combinedText
                        myText2.TextHeight = TextH
                        myText2.ColorIndex = acColor_BQ
                        myText2.Location = New Point3d(placeX, placeY, 0)
                        btr.AppendEntity(myText2)
                        tr.AddNewlyCreatedDBObject(myText2, True)
                        ' The extents are read after appending, so the fields hold the corners of
                        ' the placed text.
                        TEXTminPt = myText2.GeometricExtents.MinPoint
                        TEXTmaxPt = myText2.GeometricExtents.MaxPoint
                    End Using
                End Using
                ' Unlike CallBZ, this method owns its transaction; an exception before this commit
                ' disposes the transaction without committing it, discarding the text.
                tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Centres the text block vertically between textstart_Y and DvalueY, with Location at the top
    ''' edge as the default top-left MText attachment places it. Example: textstart_Y 1000, DvalueY
    ''' 200 and height 100 give 1000 - 700 / 2 = 650, leaving 350 above the top and 350 between the
    ''' bottom at 550 and 200.
    ''' </summary>
    Private Function CalculatePlaceY(height As Double) As Double
        Return textstart_Y - (textstart_Y - DvalueY - height) / 2
    End Function

    ' 公共属性

    Public Property FilePath() As String
        Get
            ' The property only wraps _filePath with no checks, so null or empty values pass
            ' through unchanged.
            Return _filePath
        End Get
        Set(value As String)
            _filePath = value
        End Set
    End Property
End Class

End Namespace
