' Captures a selected buckle outline as polyline vertices and redraws it later, keeping the data
' in encrypted hex files next to the plug-in assembly. StoreBuckle walks the same selection four
' times. It saves the shapes as drawn, with X negated, with Y negated, and with both negated, each
' through WritePolylinesData into its own .HDs file. The HDFZC1 command reads back the as-drawn
' and X-negated files, in that order, and appends their polylines to model space at a picked
' point. Buckle and Bucklepreview run the FindD8 check before handing off, and the write and read
' sides must agree on the line format and the HDkey-then-hex encoding.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class Buckle1
    ''' <summary>
    ''' KeyPath is passed to each FindD8 call; nothing else in this class reads it.
    ''' </summary>
    Private KeyPath As String
    Private mD8 As New SoftKey.D8
    ''' <summary>
    ''' Folder of the loaded assembly; every .HDs path is built under its Buckle\Buckle1 subfolder,
    ''' which must already exist because StreamWriter does not create folders.
    ''' </summary>
    Public dllDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

    ''' <summary>
    ''' A nonzero FindD8 result shows the error box, calls Application.Exit and returns, so
    ''' StoreBuckle runs only when the result is zero.
    ''' </summary>
    Public Sub Buckle()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        StoreBuckle()
    End Sub

    ''' <summary>
    ''' The store after the key check: the four files are written through WritePolylinesData, the
    ''' write behind SavePolylinesDataToFile's check, since the command has just checked the key.
    ''' </summary>
    Public Sub StoreBuckle()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "请选择卡扣的样式: "

        ' Any entity types may be picked, but only Polyline entities are stored; with none, the
        ' four files are still written with no polyline blocks.
        Dim psr As PromptSelectionResult = ed.GetSelection(pso)

        ' On cancel nothing is written and the existing files are kept.
        If psr.Status = PromptStatus.OK Then
            '正常卡扣
            Using trans As Transaction = doc.TransactionManager.StartTransaction()
                Dim ss As SelectionSet = psr.Value
                Dim IDamp As New List(Of ObjectId)
                Dim polylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))
                For Each id As ObjectId In ss.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If TypeOf ent Is Polyline Then
                        ' Works on a clone so that the reversal, and the mirroring in later
                        ' passes, never touch the drawing; the clone is never added to the
                        ' database, so it is disposed by hand below.
                        Dim pol As Polyline = CType(CType(ent, Polyline).Clone(), Polyline)
                        Dim pt1 As Point2d = pol.GetPoint2dAt(0)
                        Dim pt2 As Point2d = pol.GetPoint2dAt(pol.NumberOfVertices - 1)
                        ' Stored shapes run left to right by their end vertices: a polyline from
                        ' (10,0) to (0,5) has 0 < 10, so it is reversed and stored starting at
                        ' (0,5).
                        If pt2.X < pt1.X Then
                            pol.ReverseCurve()
                        End If

                        Dim polylineData As New List(Of Tuple(Of Point2d, Double))()
                        For i As Integer = 0 To pol.NumberOfVertices - 1
                            polylineData.Add(New Tuple(Of Point2d, Double)(pol.GetPoint2dAt(i), pol.GetBulgeAt(i)))
                        Next

                        pol.Dispose()
                        polylinesData.Add(polylineData)
                        IDamp.Add(id)
                        ' Shown once per stored polyline, before any file is written.
                        MessageBox.Show("卡扣参数已储存")
                    End If
                Next
                ' Nothing was modified, so the commit only ends the read; the file is written
                ' after it.
                trans.Commit()

                ' First file: the shapes as drawn, changed only by the left-to-right ordering.
                Dim filePath As String = Path.Combine(dllDirectory, "Buckle\Buckle1\Buckle1.HDs")
                WritePolylinesData(polylinesData, filePath)
            End Using

            '镜像卡扣
            Using trans As Transaction = doc.TransactionManager.StartTransaction()
                Dim IDM As New List(Of ObjectId)
                Dim polylinesDataM As New List(Of List(Of Tuple(Of Point2d, Double)))

                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If TypeOf ent Is Polyline Then
                        Dim pol As Polyline = CType(CType(ent, Polyline).Clone(), Polyline)

                        ' A plane through the origin with its normal along X is the YZ plane, so
                        ' the reflection negates every X coordinate; (10,0) becomes (-10,0).
                        Dim mirrorMatrix As Matrix3d = Matrix3d.Mirroring(
                            New Plane(Point3d.Origin, Vector3d.XAxis)
                        )
                        pol.TransformBy(mirrorMatrix)
                        Dim pt1 As Point2d = pol.GetPoint2dAt(0)
                        Dim pt2 As Point2d = pol.GetPoint2dAt(pol.NumberOfVertices - 1)
                        ' Negating X flips the left-to-right order, so the check is made again:
                        ' the polyline (10,0)→(0,5) becomes (-10,0)→(0,5), is not reversed, and is
                        ' stored starting at (-10,0).
                        If pt2.X < pt1.X Then
                            pol.ReverseCurve()
                        End If
                        Dim polylineDataM As New List(Of Tuple(Of Point2d, Double))()
                        For i As Integer = 0 To pol.NumberOfVertices - 1
                            polylineDataM.Add(New Tuple(Of Point2d, Double)(pol.GetPoint2dAt(i), pol.GetBulgeAt(i)))
                        Next

                        pol.Dispose()
                        polylinesDataM.Add(polylineDataM)
                        IDM.Add(id)
                    End If
                Next
                trans.Commit()
                Dim filePathM As String = Path.Combine(dllDirectory, "Buckle\Buckle1\Buckle1_Mirrored.HDs")
                WritePolylinesData(polylinesDataM, filePathM)
            End Using
            '下part
            Using trans As Transaction = doc.TransactionManager.StartTransaction()
                Dim polylinesDataB As New List(Of List(Of Tuple(Of Point2d, Double)))()
                Dim IDB As New List(Of ObjectId)

                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If TypeOf ent Is Polyline Then
                        Dim pol As Polyline = CType(CType(ent, Polyline).Clone(), Polyline)

                        ' Normal along Y, so this reflection negates every Y coordinate and leaves
                        ' X alone.
                        Dim mirrorMatrix As Matrix3d = Matrix3d.Mirroring(
                            New Plane(Point3d.Origin, Vector3d.YAxis)
                        )
                        pol.TransformBy(mirrorMatrix)

                        Dim pt1 As Point2d = pol.GetPoint2dAt(0)
                        Dim pt2 As Point2d = pol.GetPoint2dAt(pol.NumberOfVertices - 1)
                        ' X is unchanged here, so this reverses the same polylines the first pass
                        ' reversed.
                        If pt2.X < pt1.X Then
                            pol.ReverseCurve()
                        End If

                        Dim polylineDataB As New List(Of Tuple(Of Point2d, Double))()
                        For i As Integer = 0 To pol.NumberOfVertices - 1
                            polylineDataB.Add(New Tuple(Of Point2d, Double)(pol.GetPoint2dAt(i), pol.GetBulgeAt(i)))
                        Next

                        pol.Dispose()
                        polylinesDataB.Add(polylineDataB)
                        IDB.Add(id)
                    End If
                Next
                trans.Commit()
                Dim filePathB As String = Path.Combine(dllDirectory, "Buckle\Buckle1\LOWER_Buckle1.HDs")
                WritePolylinesData(polylinesDataB, filePathB)
            End Using

            Using trans As Transaction = doc.TransactionManager.StartTransaction()
                Dim IDBM As New List(Of ObjectId)
                Dim polylinesDataBM As New List(Of List(Of Tuple(Of Point2d, Double)))

                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If TypeOf ent Is Polyline Then
                        Dim pol As Polyline = CType(CType(ent, Polyline).Clone(), Polyline)

                        ' First mirror across X-axis
                        Dim mirrorMatrixX As Matrix3d = Matrix3d.Mirroring(
                    New Plane(Point3d.Origin, Vector3d.XAxis)
                )
                        pol.TransformBy(mirrorMatrixX)

                        ' Then mirror across Y-axis
                        Dim mirrorMatrixY As Matrix3d = Matrix3d.Mirroring(
                    New Plane(Point3d.Origin, Vector3d.YAxis)
                )
                        ' Together the two reflections negate both X and Y, a half turn about the
                        ' origin.
                        pol.TransformBy(mirrorMatrixY)


                        Dim pt1 As Point2d = pol.GetPoint2dAt(0)
                        Dim pt2 As Point2d = pol.GetPoint2dAt(pol.NumberOfVertices - 1)
                        ' After the half turn this reverses the same polylines the X-only pass
                        ' reversed.
                        If pt2.X < pt1.X Then pol.ReverseCurve()
                        Dim polylineDataBM As New List(Of Tuple(Of Point2d, Double))()
                        For i As Integer = 0 To pol.NumberOfVertices - 1
                            polylineDataBM.Add(New Tuple(Of Point2d, Double)(pol.GetPoint2dAt(i), pol.GetBulgeAt(i)))
                        Next

                        pol.Dispose()
                        polylinesDataBM.Add(polylineDataBM)
                        IDBM.Add(id)
                    End If
                Next

                trans.Commit()

                ' Fourth file: the half-turned shapes.
                Dim filePathBM As String = Path.Combine(dllDirectory, "Buckle\Buckle1\LOWER_Buckle1_Mirrored.HDs")
                WritePolylinesData(polylinesDataBM, filePathBM)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Same key check as Buckle, then the same write; StoreBuckle calls WritePolylinesData directly
    ''' instead.
    ''' </summary>
    Private Sub SavePolylinesDataToFile(ByVal polylinesData As List(Of List(Of Tuple(Of Point2d, Double))), ByVal filePath As String)
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        WritePolylinesData(polylinesData, filePath)
    End Sub

    ''' <summary>The write after the key check: the polylines as encrypted hex text.</summary>
    Public Sub WritePolylinesData(ByVal polylinesData As List(Of List(Of Tuple(Of Point2d, Double))), ByVal filePath As String)
        Dim sb As New System.Text.StringBuilder()

        For Each polylineData As List(Of Tuple(Of Point2d, Double)) In polylinesData
            ' Each polyline becomes a block between marker lines, with one x,y,bulge line per
            ' vertex in stored order; BucklepreviewDraw splits the text back on these markers.
            sb.AppendLine("Polyline Start")
            For Each data As Tuple(Of Point2d, Double) In polylineData
                ' The numbers are formatted with the invariant culture, and the reader parses them
                ' with the invariant culture too.
                sb.AppendLine(String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", data.Item1.X, data.Item1.Y, data.Item2))
            Next
            sb.AppendLine("Polyline End")
        Next

        ' The whole text is passed through HDkey.EncryptString at once, so a file holds all its
        ' polylines in one encrypted unit.
        Dim encryptedString As String = HDkey.EncryptString(sb.ToString())

        ' Each UTF-8 byte becomes two uppercase hex digits, e.g. byte 74 gives "4A". The file is
        ' therefore twice the byte count, and the reader rebuilds the bytes two characters at a
        ' time.
        Dim encryptedBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(encryptedString)
        Dim hexEncryptedString As New System.Text.StringBuilder(encryptedBytes.Length * 2)
        For Each b As Byte In encryptedBytes
            hexEncryptedString.AppendFormat("{0:X2}", b)
        Next

        ' StreamWriter given only a path overwrites any existing file, so each store replaces the
        ' previous data for that variant.
        Using writer As New System.IO.StreamWriter(filePath)
            writer.Write(hexEncryptedString.ToString())
        End Using


    End Sub


    ''' <summary>
    ''' Registers HDFZC1 as an AutoCAD command; the drawing runs only when FindD8 returns zero, as
    ''' in Buckle.
    ''' </summary>
    <CommandMethod("HDFZC1")>
    Public Sub Bucklepreview()
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        BucklepreviewDraw()
    End Sub

    ''' <summary>HDFZC1 after the key check: places the stored buckle and its mirror at a picked point.</summary>
    Public Sub BucklepreviewDraw()

        ' Created up front and shown on every exit: a cancelled pick, a missing or empty file, or
        ' both files drawn.
        Dim form As New CalbeTor.Form4()

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim pointOptions As New PromptPointOptions("选择放置点: ")
        Dim pointResult As PromptPointResult = ed.GetPoint(pointOptions)

        ' A cancelled pick draws nothing.
        If pointResult.Status <> PromptStatus.OK Then
            form.Show()
            Exit Sub
        End If

        Dim placementPoint As Point3d = pointResult.Value

        ' Pass 1 reads the as-drawn file and pass 2 the X-negated file; only these two of the four
        ' stored files are read here.
        For Option1 As Integer = 1 To 2
            Dim filePath As String
            If Option1 = 1 Then
                filePath = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle1\Buckle1.HDs")
            ElseIf Option1 = 2 Then
                filePath = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle1\Buckle1_Mirrored.HDs")
            End If

            ' A missing file ends the command; if pass 2 stops here, the polylines from pass 1 are
            ' already committed.
            If Not IO.File.Exists(filePath) Then
                ed.WriteMessage("没有储存的卡扣数据.")
                form.Show()
                Exit Sub
            End If

            Dim storedPolylines As New List(Of List(Of Tuple(Of Point2d, Double)))

            ' Read the encrypted string from the file
            Dim encryptedString As String = System.IO.File.ReadAllText(filePath)

            ' Convert the encrypted string back to a byte array
            Dim encryptedBytes(encryptedString.Length / 2 - 1) As Byte

            ' The inverse of the hex step in WritePolylinesData, two characters per byte; 8
            ' characters fill bytes 0 to 3.
            For i As Integer = 0 To encryptedString.Length - 1 Step 2
                encryptedBytes(i \ 2) = Convert.ToByte(encryptedString.Substring(i, 2), 16)
            Next

            ' Decrypt the byte array back to a string
            Dim decryptedString As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(encryptedBytes))

            ' Reset at each start marker and stored only when its end marker arrives with at least
            ' one vertex, so empty blocks are dropped.
            Dim currentPolyline As New List(Of Tuple(Of Point2d, Double))

            Using reader As New System.IO.StringReader(decryptedString)
                While reader.Peek() <> -1
                    Dim line As String = reader.ReadLine()
                    If line = "Polyline Start" Then
                        currentPolyline = New List(Of Tuple(Of Point2d, Double))
                    ElseIf line = "Polyline End" Then
                        If currentPolyline.Count > 0 Then
                            storedPolylines.Add(currentPolyline)
                        End If
                    Else
                        ' Double.Parse throws on a malformed number, so a damaged three-field line
                        ' ends the command with an exception.
                        Dim values As String() = line.Split(","c)
                        ' A line that does not split into exactly three fields is ignored.
                        If values.Length = 3 Then
                            Dim x As Double = Double.Parse(values(0), CultureInfo.InvariantCulture)
                            Dim y As Double = Double.Parse(values(1), CultureInfo.InvariantCulture)
                            Dim bulge As Double = Double.Parse(values(2), CultureInfo.InvariantCulture)
                            currentPolyline.Add(New Tuple(Of Point2d, Double)(New Point2d(x, y), bulge))
                        End If
                    End If
                End While
            End Using

            ' A file that decodes to no vertices ends the command like a missing file.
            If storedPolylines.Count = 0 Then
                ed.WriteMessage("没有储存的卡扣数据.")
                form.Show()
                Exit Sub
            End If

            ' If the data is mirrored, adjust the placement point
            Dim adjustedPlacementPoint As Point3d = placementPoint
            ' The mirrored copy is placed 50 drawing units to the right of the pick: a pick at
            ' (100,200) puts it at (150,200).
            If Option1 = 2 Then
                adjustedPlacementPoint = New Point3d(placementPoint.X + 50, placementPoint.Y, placementPoint.Z)
            End If

            Using trans As Transaction = doc.TransactionManager.StartTransaction()
                Dim bt As BlockTable = trans.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
                ' Model space is opened for write so the rebuilt polylines can be appended.
                Dim btr As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                For Each polyline As List(Of Tuple(Of Point2d, Double)) In storedPolylines
                    Dim startPoint As Point2d = polyline(0).Item1
                    ' Each polyline is moved so that its own first vertex lands on the placement
                    ' point. A start of (0,5) with a point of (100,200) gives the vector
                    ' (100,195), and a vertex at (20,5) lands at (120,200); the point's Z is not
                    ' used.
                    Dim placementVector As Vector2d = New Vector2d(adjustedPlacementPoint.X - startPoint.X, adjustedPlacementPoint.Y - startPoint.Y)

                    Dim newpoly As New Polyline()

                    For Each pointWithBulge As Tuple(Of Point2d, Double) In polyline
                        Dim adjustedPoint As Point2d = pointWithBulge.Item1 + placementVector
                        Dim bulge As Double = pointWithBulge.Item2
                        ' Appending at NumberOfVertices keeps the stored order, with zero widths;
                        ' no closed flag is stored, so each new polyline is open.
                        newpoly.AddVertexAt(newpoly.NumberOfVertices, adjustedPoint, bulge, 0, 0)
                    Next

                    btr.AppendEntity(newpoly)
                    trans.AddNewlyCreatedDBObject(newpoly, True)
                Next

                ' Each file's polylines are committed in their own transaction before the next
                ' file is read.
                trans.Commit()

            End Using
        Next
        ' Reached only after both passes have drawn.
        form.Show()
    End Sub
End Class
