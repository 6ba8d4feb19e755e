' Packs values into byte buffers and unpacks them at given offsets, using BitConverter's machine
' byte order for numbers and Encoding.Default for strings. The buf2Var overloads read one value at
' pos and the buf2VarArray overloads read arrSize values, stepping pos by typeSize; var2Buf and
' varArray2Buf write the same way in reverse. Every method is Shared, and no method resizes a
' buffer, so each must already be large enough. Results are reported through the shared LastErr
' field, which each single-value call resets to 0 and only the string writer sets to an error, so
' it has to be read straight after the call.
Namespace SoftKey
Public Class Covert
    ''' <summary>
    ''' Holds 0 or OVER_STRING_LEN; because it is Shared, concurrent calls overwrite each other's
    ''' result.
    ''' </summary>
    Public Shared LastErr As Integer
    ''' <summary>
    ''' Passing this as typeSize to the string writer turns off its length check.
    ''' </summary>
    Public Shared INFINITE As Integer = -1     '//无限长度
    ''' <summary>
    ''' Left in LastErr when an encoded string does not fit its slot.
    ''' </summary>
    Private Shared OVER_STRING_LEN As Integer = -8009     '//字符串长度超限

    Public Shared Sub buf2Var(ByRef OutData As Boolean, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        ' ToBoolean reads one byte and any nonzero byte gives True; a pos outside the buffer
        ' throws instead of setting LastErr.
        OutData = BitConverter.ToBoolean(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Byte, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        OutData = Buf(pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As SByte, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        OutData = Buf(pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Char, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        ' Reads two bytes as one UTF-16 code unit, not as a code-page character, matching the Char
        ' writer.
        OutData = BitConverter.ToChar(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Double, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        ' Needs eight bytes from pos; fewer remaining makes BitConverter throw.
        OutData = BitConverter.ToDouble(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Short, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0
        OutData = BitConverter.ToInt16(Buf, pos)
    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Integer, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0
        OutData = BitConverter.ToInt32(Buf, pos)
    End Sub

    Public Shared Sub buf2Var(ByRef OutData As Single, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        OutData = BitConverter.ToSingle(Buf, pos)
    End Sub

    Public Shared Sub buf2Var(ByRef OutData As String, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0
        ' A pos of 0, negative or past the end decodes the whole buffer; otherwise decoding runs
        ' from pos to the buffer's end, not to a slot boundary.
        If pos > 0 AndAlso pos < Buf.Length Then
            OutData = System.Text.Encoding.Default.GetString(Buf, pos, Buf.Length - pos)
        Else
            OutData = System.Text.Encoding.Default.GetString(Buf)
        End If
        ' New Char(1) {} has two elements, both NUL, so Split cuts at every NUL and element 0 is
        ' the text before the first one. Example: bytes 65, 66, 0, 67 read at pos 0 give "AB".
        Dim tmp() As Char = New Char(1) {}
        Dim temp() As String = OutData.Split(tmp) '/\0
        If (temp.Length > 0) Then
            OutData = temp(0)
        End If
    End Sub

    Public Shared Sub buf2Var(ByRef OutData As UShort, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        OutData = BitConverter.ToUInt16(Buf, pos)

    End Sub

    Public Shared Sub buf2Var(ByRef OutData As UInteger, ByVal Buf() As Byte, ByVal pos As Integer)
        LastErr = 0

        OutData = BitConverter.ToUInt32(Buf, pos)

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As String, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        ' Example: pos 4, arrSize 3 and typeSize 16 read strings starting at 4, 20 and 36; each
        ' slot needs a NUL, or the text runs on into the next slot. OutDataArray must already have
        ' arrSize elements, since only its elements are assigned.
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Boolean, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Byte, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As SByte, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Char, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            ' Char values are two bytes wide, so typeSize below 2 makes reads overlap.
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Double, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Short, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Integer, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            ' The reader ignores typeSize and always takes four bytes; typeSize only sets the
            ' stride between elements.
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As Single, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As UShort, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub buf2VarArray(ByRef OutDataArray() As UInteger, ByVal Buf() As Byte, ByVal pos As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            buf2Var(OutDataArray(i), Buf, pos)
            pos += typeSize
        Next

    End Sub


    '//////////////////////////////////////////////////////

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Boolean, ByVal typeSize As Integer)
        ' GetBytes of a Boolean is one byte, 1 or 0, so a typeSize above 1 makes the copy throw.
        LastErr = 0

        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Byte, ByVal typeSize As Integer)
        LastErr = 0

        ' Widened to Short so GetBytes gives two bytes; typeSize 1 copies only the first, which is
        ' the value itself on little-endian machines, and typeSize 2 adds a zero byte after it
        ' there.
        Array.Copy(BitConverter.GetBytes(CType(InData, Short)), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As SByte, ByVal typeSize As Integer)
        LastErr = 0
        Buf(pos) = InData
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Char, ByVal typeSize As Integer)
        LastErr = 0
        ' Writes the UTF-16 code unit, so typeSize is at most 2.
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Double, ByVal typeSize As Integer)
        LastErr = 0
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Short, ByVal typeSize As Integer)
        LastErr = 0
        ' Only the first typeSize bytes of the GetBytes result are copied, so a size smaller than
        ' the type keeps the leading bytes only.
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Integer, ByVal typeSize As Integer)
        LastErr = 0
        ' Example: 258 with pos 4 and typeSize 4 on a little-endian machine gives bytes 2, 1, 0, 0
        ' at offsets 4 to 7.
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As Single, ByVal typeSize As Integer)
        LastErr = 0
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As String, ByVal typeSize As Integer)
        LastErr = 0
        Dim byt() As Byte = System.Text.Encoding.Default.GetBytes(InData)
        ' The encoded length must be strictly less than typeSize, leaving at least one byte spare:
        ' "ABC" fits typeSize 4, but with typeSize 3 LastErr becomes OVER_STRING_LEN and nothing
        ' is written. INFINITE skips the check.
        If byt.Length >= typeSize And typeSize <> INFINITE Then
            LastErr = OVER_STRING_LEN
            Exit Sub
        End If
        ' Only the string's own bytes are copied and no NUL is written, so the spare bytes of the
        ' slot keep what the buffer held; since the reader stops at the first NUL, the byte after
        ' the text must already be 0 for it to read back alone.
        Array.Copy(System.Text.Encoding.Default.GetBytes(InData), 0, Buf, pos, byt.Length)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As UShort, ByVal typeSize As Integer)
        LastErr = 0
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub

    Public Shared Sub var2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData As UInteger, ByVal typeSize As Integer)
        LastErr = 0
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, typeSize)
    End Sub
    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Boolean, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        ' Writes InData(0) to InData(arrSize - 1) at pos, pos + typeSize and so on; InData must
        ' have at least arrSize elements.
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Byte, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            ' With typeSize 1 each Byte takes one slot byte; with 2 it also writes the second byte
            ' of the widened Short.
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next
    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As SByte, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Char, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Double, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Short, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Integer, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As Single, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As String, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        ' Stops at the first string that does not fit and leaves LastErr set; strings before it
        ' are already written and later ones are not.
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            ' A nonzero LastErr converts to True here. Other array writers make no such check
            ' because their element writers never set an error.
            If LastErr Then
                Exit Sub
            End If
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As UShort, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

    Public Shared Sub varArray2Buf(ByRef Buf() As Byte, ByVal pos As Integer, ByVal InData() As UInteger, ByVal arrSize As Integer, ByVal typeSize As Integer)
        Dim i As Integer
        For i = 0 To arrSize - 1 Step 1
            ' UInteger elements use the same stride rule; typeSize below 4 drops each value's
            ' trailing bytes.
            var2Buf(Buf, pos, InData(i), typeSize)
            pos += typeSize
        Next

    End Sub

End Class
End Namespace
