Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Public Class GetBK
    ''' <summary>
    ''' 获取卡扣范围
    ''' </summary>
    Public Function GETBuckle(Fpath As String) As Double
        Dim lists As New List(Of List(Of Tuple(Of Point2d, Double)))()
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Returns 1 instead of a measured width when no data file is available.
        If String.IsNullOrEmpty(Fpath) OrElse Not File.Exists(Fpath) Then
            ed.WriteMessage("没有储存的卡扣数据.")
            Return 1
        End If
        Dim currentList As New List(Of Tuple(Of Point2d, Double))()
        Dim encryptedData As String = File.ReadAllText(Fpath)
        ' The file holds hex text with two characters per byte, so "4A6F" becomes the bytes 0x4A
        ' and 0x6F.
        Dim encryptedBytes As Byte() = New Byte(CInt(encryptedData.Length / 2 - 1)) {}
        For i As Integer = 0 To encryptedData.Length - 1 Step 2
            encryptedBytes(i \ 2) = Convert.ToByte(encryptedData.Substring(i, 2), 16)
        Next
        ' The decoded bytes are read as UTF-8 and passed to HDkey.DecryptString, whose result is
        ' read line by line below.
        Dim pointData As String = HDkey.DecryptString(Encoding.UTF8.GetString(encryptedBytes))
        Using sr As New StringReader(pointData)
            While sr.Peek() <> -1
                Dim line As String = sr.ReadLine()

                ' Check for markers
                If line = "Polyline Start" Then
                    ' Each "Polyline Start" begins a fresh vertex list, so points from earlier
                    ' blocks are dropped from currentList.
                    currentList = New List(Of Tuple(Of Point2d, Double))()
                ElseIf line = "Polyline End" Then
                    ' Only a non-empty list is kept when its end marker is reached.
                    If currentList.Count > 0 Then
                        lists.Add(currentList)
                    End If
                Else
                    ' Parse points and bulge
                    Dim parts As String() = line.Split(","c)
                    ' Point lines have the form "x,y,bulge", parsed with the invariant culture, so
                    ' "12.5,3,0" gives (12.5, 3) with bulge 0; lines with another number of fields
                    ' are skipped, while a malformed number makes Double.Parse throw.
                    If parts.Length = 3 Then
                        Dim x As Double = Double.Parse(parts(0), System.Globalization.CultureInfo.InvariantCulture)
                        Dim y As Double = Double.Parse(parts(1), System.Globalization.CultureInfo.InvariantCulture)
                        Dim bulge As Double = Double.Parse(parts(2), System.Globalization.CultureInfo.InvariantCulture)
                        currentList.Add(New Tuple(Of Point2d, Double)(New Point2d(x, y), bulge))
                    End If
                End If
            End While
        End Using
        ' Create a Polyline from the list of vertices


        Using polyline As New Polyline()
        Dim vertexCount As Double = 0


        For Each vertex In currentList
            ' Vertices of the last block are added in file order with their bulges and zero start
            ' and end widths.
            polyline.AddVertexAt(CInt(vertexCount), New Point2d(vertex.Item1.X, vertex.Item1.Y), vertex.Item2, 0, 0)
            vertexCount += 1
        Next

        ' Calculate extents
        Dim ext As Extents3d = polyline.GeometricExtents
        Dim width As Double = ext.MaxPoint.X - ext.MinPoint.X
        Return width
        End Using
    End Function




    ''' <summary>
    ''' Scans each vertex for the extreme X and Y values and returns them through Pmax and Pmin;
    ''' bulges are ignored and the polyline needs at least one vertex, since index 0 is read first.
    ''' </summary>
    Function GETbox(poly As Polyline, ByRef Pmax As Point3d, ByRef Pmin As Point3d)
        Dim maxXPoint As Point3d = poly.GetPoint3dAt(0)
        Dim minXPoint As Point3d = poly.GetPoint3dAt(0)
        Dim maxYPoint As Point3d = poly.GetPoint3dAt(0)
        Dim minYPoint As Point3d = poly.GetPoint3dAt(0)

        ' 遍历顶点以找到最大和最小的X和Y点
        For i As Integer = 0 To poly.NumberOfVertices - 1
            Dim point As Point3d = poly.GetPoint3dAt(i)
            If point.X > maxXPoint.X Then
                maxXPoint = point
            End If
            If point.X < minXPoint.X Then
                minXPoint = point
            End If
            If point.Y > maxYPoint.Y Then
                maxYPoint = point
            End If
            If point.Y < minYPoint.Y Then
                minYPoint = point
            End If
        Next
        ' The corners mix coordinates from possibly different vertices, forming an axis-aligned
        ' box at Z = 0.
        Pmax = New Point3d(maxXPoint.X, maxYPoint.Y, 0)
        Pmin = New Point3d(minXPoint.X, minYPoint.Y, 0)
    End Function


End Class
