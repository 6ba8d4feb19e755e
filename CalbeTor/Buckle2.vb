' Lets the user pick polylines and stores their vertices and bulges in four variants: as drawn,
' with X negated, with Y negated, and with both negated. Each variant is encrypted, hex-encoded
' and written to its own file under the assembly's folder. The HDFZC2 command reads back the
' as-drawn and X-negated files and redraws them at a picked point. Buckle runs the key lookup and
' calls StoreBuckle only when that lookup succeeds. In every variant the polyline runs left to
' right, and the reader anchors each shape on its first vertex.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Text
Imports System.Windows.Forms
Imports CalbeTor.SoftKey

Public Class Buckle2
    ''' <summary>
    ''' Passed to FindD8 in both key checks.
    ''' </summary>
    Dim KeyPath As String

    ''' <summary>
    ''' The same key object serves the check in Buckle and the check in SavePolylinesDataToFile.
    ''' </summary>
    Private mD8 As New CalbeTor.SoftKey.D8

    ''' <summary>
    ''' Folder of the running assembly; every data path is built beneath it, so the Buckle\Buckle2
    ''' subfolder must exist there or opening the StreamWriter throws.
    ''' </summary>
    Public dllDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Public Sub Buckle()
        ' Any nonzero result from FindD8 counts as a missing key, and Exit Sub keeps StoreBuckle
        ' from running after the exit request.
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
        '获取当前活动的文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = "请选择卡扣的样式: "
        ' The selection may hold any entity types; each pass below keeps only Polyline objects and
        ' silently skips the rest.
        Dim psr As PromptSelectionResult = ed.GetSelection(pso)
        If psr.Status = PromptStatus.OK Then
            ' First pass: the shapes exactly as drawn, saved to Buckle2.HDs.
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim ss As SelectionSet = psr.Value
                Dim polylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))()
                Dim selectedIDs As New List(Of ObjectId)()
                For Each id As ObjectId In ss.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    ' 确保选择的是Polyline
                    If TypeOf ent Is Polyline Then
                        ' Works on a clone, so the reversal and mirroring never modify the
                        ' drawing's entity; the clone is disposed once its vertices are read.
                        Dim originalPolyline As Polyline = CType(ent.Clone(), Polyline)


                        Dim oCorner As Point2d = originalPolyline.GetPoint2dAt(0)
                        Dim dCorner As Point2d = originalPolyline.GetPoint2dAt(originalPolyline.NumberOfVertices - 1)
                        ' Normalizes direction so the stored first vertex is the left endpoint;
                        ' for example, a polyline from (10,0) to (2,0) is reversed to start at
                        ' (2,0), which the reader then places on the picked point.
                        If dCorner.X < oCorner.X Then

                            originalPolyline.ReverseCurve()
                        End If

                        Dim singlePolylineData As New List(Of Tuple(Of Point2d, Double))()
                        For i As Integer = 0 To originalPolyline.NumberOfVertices - 1
                            singlePolylineData.Add(New Tuple(Of Point2d, Double)(originalPolyline.GetPoint2dAt(i), originalPolyline.GetBulgeAt(i)))
                        Next
                        originalPolyline.Dispose()
                        polylinesData.Add(singlePolylineData)
                        selectedIDs.Add(id)
                        ' Shows one confirmation per stored polyline, and only in this first pass.
                        MessageBox.Show("卡扣参数已储存")
                    End If
                Next
                tr.Commit()
                ' 储存polylinesData到指定文件
                Dim filePath As String = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\Buckle2.HDs")
                ' The file is written even when no polyline was selected, which replaces any
                ' earlier data with an empty set.
                WritePolylinesData(polylinesData, filePath)
            End Using

            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim polylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))()
                Dim selectedIDs As New List(Of ObjectId)()

                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)

                    ' 确保选择的是Polyline
                    If TypeOf ent Is Polyline Then
                        Dim originalPolyline As Polyline = CType(ent.Clone(), Polyline)

                        ' The mirror plane passes through the origin with an X-axis normal, so
                        ' each X is negated: (3,1) becomes (-3,1). The shift away from the
                        ' original position is harmless because the reader re-anchors on the first
                        ' vertex.
                        Dim mirrorMatrix As Matrix3d = Matrix3d.Mirroring(New Plane(Point3d.Origin, Vector3d.XAxis))
                        originalPolyline.TransformBy(mirrorMatrix)

                        Dim oCorner As Point2d = originalPolyline.GetPoint2dAt(0)
                        Dim dCorner As Point2d = originalPolyline.GetPoint2dAt(originalPolyline.NumberOfVertices - 1)
                        ' Mirroring swaps which end is leftmost, so this usually reverses: ends
                        ' (2,0)→(10,0) become (-2,0)→(-10,0) and are stored starting at (-10,0).
                        If dCorner.X < oCorner.X Then

                            originalPolyline.ReverseCurve()
                        End If
                        Dim singlePolylineData As New List(Of Tuple(Of Point2d, Double))()

                        For i As Integer = 0 To originalPolyline.NumberOfVertices - 1
                            singlePolylineData.Add(New Tuple(Of Point2d, Double)(originalPolyline.GetPoint2dAt(i), originalPolyline.GetBulgeAt(i)))
                        Next
                        originalPolyline.Dispose()
                        polylinesData.Add(singlePolylineData)
                        selectedIDs.Add(id)
                    End If
                Next
                tr.Commit()
                ' 储存polylinesData到指定文件
                Dim filePath1 As String = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\Buckle2_Mirrored.HDs")
                WritePolylinesData(polylinesData, filePath1)
            End Using

            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim polylinesData1 As New List(Of List(Of Tuple(Of Point2d, Double)))()
                Dim selectedIDs As New List(Of ObjectId)()
                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    ' 确保选择的是Polyline
                    If TypeOf ent Is Polyline Then
                        Dim originalPolyline As Polyline = CType(ent.Clone(), Polyline)
                        ' A Y-axis normal negates each Y, flipping the shape upside down for the
                        ' LOWER file.
                        Dim mirrorMatrix As Matrix3d = Matrix3d.Mirroring(New Plane(Point3d.Origin, Vector3d.YAxis))
                        originalPolyline.TransformBy(mirrorMatrix)
                        Dim oCorner As Point2d = originalPolyline.GetPoint2dAt(0)
                        Dim dCorner As Point2d = originalPolyline.GetPoint2dAt(originalPolyline.NumberOfVertices - 1)
                        If dCorner.X < oCorner.X Then

                            originalPolyline.ReverseCurve()
                        End If

                        Dim singlePolylineData As New List(Of Tuple(Of Point2d, Double))()

                        For i As Integer = 0 To originalPolyline.NumberOfVertices - 1
                            singlePolylineData.Add(New Tuple(Of Point2d, Double)(originalPolyline.GetPoint2dAt(i), originalPolyline.GetBulgeAt(i)))
                        Next
                        originalPolyline.Dispose()
                        polylinesData1.Add(singlePolylineData)
                        selectedIDs.Add(id)
                    End If
                Next
                tr.Commit()
                ' 储存polylinesData到指定文件
                Dim filePath1 As String = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\LOWER_Buckle2.HDs")
                WritePolylinesData(polylinesData1, filePath1)
            End Using

            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim polylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))()
                Dim selectedIDs As New List(Of ObjectId)()
                For Each id As ObjectId In psr.Value.GetObjectIds()
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)

                    ' 确保选择的是Polyline
                    If TypeOf ent Is Polyline Then
                        Dim originalPolyline As Polyline = CType(ent.Clone(), Polyline)

                        ' Negating X and then Y equals a 180° rotation about the origin: (3,1)
                        ' ends up at (-3,-1).
                        Dim mirrorMatrix As Matrix3d = Matrix3d.Mirroring(New Plane(Point3d.Origin, Vector3d.XAxis))
                        originalPolyline.TransformBy(mirrorMatrix)
                        Dim mirrorMatrix1 As Matrix3d = Matrix3d.Mirroring(New Plane(Point3d.Origin, Vector3d.YAxis))
                        originalPolyline.TransformBy(mirrorMatrix1)

                        Dim oCorner As Point2d = originalPolyline.GetPoint2dAt(0)
                        Dim dCorner As Point2d = originalPolyline.GetPoint2dAt(originalPolyline.NumberOfVertices - 1)
                        If dCorner.X < oCorner.X Then

                            originalPolyline.ReverseCurve()
                        End If

                        Dim singlePolylineData As New List(Of Tuple(Of Point2d, Double))()

                        For i As Integer = 0 To originalPolyline.NumberOfVertices - 1
                            singlePolylineData.Add(New Tuple(Of Point2d, Double)(originalPolyline.GetPoint2dAt(i), originalPolyline.GetBulgeAt(i)))
                        Next
                        originalPolyline.Dispose()
                        polylinesData.Add(singlePolylineData)
                        selectedIDs.Add(id)
                    End If
                Next
                tr.Commit()
                ' 储存polylinesData到指定文件
                Dim filePath1 As String = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\LOWER_Buckle2_Mirrored.HDs")
                WritePolylinesData(polylinesData, filePath1)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Repeats the key check from Buckle and then delegates to WritePolylinesData, with the same
    ''' exit path on failure.
    ''' </summary>
    Private Sub SavePolylinesDataToFile(polylinesData As List(Of List(Of Tuple(Of Point2d, Double))), filePath As String)
        If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        WritePolylinesData(polylinesData, filePath)
    End Sub

    ''' <summary>The write after the key check: the polylines as encrypted hex text.</summary>
    Public Sub WritePolylinesData(polylinesData As List(Of List(Of Tuple(Of Point2d, Double))), filePath As String)
        Dim sb As New System.Text.StringBuilder()
        ' 将所有数据转换为字符串格式
        For Each singlePolylineData In polylinesData
            ' Each polyline is framed by these marker lines, and the reader keys on the exact text
            ' of both.
            sb.AppendLine("Polyline Start")
            For Each pointAndBulge As Tuple(Of Point2d, Double) In singlePolylineData
                ' One vertex per line as "x,y,bulge". Values are written and later parsed with the
                ' invariant culture, and the reader accepts only lines that split into exactly three
                ' fields.
                sb.AppendLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", pointAndBulge.Item1.X, pointAndBulge.Item1.Y, pointAndBulge.Item2))
            Next
            sb.AppendLine("Polyline End")
        Next
        ' 加密字符串
        Dim encryptedString As String = HDkey.EncryptString(sb.ToString())
        ' 将加密后的字符串转换为字节数组
        Dim encryptedBytes As Byte() = Encoding.UTF8.GetBytes(encryptedString)
        ' 使用StringBuilder将字节数组转换为十六进制字符串
        Dim hexString As New StringBuilder(encryptedBytes.Length * 2)
        For Each b As Byte In encryptedBytes
            ' Two uppercase hex digits per byte, so the file length is always even and twice the
            ' byte count; the reader rebuilds bytes from these pairs.
            hexString.AppendFormat("{0:X2}", b)
        Next
        ' 将转换后的十六进制字符串写入文件
        Using writer As StreamWriter = New StreamWriter(filePath)
            writer.Write(hexString.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' Form4 is shown on every exit path of this command, including cancellation and missing data.
    ''' </summary>
    <CommandMethod("HDFZC2")>
    Public Sub Bucklepreview()
        Dim f4 As New Form4

        ' 获取当前文档和编辑器
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' 提示用户选择放置点
        Dim ppr As PromptPointResult = ed.GetPoint("选择放置点: ")
        ' If the point prompt is cancelled, nothing is drawn and the form is shown again.
        If ppr.Status <> PromptStatus.OK Then
            f4.Show()
            Exit Sub
        End If
        Dim ptInsert As Point3d = ppr.Value
        ' Pass 1 draws the as-drawn shapes and pass 2 the X-negated ones; the two LOWER files are
        ' not read here.
        For b = 1 To 2
            Dim filePath As String
            If b = 1 Then
                filePath = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\Buckle2.HDs")
            ElseIf b = 2 Then
                filePath = System.IO.Path.Combine(dllDirectory, "Buckle\Buckle2\Buckle2_Mirrored.HDs")
            End If
            ' A missing file ends the whole command; if only the second file is missing, the first
            ' pass has already committed its polylines.
            If Not File.Exists(filePath) Then
                ed.WriteMessage("没有储存的卡扣数据.")
                f4.Show()
                Exit Sub
            End If

            Dim polylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))
            Dim singlePolylineData As New List(Of Tuple(Of Point2d, Double))

            Dim hexString As String = File.ReadAllText(filePath)
            ' For an even-length text of L characters this allocates L/2 bytes; 8 hex characters
            ' give indices 0 to 3.
            Dim encryptedBytes As Byte() = New Byte(hexString.Length / 2 - 1) {}
            For i As Integer = 0 To hexString.Length - 1 Step 2
                ' i \ 2 maps each character pair to its byte: characters 6 and 7 fill byte 3.
                encryptedBytes(i \ 2) = Convert.ToByte(hexString.Substring(i, 2), 16)
            Next
            Dim encryptedString As String = Encoding.UTF8.GetString(encryptedBytes)
            Dim sb As String = HDkey.DecryptString(encryptedString)

            Using reader As New StringReader(sb)
                ' Peek returns -1 only at the end of the decrypted text, so every line is read.
                While reader.Peek() <> -1
                    Dim line As String = reader.ReadLine()
                    ' A start marker begins a fresh list, so vertices from the previous block are
                    ' never carried over.
                    If line = "Polyline Start" Then
                        singlePolylineData = New List(Of Tuple(Of Point2d, Double))
                    ElseIf line = "Polyline End" Then
                        ' An end marker commits the current list only if it holds at least one
                        ' vertex.
                        If singlePolylineData.Count > 0 Then
                            polylinesData.Add(singlePolylineData)
                        End If
                    Else
                        Dim parts As String() = line.Split(","c)
                        ' Marker lines, blank lines and any line without exactly three
                        ' comma-separated fields add no vertex.
                        If parts.Length = 3 Then
                            Dim x As Double = Double.Parse(parts(0), System.Globalization.CultureInfo.InvariantCulture)
                            Dim y As Double = Double.Parse(parts(1), System.Globalization.CultureInfo.InvariantCulture)
                            Dim bulge As Double = Double.Parse(parts(2), System.Globalization.CultureInfo.InvariantCulture)
                            singlePolylineData.Add(New Tuple(Of Point2d, Double)(New Point2d(x, y), bulge))
                        End If
                    End If
                End While
            End Using

            ' An empty result aborts the command just as a missing file does.
            If polylinesData.Count = 0 Then
                ed.WriteMessage("没有储存的卡扣数据.")
                f4.Show()
                Exit Sub
            End If
            Dim Point As Point3d = ptInsert
            If b = 2 Then
                ' The mirrored copy is placed 50 units to the right of the picked point in X, so
                ' the two copies sit side by side.
                Point = New Point3d(ptInsert.X + 50, ptInsert.Y, ptInsert.Z)
            End If
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim btr As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                For Each singlePolylineData In polylinesData
                    ' Each polyline is shifted so its first vertex lands on the placement point;
                    ' with several stored polylines, every one starts at that same point and their
                    ' original spacing is lost.
                    Dim firstPoint As Point2d = singlePolylineData(0).Item1
                    ' With a first vertex at (-10,0) and a point at (100,20), the offset is
                    ' (110,20), so the vertex (-5,3) is drawn at (105,23).
                    Dim offsetVector As New Vector2d(Point.X - firstPoint.X, Point.Y - firstPoint.Y)

                    Dim poly As New Polyline()
                    For Each pointAndBulge In singlePolylineData
                        Dim translatedPoint As Point2d = pointAndBulge.Item1 + offsetVector
                        Dim bulge As Double = pointAndBulge.Item2
                        ' Adding at index NumberOfVertices appends in stored order, and bulges
                        ' keep the direction set at save time; start and end widths are zero.
                        poly.AddVertexAt(poly.NumberOfVertices, translatedPoint, bulge, 0, 0)
                    Next

                    btr.AppendEntity(poly)
                    ' Registering the new polyline with the transaction makes it persist when the
                    ' commit below runs.
                    tr.AddNewlyCreatedDBObject(poly, True)
                Next

                ' Each file's shapes are committed in their own transaction, so a failure on the
                ' second file leaves the first file's shapes in place.
                tr.Commit()
            End Using
        Next
        ' Reached only when both files were drawn.
        f4.Show()
    End Sub

End Class
