''' <summary>
''' Decrements a count kept as UTF-16 text in the EPROM reached through mD8. readnum reads 14 bytes
''' (seven characters) from offset 0, cuts the text at the first U+FFFF character and parses it,
''' giving -1 if parsing fails. Calculate reads the count and, only when it is above zero, reads it
''' again and has writenum store it one lower as text, e.g. "5" becomes "4".
''' </summary>
Public Class UsageCounter
    Public Sub Calculate(KeyPath As String, mD8 As SoftKey.CabinetDefaults)
        If readnum(KeyPath, mD8) > 0 Then

            writenum(readnum(KeyPath, mD8) - 1, KeyPath, mD8)
        End If
    End Sub
    Private Function writenum(num As Double, KeyPath As String, mD8 As SoftKey.CabinetDefaults) As Boolean
        Dim data As Byte() = System.Text.Encoding.Unicode.GetBytes(CStr(num))
        mD8.WriteEprom(data, 0UI, CUInt(data.Length), "FFFFFFFF", "FFFFFFFF", KeyPath)
    End Function
    Private Function readnum(KeyPath As String, mD8 As SoftKey.CabinetDefaults) As Double
        Dim data As Byte() = New Byte(13) {}
        mD8.ReadEprom(data, 0UI, CUInt(data.Length), "FFFFFFFF", "FFFFFFFF", KeyPath)
        Dim N As Double
        Dim str As String = System.Text.Encoding.Unicode.GetString(data)
        Dim nullCharIndex As Integer = str.IndexOf(ChrW(&HFFFF))
        If nullCharIndex >= 0 Then
            str = str.Substring(0, nullCharIndex)
        End If
        If Double.TryParse(str, N) Then
            Return N
        Else
            Return -1
        End If
    End Function
End Class
