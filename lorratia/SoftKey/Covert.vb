Imports System.Runtime.CompilerServices

Namespace SoftKey
''' <summary>
''' Converts between typed values and a flat byte buffer: each value is read from a given byte
''' offset, or its bytes are written at an offset. Numbers go through BitConverter in the machine's
''' byte order. Strings go through Encoding.Default and are read as NUL-terminated text. The array
''' overloads walk the buffer in fixed strides of typeSize bytes and call the single-value overload
''' of the same type once per element. Every single-value call first resets the shared LastErr to 0,
''' and only the string writer sets it to a nonzero code, so it must be read right after that call.
''' </summary>
Friend Class Covert

#Region "全局变量"
    ''' <summary>
    ''' Status of the latest conversion, shared by every caller of the class: 0 on success, or
    ''' OVER_STRING_LEN after a string that did not fit its slot.
    ''' </summary>
    Public Shared LastErr As Integer
    ''' <summary>
    ''' Passed as typeSize to the string writer to skip its length check, so the whole encoded
    ''' string is copied whatever its length.
    ''' </summary>
    Public Shared INFINITE As Integer = -1
    ''' <summary>
    ''' Code stored in LastErr when a string's encoded bytes reach or exceed its slot size.
    ''' </summary>
    Private Shared OVER_STRING_LEN As Integer = -8009
#End Region


#Region "Buf2Var"

    ''' <summary>
    ''' BitConverter treats any nonzero byte at pos as True and a zero byte as False.
    ''' </summary>
    Public Shared Sub buf2Var(ByRef OutData As Boolean, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = System.BitConverter.ToBoolean(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Byte, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = Buf(pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As SByte, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = Buf(pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Char, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        ' Reads the two bytes at pos as one UTF-16 code unit.
        OutData = System.BitConverter.ToChar(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Double, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        ' Reads eight bytes starting at pos, so pos + 8 must not pass the end of Buf or
        ' BitConverter throws.
        OutData = System.BitConverter.ToDouble(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Int16, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = System.BitConverter.ToInt16(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Int32, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        ' Reads four bytes from pos in the machine's byte order; on a little-endian machine the
        ' bytes 01 00 00 00 give 1.
        OutData = System.BitConverter.ToInt32(Buf, pos)
    End Sub

    ''' <summary>
    ''' 单精度转换需要进行精度损失
    ''' </summary>
    ''' <param name="OutData"></param>
    ''' <param name="Buf">包含单精度转换的数组</param>
    ''' <param name="pos">从第几个字节开始</param>
    ''' <remarks></remarks>
    ''' 
    Public Shared Sub buf2Var(ByRef OutData As Single, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = System.BitConverter.ToSingle(Buf, pos)
    End Sub
    ''' <summary>
    ''' VB的字符串和C#的不一样，C是以0结尾，VB是从前到后的有效字符   由于VB定长的字符串没有尾部结束符才会出现这种情况 '0'需要逐字节清除
    ''' </summary>
    ''' <param name="OutData"></param>
    ''' <param name="Buf"></param>
    ''' <param name="pos"></param>
    ''' <remarks></remarks>
    Public Shared Sub buf2Var(ByRef OutData As String, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        ' Decodes with Encoding.Default, so any bytes after the string's terminator also come back
        ' as characters and are cut off below.
        OutData = System.Text.Encoding.Default.GetString(Buf)
        ' Both elements hold the default Char, NUL, so Split breaks the text at every NUL.
        Dim strT(1) As Char
        Dim strdata() As String


        strdata = OutData.Split(strT)

        ' Split returns at least one element, and the first piece is the text before the first
        ' NUL. For bytes 41 42 00 00 under a single-byte code page, the result is "AB".
        If strdata.Length > 0 Then
            OutData = strdata(0)
        End If

    End Sub
    Public Shared Sub buf2Var(ByRef OutData As UInt16, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        ' Reads two bytes as an unsigned value, so the bytes FF FF give 65535 rather than the -1
        ' the Int16 overload returns.
        OutData = System.BitConverter.ToUInt16(Buf, pos)
    End Sub
    Public Shared Sub buf2Var(ByRef OutData As UInt32, ByVal Buf As Byte(), ByVal pos As Integer)
        LastErr = 0
        OutData = System.BitConverter.ToUInt32(Buf, pos)
    End Sub

#End Region
#Region "Buf2VarArray"
    '因为VB的特性对于一维的2维3维的数组，数组中的变量是连续的。把数组当指针使用。

    Public Shared Sub buf2VarArray(ByRef OutDataArray As String(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        ' pos is a copy, so advancing it leaves the caller's offset unchanged. Element i comes
        ' from pos + i * typeSize.
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Boolean(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Byte(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As SByte(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Char(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Double(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        ' typeSize should equal the element width, which is 8 here; a smaller stride makes
        ' neighbouring reads overlap.
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Int16(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    ''' <summary>
    ''' With pos 4, typeSize 4 and arrSize 3, elements are read from offsets 4, 8 and 12.
    ''' OutDataArray must already hold at least arrSize elements.
    ''' </summary>
    Public Shared Sub buf2VarArray(ByRef OutDataArray As Int32(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As Single(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As UInt16(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray As UInt32(), ByVal Buf As Byte(), ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub
#End Region

#Region "Var2Buf"


    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Boolean, ByVal typeSize As Integer)
        LastErr = 0
        ' GetBytes yields one byte for a Boolean (1 for True), so any typeSize above 1 makes
        ' Array.Copy throw.
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Byte, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As SByte, ByVal typeSize As Integer)
        LastErr = 0
        Buf(pos) = InData
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Char, ByVal typeSize As Integer)
        LastErr = 0
        ' Copies the first typeSize bytes of the value's BitConverter form, so typeSize must not
        ' exceed that form's length, which is 2 for a Char.
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Double, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Int16, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Int32, ByVal typeSize As Integer)
        LastErr = 0
        ' typeSize 4 copies the whole Int32. A smaller typeSize keeps only the leading bytes,
        ' which are the low-order ones on little-endian machines.
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Single, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub
    ''' <summary>
    '''  VB的特性，定长的字符串，应该删除尾部的回车符，否则sizeof(buf)不正确
    ''' </summary>
    ''' <param name="Buf"></param>
    ''' <param name="pos"></param>
    ''' <param name="InData"></param>
    ''' <param name="typeSize"></param>
    ''' <remarks></remarks>
    ''' 
    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As String, ByVal typeSize As Integer)
        LastErr = 0

        ' Uses the same Encoding.Default as the string reader, so the bytes written match what
        ' that reader decodes.
        Dim tmparray As Byte() = System.Text.Encoding.Default.GetBytes(InData)

        ' The test uses >=, which keeps at least one byte of the slot free for a terminator. With
        ' typeSize 8, a 7-byte string is written, while an 8-byte one sets OVER_STRING_LEN and
        ' writes nothing.
        If tmparray.Length >= typeSize And typeSize <> INFINITE Then
            LastErr = OVER_STRING_LEN
            Exit Sub
        End If
        ' Only the encoded bytes are copied and the rest of the slot keeps its previous contents.
        ' The reader therefore finds the end of the string only if a NUL already follows it in
        ' Buf.
        System.Array.Copy(System.Text.Encoding.Default.GetBytes(InData), 0, Buf, pos, tmparray.Length)

    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As UInt16, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As UInt32, ByVal typeSize As Integer)
        LastErr = 0
        System.Array.Copy(System.BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub
#End Region

#Region "Var2BufArray"

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Boolean(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            ' Element i goes to pos + i * typeSize, so Buf must hold at least pos + arrSize *
            ' typeSize bytes.
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Byte(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As SByte(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Char(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Double(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Int16(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Int32(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As Single(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub
    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As String(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            ' Stops at the first string that does not fit and leaves LastErr set. Strings before
            ' it are already written; later ones are not.
            If LastErr <> 0 Then Exit Sub
            pos += typeSize
        Next
    End Sub
    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As UInt16(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf As Byte(), ByVal pos As Integer, ByVal InData As UInt32(), ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1
            ' LastErr is not checked here, because the numeric writers only ever reset it to 0.
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub
#End Region

End Class
End Namespace
