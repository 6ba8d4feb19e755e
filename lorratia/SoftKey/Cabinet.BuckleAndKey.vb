Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace SoftKey
Partial Public Class Cabinet
#Region "公共属性/变量"
#End Region

#Region "D8实现方法定义"
    '获取设置文件路径

    '获取角度
    Public Function GETAN(ByVal poly As Double, ByVal firstH As Double) As Double
        Dim firstA As Double '有第一层板的角度
        Dim firstA2 As Double '第一层板的角度能等于其他的层板
        Dim A1 As Double '最后结果   
        ' firstA is firstH in units of 30, and firstA2 is firstH divided by poly and then by 3.
        ' When firstA exceeds 10 the smaller of the two wins (a tie keeps firstA); otherwise
        ' firstA2 is used. For poly 2 and firstH 600, firstA is 20 and firstA2 is 100, giving 20.
        ' For firstH 150, firstA is 5, so the result is firstA2 = 25.
        firstA = firstH / 30 '第一层板只能设置递增30的，默认最低30，
        firstA2 = firstH / poly / 3 '中空处
        If firstA > 10 Then
            A1 = firstA
            If firstA2 > firstA Then
                A1 = firstA
            End If

            If firstA2 < firstA Then
                A1 = firstA2
            End If
        Else
            A1 = firstA2
        End If
        ' A negative result, which needs a negative firstH or poly, is replaced by 1; zero passes
        ' through unchanged.
        If A1 < 0 Then
            A1 = 1
        End If
        Return A1
    End Function

    ''' <summary>
    ''' Returns one list per stored polyline, each holding (point, value) pairs. When no file path
    ''' is set or the file is absent, it reports that on the editor and returns an empty list
    ''' instead of throwing.
    ''' </summary>
    Public Function GETBuckle() As List(Of List(Of Tuple(Of Point2d, Double)))
        Dim allPolylinesData As New List(Of List(Of Tuple(Of Point2d, Double)))()
        Dim ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        If String.IsNullOrEmpty(_filePath) OrElse Not File.Exists(_filePath) Then
            ed.WriteMessage($"没有储存的卡扣数据.")
            Return allPolylinesData
        End If
        Dim currentPolylineData As New List(Of Tuple(Of Point2d, Double))()
        Dim cipherText As String = File.ReadAllText(FilePath)


        ' 将十六进制字符串转换为字节数组
        Dim b As Byte() = New Byte(cipherText.Length / 2 - 1) {}
        ' The file holds hex text. Each pair of hex digits becomes one byte, and those bytes read
        ' as UTF-8 give the Base64 string that HDkey.DecryptString expects, so "4142" becomes
        ' bytes 0x41 0x42 and then "AB". An odd length or a non-hex pair throws.
        For i As Integer = 0 To cipherText.Length - 1 Step 2
            b(i \ 2) = Convert.ToByte(cipherText.Substring(i, 2), 16)
        Next
        ' 使用与加密时相同的密钥和向量进行解密
        Dim plainText As String = HDkey.DecryptString(Encoding.UTF8.GetString(b))

        ' Lines follow a block format: "Polyline Start" begins a fresh list, "Polyline End" stores
        ' the current list if it has points, and any other line counts as a point only when it
        ' splits into exactly three comma fields.
        Using reader As New StringReader(plainText)
            While reader.Peek() <> -1
                Dim line As String = reader.ReadLine()
                If line = "Polyline Start" Then
                    currentPolylineData = New List(Of Tuple(Of Point2d, Double))()
                ElseIf line = "Polyline End" Then
                    ' The list is not replaced at End. A second End without a Start adds the same
                    ' list object again, and points that follow an End join the list already
                    ' stored.
                    If currentPolylineData.Count > 0 Then
                        allPolylinesData.Add(currentPolylineData)
                    End If
                Else
                    Dim parts As String() = line.Split(","c)
                    If parts.Length = 3 Then
                        ' Fields are parsed with invariant culture, so "12.5,-3,0" gives point
                        ' (12.5, -3) and value 0. A non-numeric field throws FormatException and
                        ' ends the whole read.
                        Dim x As Double = Double.Parse(parts(0), System.Globalization.CultureInfo.InvariantCulture)
                        Dim y As Double = Double.Parse(parts(1), System.Globalization.CultureInfo.InvariantCulture)
                        Dim value As Double = Double.Parse(parts(2), System.Globalization.CultureInfo.InvariantCulture)
                        currentPolylineData.Add(New Tuple(Of Point2d, Double)(New Point2d(x, y), value))
                    End If
                End If
            End While
        End Using
        Return allPolylinesData
    End Function


    <Autodesk.AutoCAD.Runtime.CommandMethod("HDdate")>
    Public Sub update()
        ' For the HDdate command the key must be found first, and this call supplies the KeyPath
        ' used by every later key call. When no key is found the user is told and the method
        ' stops.
        Dim nLastErr1 As Integer = _defaults.FindD8(0, "YOUR_D8_VERIFY_CODE", KeyPath)
        If nLastErr1 <> 0 Then
            MessageBox.Show("未找到加密锁,请插入加密锁后，再进行操作。", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            System.Windows.Forms.Application.Exit()
            Exit Sub
        End If
        Dim currentDirectory As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        ' VB's And does not short-circuit, so all four key functions run every time. HD.BIN beside
        ' the assembly goes to DownLoadBinFile, between OpenKey and CloseKey, only when every one
        ' of them returns 0; otherwise the user is told no update is needed.
        If mytest(5, 3, KeyPath) = 0 And mytest1(5, 3, KeyPath) = 0 And getfirstH(5, 3, 3, 5, 3, 3, KeyPath) = 0 And mytest2(5, 3, 5, 3, KeyPath) = 0 Then
            _defaults.OpenKey("YOUR_D8_VERIFY_CODE", KeyPath)
            _defaults.DownLoadBinFile(True, System.IO.Path.Combine(currentDirectory, "HD.BIN"), KeyPath)

            _defaults.CloseKey(KeyPath)
            MessageBox.Show("加密狗更新完成。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("加密狗无需更新。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Public Function mytest(ByVal a As Double, ByVal b As Double, ByVal KeyPath As String) As Double
        '__________________________________________________________________________________
        '代码功能：加法
        '参数个数：3
        '参数列表:
        '[IN] a : Double
        '[IN] b : Double
        '[OUT] Result : Double
        '__________________________________________________________________________________
        Dim semHanle As Integer
        ' The named semaphore "D8Run" has one slot and serialises key calls across threads and
        ' processes. Each call waits up to 10,000 ms for the slot, then releases it and closes its
        ' handle on every exit path below.
        semHanle = CabinetDefaults.CreateSemaphore(0, 1, 1, "D8Run")
        CabinetDefaults.WaitForSingleObject(semHanle, 10000)
        ' The result is preset to 0, so any failed step returns 0 and leaves the error code in
        ' LastErr1. Callers must check LastErr1 to tell a failure from a real 0.
        mytest = 0
        Dim nSize As Integer
        nSize = 16

        Dim FunName As String
        FunName = "mytest"

        Dim Parambuf() As Byte
        ReDim Parambuf(nSize - 1)

        Dim funcParam As Integer
        funcParam = 8
        ' The 16-byte buffer carries a at bytes 0-7 and b at bytes 8-15. After the key runs the
        ' function, the first 8 bytes are read back as the Double result.
        Call Covert.var2Buf(Parambuf, 0, a, 8)
        Call Covert.var2Buf(Parambuf, 0 + 8, b, 8)
        ' The key steps SetVar, RunFuntion and GetVar must each succeed, in that order; a nonzero
        ' code from any of them ends the call.
        LastErr1 = _defaults.SetVar(Parambuf, funcParam, nSize, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.RunFuntion(FunName, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.GetVar(Parambuf, 0, 8, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If
        Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
        CabinetDefaults.CloseHandle(semHanle)
        Call Covert.buf2Var(mytest, Parambuf, 0)

    End Function
    ''' <summary>
    ''' Follows the same protocol as mytest, with two 4-byte Int32 values in an 8-byte buffer and a
    ''' 4-byte result; Test_mytest1 calls it with 500 and 345.
    ''' </summary>
    Public Function mytest1(ByVal a As Integer, ByVal b As Integer, ByVal KeyPath As String) As Integer
        '__________________________________________________________________________________
        '代码功能：int加法
        '参数个数：3
        '参数列表:
        '[IN] a : Int32
        '[IN] b : Int32
        '[OUT] Result : Int32
        '__________________________________________________________________________________
        Dim semHanle As Integer
        semHanle = CabinetDefaults.CreateSemaphore(0, 1, 1, "D8Run")
        CabinetDefaults.WaitForSingleObject(semHanle, 10000)
        mytest1 = 0
        Dim nSize As Integer
        nSize = 8

        Dim FunName As String
        FunName = "mytest1"

        Dim Parambuf() As Byte
        ReDim Parambuf(nSize - 1)

        Dim funcParam As Integer
        funcParam = 4
        Call Covert.var2Buf(Parambuf, 0, a, 4)
        Call Covert.var2Buf(Parambuf, 0 + 4, b, 4)
        LastErr1 = _defaults.SetVar(Parambuf, funcParam, nSize, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.RunFuntion(FunName, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.GetVar(Parambuf, 0, 4, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If
        Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
        CabinetDefaults.CloseHandle(semHanle)
        Call Covert.buf2Var(mytest1, Parambuf, 0)

    End Function
    ''' <summary>
    ''' Follows the same protocol with six Doubles packed at offsets 0, 8, 16, 24, 32 and 40 of a
    ''' 48-byte buffer; the result is the first 8 bytes read back.
    ''' </summary>
    Public Function getfirstH(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double, ByVal f As Double, ByVal KeyPath As String) As Double
        Dim semHanle As Integer
        semHanle = CabinetDefaults.CreateSemaphore(0, 1, 1, "D8Run")
        CabinetDefaults.WaitForSingleObject(semHanle, 10000)
        getfirstH = 0
        Dim nSize As Integer = 48

        Dim FunName As String = "getfirstH"

        Dim Parambuf() As Byte
        ReDim Parambuf(nSize - 1)

        Dim funcParam As Integer = 8
        Call Covert.var2Buf(Parambuf, 0, a, 8)
        Call Covert.var2Buf(Parambuf, 8, b, 8)
        Call Covert.var2Buf(Parambuf, 8 + 8, c, 8)
        Call Covert.var2Buf(Parambuf, 8 + 8 + 8, d, 8)
        Call Covert.var2Buf(Parambuf, 8 + 8 + 8 + 8, e, 8)
        Call Covert.var2Buf(Parambuf, 8 + 8 + 8 + 8 + 8, f, 8)
        LastErr1 = _defaults.SetVar(Parambuf, funcParam, nSize, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.RunFuntion(FunName, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.GetVar(Parambuf, 0, 8, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If
        Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
        CabinetDefaults.CloseHandle(semHanle)
        Call Covert.buf2Var(getfirstH, Parambuf, 0)
    End Function
    ''' <summary>
    ''' Follows the same protocol with four Doubles at offsets 0, 8, 16 and 24 of a 32-byte buffer,
    ''' returning a Double from the first 8 bytes.
    ''' </summary>
    Public Function mytest2(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal KeyPath As String) As Double

        Dim semHanle As Integer
        semHanle = CabinetDefaults.CreateSemaphore(0, 1, 1, "D8Run")
        CabinetDefaults.WaitForSingleObject(semHanle, 10000)
        mytest2 = 0
        Dim nSize As Integer = 32
        Dim FunName As String = "mytest2"
        Dim Parambuf() As Byte
        ReDim Parambuf(nSize - 1)
        Dim funcParam As Integer = 8
        Call Covert.var2Buf(Parambuf, 0, a, 8)
        Call Covert.var2Buf(Parambuf, 0 + 8, b, 8)
        Call Covert.var2Buf(Parambuf, 0 + 8 + 8, c, 8)
        Call Covert.var2Buf(Parambuf, 0 + 8 + 8 + 8, d, 8)
        LastErr1 = _defaults.SetVar(Parambuf, funcParam, nSize, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.RunFuntion(FunName, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If

        LastErr1 = _defaults.GetVar(Parambuf, 0, 8, KeyPath)
        If LastErr1 <> 0 Then
            Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
            CabinetDefaults.CloseHandle(semHanle)
            Exit Function
        End If
        Call CabinetDefaults.ReleaseSemaphore(semHanle, 1, 0)
        CabinetDefaults.CloseHandle(semHanle)
        Call Covert.buf2Var(mytest2, Parambuf, 0)
    End Function

#End Region

#Region "TestEvent"

    Private Function Test_mytest(ByVal KeyPath As String) As Integer
        '__________________________________________________________________________________
        '代码功能：加法
        '参数个数：3
        '参数列表:
        '[IN] a : Double
        '[IN] b : Double
        '[OUT] Result : Double
        '__________________________________________________________________________________
    End Function

    Private Function Test_mytest1(ByVal KeyPath As String) As Integer
        '__________________________________________________________________________________
        '代码功能：int加法
        '参数个数：3
        '参数列表:
        '[IN] a : Int32
        '[IN] b : Int32
        '[OUT] Result : Int32
        '__________________________________________________________________________________
        Dim a As Integer = 500

        Dim b As Integer = 345

        ' Returns the key's result; a failure shows up as 0 here, with the code in LastErr1.
        Return mytest1(a, b, KeyPath)
    End Function


    ''' <summary>
    ''' Finds the key into a local KeyPath, then runs the tests in order, stopping at the first
    ''' nonzero LastErr1 and returning it. The tests' own return values are ignored, so 0 means
    ''' every key step succeeded.
    ''' </summary>
    Public Function RunFunc() As Integer
        Dim KeyPath As String
        KeyPath = ""
        LastErr1 = _defaults.FindD8(0, "YOUR_D8_VERIFY_CODE", KeyPath)
        If LastErr1 <> 0 Then
            RunFunc = LastErr1
            Exit Function
        End If
        Call Test_mytest(KeyPath)
        If LastErr1 <> 0 Then
            RunFunc = LastErr1
            Exit Function
        End If
        Call Test_mytest1(KeyPath)
        If LastErr1 <> 0 Then
            RunFunc = LastErr1
            Exit Function
        End If
        RunFunc = LastErr1
    End Function
    ''' <summary>
    ''' Passes Nothing for the key path and returns FindD8's status code directly, which is 0 when a
    ''' key is found.
    ''' </summary>
    Public Function FindDogOnPnp() As Integer
        Return _defaults.FindD8(0, "YOUR_D8_VERIFY_CODE", Nothing)
    End Function
#End Region

    Public Delegate Sub ProgressChangedEventHandler(ByVal percentage As Integer)
    Public Delegate Sub TaskCompletedEventHandler()

End Class
End Namespace
