' Builds AutoCAD swept surfaces from a profile polyline and a path curve, keeps a small numeric
' counter in the memory of a key device, and reads values from a settings XML file next to the
' running assembly. The general sweep turns a closed polyline path into a temporary open copy that
' ends where it starts, checks the path length, and sweeps with fixed alignment and no banking,
' scaling, twist or draft. It then disposes the copy. The circle and arc variants check radius,
' normal and length themselves and let the caller choose banking. Settings lookups build an XPath
' under /Setting and reload the file on every call.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Windows.Forms
Public Class SweepSurfaceBuilder
    ''' <summary>
    ''' 根据截面多段线和路径创建曲面
    ''' </summary>
    ''' <param name="profile">截面多段线（PolyLine2D或PolyLine3D）</param>
    ''' <param name="route">路径（Line, PolyLine, Arc, Circle, Spline等）</param>
    ''' <returns>生成的SweptSurface曲面对象</returns>
    ''' <exception cref="ArgumentException">截面线或路径线长度无效时抛出</exception>
    ''' <exception cref="InvalidOperationException">几何过程发生错误时抛出</exception>
    Public Function CreateSweepSurface(profile As Polyline, route As Curve) As SweptSurface
        If profile Is Nothing Then Throw New ArgumentNullException("profile")
        If route Is Nothing Then Throw New ArgumentNullException("route")
        If profile.NumberOfVertices < 2 Then
            Throw New ArgumentException("截面多段线至少需要两个顶点。", "profile")
        End If

        ' 扫掠路径不能是封闭多段线，且长度不能为0
        Dim routeToSweep As Curve = route
        ' True only when routeToSweep is a copy made here, so only that copy is ever disposed and
        ' the caller's route is left alone.
        Dim needDispose As Boolean = False
        Dim oldRoute As Polyline = TryCast(route, Polyline)
        If oldRoute IsNot Nothing AndAlso oldRoute.Closed Then
            ' For example, a closed rectangle path with 4 vertices becomes an open copy with 5
            ' vertices, the last one equal to the first.
            routeToSweep = ConvertClosedPolylineToOpen(oldRoute)
            needDispose = True
        End If

        ' 扫掠路径长度不可为0（用GetDistanceAtParameter检查实际长度）
        Try
            ' Length is the arc distance between the start and end parameters, so a zero-length
            ' line gives 0 − 0 and is rejected by the 0.000001 tolerance below.
            Dim distStart As Double = routeToSweep.GetDistanceAtParameter(routeToSweep.StartParam)
            Dim distEnd As Double = routeToSweep.GetDistanceAtParameter(routeToSweep.EndParam)
            If Math.Abs(distEnd - distStart) <= 0.000001 Then
                Throw New ArgumentException("扫掠路径的长度必须大于0。", "route")
            End If
        Catch
            ' Any failure here, including the length exception just thrown, disposes the temporary
            ' copy before rethrowing, because the later Finally block is never reached on this
            ' path.
            If needDispose AndAlso routeToSweep IsNot Nothing Then
                routeToSweep.Dispose()
            End If
            Throw
        End Try

        Dim result As SweptSurface = Nothing
        Dim sweepOptions As SweepOptionsBuilder

        Try
            sweepOptions = New SweepOptionsBuilder()
            ' All options except the alignment are neutral, so the profile keeps its size and
            ' orientation along the whole path.
            sweepOptions.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
            sweepOptions.Bank = False
            sweepOptions.ScaleFactor = 1.0
            sweepOptions.TwistAngle = 0.0
            sweepOptions.DraftAngle = 0.0

            result = New SweptSurface()
            result.CreateSweptSurface(profile, routeToSweep, sweepOptions.ToSweepOptions())

            ' Copies the profile's entity properties such as layer and color onto the new surface.
            ' The surface is not added to any database, so the caller owns it.
            result.SetPropertiesFrom(profile)
            Return result
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' AutoCAD runtime errors are wrapped with their ErrorStatus in the message, while any
            ' other exception is rethrown unchanged after the partial surface is disposed.
            If result IsNot Nothing Then result.Dispose()
            ' 路径首尾重合（尤其是closed circle/ellipse）、尖点或自相交都会导致CreateSweptSurface失败
            Throw New InvalidOperationException(
                "创建扫掠曲面失败。" & vbCrLf &
                "AutoCAD错误状态：" & ex.ErrorStatus.ToString() & vbCrLf &
                "可能原因：封闭路径接缝、矩形尖角或截面自相交。", ex)
        Catch ex As System.Exception
            If result IsNot Nothing Then result.Dispose()
            Throw
        Finally
            ' 清理临时创建的开放路径
            If needDispose AndAlso routeToSweep IsNot Nothing Then
                ' The Finally block also runs after the successful Return, so the temporary open
                ' path is disposed in every outcome once sweeping was attempted.
                routeToSweep.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns a new polyline in every case, so the caller must dispose the result whether or not
    ''' the source was closed.
    ''' </summary>
    Private Function ConvertClosedPolylineToOpen(source As Polyline) As Polyline
        If source Is Nothing Then Throw New ArgumentNullException("source")
        If Not source.Closed Then
            Return DirectCast(source.Clone(), Polyline)
        End If

        If source.NumberOfVertices < 2 Then
            Throw New ArgumentException("路径多段线至少需要两个顶点。", "source")
        End If

        Dim working As Polyline = DirectCast(source.Clone(), Polyline)
        Try
            ' Equals the vertex count, so inserting at this index appends after the current last
            ' vertex.
            Dim oldLastIndex As Integer = working.NumberOfVertices
            Dim startPt As Point2d = working.GetPoint2dAt(0)
            ' 取消闭合，并在末尾追加起点，使路径首尾相连
            working.Closed = False
            ' The appended vertex has bulge 0 and zero widths. The former last vertex keeps its
            ' own bulge, so the former closing segment keeps its shape as an ordinary segment.
            working.AddVertexAt(oldLastIndex, startPt, 0, 0, 0)
            Return working
        Catch
            ' The clone is disposed on failure, so no half-built copy escapes.
            working.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 根据截面多段线和圆形路径创建曲面
    ''' </summary>
    ''' <param name="profile">截面多段线</param>
    ''' <param name="routeCircle">圆形路径</param>
    ''' <param name="bank">是否启用倾斜（默认为 True）</param>
    ''' <returns>生成的曲面对象</returns>
    ''' <exception cref="ArgumentException">截面线或路径线长度无效时抛出</exception>
    Public Function CreateSweepSurface_Cir(profile As Polyline, routeCircle As Circle, Optional bank As Boolean = True) As SweptSurface
        If profile Is Nothing Then Throw New ArgumentNullException("profile")
        If routeCircle Is Nothing Then Throw New ArgumentNullException("routeCircle")
        ' 截面线需至少2个顶点
        If profile.NumberOfVertices < 2 Then
            Throw New ArgumentException("截面多段线至少需要两个顶点。", "profile")
        End If
        ' 检查圆截面的半径是否为0
        If routeCircle.Radius <= 0.000001 Then
            Throw New ArgumentException("圆形扫掠路径的半径必须大于0。", "routeCircle")
        End If
        ' 检查圆截面的法向量是否为0向量
        If routeCircle.Normal.Length <= 0.000001 Then
            Throw New ArgumentException("圆形扫掠路径的法向量无效。", "routeCircle")
        End If
        ' 检查圆截面的长度（2πr）是否大于0
        If 2 * Math.PI * routeCircle.Radius <= 0.000001 Then
            Throw New ArgumentException("圆形扫掠路径的长度必须大于0。", "routeCircle")
        End If

        ' 创建默认扫掠选项
        Dim sweepOptions As New SweepOptionsBuilder()
        sweepOptions.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
        ' Unlike the general sweep, banking is on by default here.
        sweepOptions.Bank = bank
        sweepOptions.ScaleFactor = 1.0
        sweepOptions.TwistAngle = 0.0
        sweepOptions.DraftAngle = 0.0

        ' Created before the Try so the Catch can dispose it if sweeping or property copying
        ' fails.
        Dim sweepSurface As New SweptSurface()
        Try
            ' 创建扫掠曲面
            sweepSurface.CreateSweptSurface(profile, routeCircle, sweepOptions.ToSweepOptions())
            sweepSurface.SetPropertiesFrom(profile)
            Return sweepSurface
        Catch ex As System.Exception
            sweepSurface.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 根据截面多段线和圆弧路径创建曲面
    ''' </summary>
    ''' <param name="profile">截面多段线</param>
    ''' <param name="routeArc">圆弧路径</param>
    ''' <param name="bank">是否启用倾斜（默认为 True）</param>
    ''' <returns>生成的曲面对象</returns>
    ''' <exception cref="ArgumentException">截面线或路径线长度无效时抛出</exception>
    Public Function CreateSweepSurface_arc(profile As Polyline, routeArc As Arc, Optional bank As Boolean = True) As SweptSurface
        If profile Is Nothing Then Throw New ArgumentNullException("profile")
        If routeArc Is Nothing Then Throw New ArgumentNullException("routeArc")
        ' 截面线需至少2个顶点
        If profile.NumberOfVertices < 2 Then
            Throw New ArgumentException("截面多段线至少需要两个顶点。", "profile")
        End If
        ' 检查圆弧的半径是否为0
        If routeArc.Radius <= 0.000001 Then
            Throw New ArgumentException("圆弧路径的半径必须大于0。", "routeArc")
        End If
        ' 检查圆弧的法向量是否为0向量
        If routeArc.Normal.Length <= 0.000001 Then
            Throw New ArgumentException("圆弧路径的法向量无效。", "routeArc")
        End If
        ' 检查圆弧的长度是否大于0
        If Math.Abs(routeArc.Radius * routeArc.TotalAngle) <= 0.000001 Then
            Throw New ArgumentException("圆弧路径的长度必须大于0。", "routeArc")
        End If

        ' 创建默认扫掠选项
        Dim sweepOptions As New SweepOptionsBuilder()
        sweepOptions.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
        sweepOptions.Bank = bank
        sweepOptions.ScaleFactor = 1.0
        sweepOptions.TwistAngle = 0.0
        sweepOptions.DraftAngle = 0.0

        Dim sweepSurface As New SweptSurface()
        Try
            ' 创建扫掠曲面
            sweepSurface.CreateSweptSurface(profile, routeArc, sweepOptions.ToSweepOptions())
            sweepSurface.SetPropertiesFrom(profile)
            Return sweepSurface
        Catch ex As System.Exception
            sweepSurface.Dispose()
            Throw
        End Try
    End Function

End Class

Public Class UsageCounter
    ''' <summary>
    ''' Lowers the stored count by one only while it is above 0, so the value stops at 0. An
    ''' unreadable value (-1 from readnum) is left untouched.
    ''' </summary>
    Public Sub Calculate(ByVal KeyPath As String, ByVal mD8 As SoftKey.EpromDevice)
        If readnum(KeyPath, mD8) > 0 Then
            ' Reads the device a second time to get the value to decrement.
            writenum(readnum(KeyPath, mD8) - 1, KeyPath, mD8)
        End If
    End Sub
    Private Function writenum(ByVal num As Double, ByVal KeyPath As String, ByVal mD8 As SoftKey.EpromDevice) As Boolean
        ' CStr formats with the current culture and readnum parses with the current culture, so
        ' the two stay consistent on one machine. UTF-16 uses two bytes per character.
        Dim numData As Byte() = System.Text.UnicodeEncoding.Unicode.GetBytes(CStr(num))
        ' 14 bytes hold 7 UTF-16 characters. A longer number string is cut off by the Array.Copy
        ' below, e.g. "12.345678" is stored as "12.3456".
        Dim writeData As Byte() = New Byte(13) {}
        For i As Integer = 0 To writeData.Length - 1
            ' 0xFF padding decodes as character 65535, which readnum uses as the end marker.
            writeData(i) = &HFF
        Next
        Array.Copy(numData, writeData, Math.Min(numData.Length, writeData.Length))
        mD8.WriteEprom(writeData, 0, CUInt(writeData.Length), "FFFFFFFF", "FFFFFFFF", KeyPath)
    End Function
    Private Function readnum(ByVal KeyPath As String, ByVal mD8 As SoftKey.EpromDevice) As Double
        ' Reads the same 14-byte block at offset 0 that writenum writes.
        Dim readData As Byte() = New Byte(13) {}
        mD8.ReadEprom(readData, CUInt(0), CUInt(readData.Length), "FFFFFFFF", "FFFFFFFF", KeyPath)
        Dim readStr As String = System.Text.UnicodeEncoding.Unicode.GetString(readData)
        ' For example, a stored "5" decodes to "5" followed by 65535 characters, and the text is
        ' cut at the first marker to give "5".
        Dim endIndex As Integer = readStr.IndexOf(ChrW(65535))
        If endIndex >= 0 Then
            readStr = readStr.Substring(0, endIndex)
        End If
        Dim resultNum As Double
        If Double.TryParse(readStr, resultNum) Then
            Return resultNum
        Else
            ' -1 signals an unparsable or blank block, and Calculate treats it as exhausted.
            Return -1
        End If
    End Function
End Class
Public Class funth
    Function GETent1() As Entity
    End Function
    Function GETent2() As Entity
    End Function
    Function GETent3() As Entity
    End Function

End Class
Public Class GETvalue
    ''' <summary>
    ''' Returns True only when the attribute text is exactly "1". Any other text, an empty string or
    ''' a missing attribute gives False.
    ''' </summary>
    Function GETBoolean(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As Boolean
        Dim ta As String
        If path2 <> "" Then
            ' The path ends in @name, so it selects an attribute, e.g. path1 "A", path2 "B", name
            ' "c" gives /Setting/A/B/@c.
            ta = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            ' An empty path2 drops the middle level, so the attribute is looked up directly under
            ' /Setting/path1.
            ta = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If

        If ta = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Function GETstring(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As String
        '组合value字符串
        Dim valuestr As String

        If path2 <> "" Then
            valuestr = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        ElseIf path2 = "" Then
            valuestr = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If
        Return valuestr
    End Function
    Function GETdouble(ByVal path1 As String, ByVal path2 As String, ByVal name As String) As String
        Dim ta As String
        Dim va As Double
        If path2 <> "" Then
            ta = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            ta = GETSETstring("/Setting/" & path1 & "/@" & name)
        End If

        ' Parses with the invariant culture, so "1,234.5" reads as 1234.5 regardless of machine
        ' settings. Text that is unparsable or Nothing yields 0.
        If Double.TryParse(ta, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, va) Then
            Return va
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Resolves an XPath against setting.xml. A missing node returns an empty string, while any
    ''' error, including a missing file or a bad path, is swallowed and the function returns
    ''' Nothing.
    ''' </summary>
    Function GETSETstring(ByVal name As String) As String
        Try
            ' 获取当前程序的目录
            Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "setting.xml")

            ' 检查文件是否存在
            If Not IO.File.Exists(path) Then
                Throw New IO.FileNotFoundException("设置文件未找到")
            End If

            Dim doc As New XmlDocument()
            ' The document is loaded again on every call, so edits to the file are seen by the
            ' next lookup.
            doc.Load(path)
            ' 根据节点名称查找节点
            Dim node As XmlNode = doc.SelectSingleNode(name)
            ' 检查节点是否存在
            If node IsNot Nothing Then
                ' For an attribute node, Value is its text.
                Return node.Value
            End If
            ' 如果节点不存在，返回空字符串
            Return String.Empty
        Catch ex As System.Exception
            ' 出错时忽略异常
        End Try
    End Function

End Class
