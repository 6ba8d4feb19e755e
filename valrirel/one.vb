' Keeps a counter as UTF-16 text in the first 14 bytes of a D8 key's EEPROM. Calculate reads it
' through readnum and, when it is positive, writes it back one lower through writenum.
Imports valrirel.SoftKey
Imports System.Text
Public Class one

    Sub Calculate(ByVal KeyPath As String, ByVal mD8 As D8)
        ' Text that fails to parse reads as -1 and is left unchanged.
        If readnum(KeyPath, mD8) > 0 Then
            writenum(readnum(KeyPath, mD8) - 1.0, KeyPath, mD8)
        End If
    End Sub

    Private Function writenum(ByVal num As Double, ByVal KeyPath As String, ByVal mD8 As D8) As Boolean
        Dim s As String = num
        ' Fourteen bytes hold seven UTF-16 characters; longer text is cut, and any unused bytes
        ' stay 0xFF.
        Dim data As Byte() = Enumerable.Repeat(CByte(&HFF), 14).ToArray()
        Dim text As Byte() = Encoding.Unicode.GetBytes(s)
        Array.Copy(text, data, Math.Min(text.Length, data.Length))
        mD8.WriteEprom(data, 0, data.Length, "FFFFFFFF", "FFFFFFFF", KeyPath)
    End Function

    Private Function readnum(ByVal KeyPath As String, ByVal mD8 As D8) As Double
        Dim data As Byte() = New Byte(13) {}
        mD8.ReadEprom(data, 0, data.Length, "FFFFFFFF", "FFFFFFFF", KeyPath)
        Dim num As Double
        Dim s As String = Encoding.Unicode.GetString(data)
        ' Padding bytes decode as U+FFFF, which marks where the stored text ends.
        Dim n As Integer = s.IndexOf(ChrW(&HFFFF))
        If n >= 0 Then s = s.Substring(0, n)
        If Double.TryParse(s, num) = False Then num = -1
        Return num
    End Function

End Class
