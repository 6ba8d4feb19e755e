Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Newtonsoft.Json.Linq

''' <summary>
''' Draws the X/Y points from one encoded file, scaled to fit, and reloads them each time the file
''' is rewritten; the points list is shared with the watcher callback and guarded by SyncLock.
''' </summary>
Public Class HDControl
    Inherits Control

    ''' <summary>
    ''' Holds the parsed X/Y pairs in file order, with Z dropped; every clear, refill and read of it
    ''' happens under SyncLock points.
    ''' </summary>
    Private points As New List(Of PointF)
    Private watcher As FileSystemWatcher


    Public Sub New(ByVal Dispath As String)

        ' 启用双缓冲，避免重绘闪烁
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        ' The ResizeRedraw style set above makes every resize repaint, which matters because
        ' OnPaint recomputes the fit from Width and Height.
        UpdateStyles()

        ' 初始化文件监控
        InitFileWatcher(Dispath)

        ' 初始加载点数据
        LoadPointsFromFile(Dispath)


        ' 调试输出
        For Each p In points
            ' Console output is for debugging only and does not affect what is drawn.
            Console.WriteLine("Point: X=" & p.X & ", Y=" & p.Y)
        Next
    End Sub


    ' 初始化文件监控
    Private Sub InitFileWatcher(ByVal filePath As String)


        ' Watches only this one file name in its directory, and only for LastWrite changes; a
        ' single save can raise Changed more than once, and each event triggers a reload.
        watcher = New FileSystemWatcher()
        watcher.Path = Path.GetDirectoryName(filePath)
        watcher.Filter = Path.GetFileName(filePath)
        watcher.NotifyFilter = NotifyFilters.LastWrite
        ' Changed is raised on a thread-pool thread, so the handler's 100 ms sleep and reload do
        ' not block the UI thread.
        AddHandler watcher.Changed, AddressOf OnFileChanged
        ' Events are enabled before the constructor's first LoadPointsFromFile call, so a reload
        ' can overlap it; the lock on points keeps the two refills from interleaving.
        watcher.EnableRaisingEvents = True
    End Sub

    ' 文件变化事件处理
    Private Sub OnFileChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)

        ' 加延迟，确保文件写入完成
        System.Threading.Thread.Sleep(100)

        ' 重新加载点数据
        LoadPointsFromFile(e.FullPath)

        ' 触发控件重绘
        Me.Invalidate()
        Console.WriteLine("File changed: " & e.FullPath)
    End Sub

    ' 从文件中加载点数据
    Public Sub LoadPointsFromFile(ByVal filePath As String)

        ' A missing file, non-hex text, odd length or decryption failure throws before
        ' points.Clear, so the old points stay and a MessageBox shows the error.
        Try
            ' 解密文件内容
            Dim encryptedContent As String = File.ReadAllText(filePath)
            ' The file is hex text, two characters per byte: 6 characters give a 3-byte array
            ' filled from offsets 0, 2 and 4; an odd length makes the last Substring throw.
            Dim bytes() As Byte = New Byte(encryptedContent.Length \ 2 - 1) {}
            For i As Integer = 0 To encryptedContent.Length - 1 Step 2
                bytes(i \ 2) = Convert.ToByte(encryptedContent.Substring(i, 2), 16)
            Next

            ' The bytes are read back as UTF-8 text, and that string, not the raw bytes, goes to
            ' HDkey.DecryptString.
            Dim descontent As String = HDkey.DecryptString(System.Text.Encoding.UTF8.GetString(bytes))

            ' 读取文件内容
            Dim lines As String() = descontent.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)

            ' Clearing and refilling happen inside one lock, so OnPaint never sees a half-built
            ' list.
            SyncLock points
            ' 清空点列表
            points.Clear()

            ' 逐行解析文件内容
            For Each line As String In lines
                ' 假设文件内容格式为 "X: <值>, Y: <值>, Z: <值>"
                Dim pattern As String = "X: ([\d\.-]+), Y: ([\d\.-]+), Z: ([\d\.-]+)"
                ' Lines come from splitting on Environment.NewLine with empty entries dropped; the
                ' regex only checks the line's shape, and the numbers are taken from the comma
                ' split that follows.
                Dim lineMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(line, pattern)

                If lineMatch.Success Then
                    ' 解析 X 和 Y 坐标
                    Dim parts As String() = line.Split(","c)
                    If parts.Length >= 2 Then
                        ' For "X: 1.5, Y: -2, Z: 0" the comma split gives "X: 1.5" and " Y: -2",
                        ' so xPart is "1.5" and yPart is "-2".
                        Dim xPart As String = parts(0).Trim().Split(":"c)(1).Trim()
                        Dim yPart As String = parts(1).Trim().Split(":"c)(1).Trim()

                        ' 确保解析的值是有效的数字
                        Dim x As Single
                        Dim y As Single
                        ' InvariantCulture keeps '.' as the decimal point on any system locale;
                        ' text such as "1.2.3" passes the regex but fails TryParse, and that line
                        ' is skipped silently.
                        If Single.TryParse(xPart, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, x) AndAlso Single.TryParse(yPart, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, y) Then
                            ' 将点添加到列表中
                            points.Add(New PointF(x, y))
                        End If
                    End If
                End If
            Next
            End SyncLock
        Catch ex As System.Exception
            ' Also reached from the watcher thread when a reload fails.
            MessageBox.Show("读取文件时出错: " & ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' 绘制坐标点
        Dim g As Graphics = e.Graphics
        Using linePen As Pen = New Pen(Color.Black, 1)
        SyncLock points

        ' With fewer than two points nothing is drawn, since DrawLines needs at least two.
        If points.Count > 1 Then
            ' 计算缩放比例和偏移量
            Dim minX As Single = points.Min(Function(p) p.X)
            Dim maxX As Single = points.Max(Function(p) p.X)
            Dim minY As Single = points.Min(Function(p) p.Y)
            Dim maxY As Single = points.Max(Function(p) p.Y)

            ' The smaller scale is used for both axes to keep the aspect ratio inside a 10-pixel
            ' margin: a 300x200 control and points spanning 100 by 50 give 2.8 and 3.6, so 2.8 is
            ' used.
            Dim scaleX As Single = (Width - 20) / (maxX - minX)
            Dim scaleY As Single = (Height - 20) / (maxY - minY)
            Dim scaleFactor As Single = Math.Min(scaleX, scaleY)

            Dim offsetX As Single = (minX + maxX) / 2
            Dim offsetY As Single = (minY + maxY) / 2

            ' 缩放并平移点
            Dim scaledPoints As New List(Of PointF)
            For Each p As PointF In points
                ' The minimum X and Y both map to pixel 10.
                Dim scaledX As Single = (p.X - minX) * scaleFactor + 10
                Dim scaledY As Single = (p.Y - minY) * scaleFactor + 10

                ' 绕水平轴翻转 180 度
                scaledY = 2 * ((offsetY - minY) * scaleFactor + 10) - scaledY

                ' Each Y has already been mirrored about the middle of the scaled range, so larger
                ' Y ends up higher: with span 0–50 and factor 2.8 the middle is 80, y=0 goes from
                ' 10 to 150 and y=50 goes from 150 to 10.
                scaledPoints.Add(New PointF(scaledX, scaledY))
            Next

            ' 计算图形的边界框
            Dim graphicBounds As RectangleF = New RectangleF(
            scaledPoints.Min(Function(p) p.X),
            scaledPoints.Min(Function(p) p.Y),
            scaledPoints.Max(Function(p) p.X) - scaledPoints.Min(Function(p) p.X),
            scaledPoints.Max(Function(p) p.Y) - scaledPoints.Min(Function(p) p.Y))

            ' 计算平移量
            Dim translateX As Single = (Me.Width - graphicBounds.Width) / 2 - graphicBounds.X
            ' Centres the box in the control: with the figures above, the box is 280x140 at
            ' (10,10), so translateX = 10 - 10 = 0 and translateY = 30 - 10 = 20.
            Dim translateY As Single = (Me.Height - graphicBounds.Height) / 2 - graphicBounds.Y

            ' 平移点
            For i As Integer = 0 To scaledPoints.Count - 1
                ' PointF is a structure and the list indexer returns a copy, so a new value is
                ' written back rather than changing the element in place.
                scaledPoints(i) = New PointF(scaledPoints(i).X + translateX, scaledPoints(i).Y + translateY)
            Next

            ' 绘制点集中的坐标点
            g.DrawLines(linePen, scaledPoints.ToArray())
            ' 调试输出
            Console.WriteLine("Drawing points in control:")
            ' Writes every scaled point to the console on each repaint.
            For Each p In scaledPoints
                Console.WriteLine("Scaled Point: X=" & p.X & ", Y=" & p.Y)
            Next

        End If
        End SyncLock
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only on explicit disposal: new Changed events are turned off and the handler is detached
        ' before the watcher is released.
        If disposing AndAlso watcher IsNot Nothing Then
            watcher.EnableRaisingEvents = False
            RemoveHandler watcher.Changed, AddressOf OnFileChanged
            watcher.Dispose()
            watcher = Nothing
        End If
        ' The base class is disposed last, after the watcher.
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>
''' Holds five Double values set through the constructor; the properties stay writable afterwards.
''' </summary>
Public Class WireHole
#Region "库"
#Region "symbolname类"
    Public Property shape As Double
    Public Property X As Double
    Public Property Y As Double
    Public Property W As Double
    Public Property H As Double

    Public Sub New(shape As Double, X As Double, Y As Double, W As Double, H As Double)
        Me.shape = shape
        Me.X = X
        Me.Y = Y
        Me.W = W
        Me.H = H
    End Sub
#End Region
#End Region

End Class

''' <summary>
''' Pairs a position string with a Double value; both are set through the constructor and stay
''' writable.
''' </summary>
Public Class DEEP
#Region "库"
#Region "symbolname类"
    Public Property position As String
    Public Property value As Double
    Public Sub New(position As String, value As Double)
        Me.position = position
        Me.value = value
    End Sub
#End Region
#End Region

End Class
