Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml

Public Class HDkey
    ''' <summary>
    ''' EncryptString and DecryptString share this Key and IV, so text only decrypts with the same
    ''' pair it was encrypted with. Changing either one makes every stored cipher text unreadable.
    ''' </summary>
    Private Shared ReadOnly Key As Byte() = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA=")
    Private Shared ReadOnly IV As Byte() = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAA==")

    ''' <summary>
    ''' Creates an Aes instance with a freshly generated key and IV and round-trips them through
    ''' Base64 to get their byte lengths. With the default 256-bit key that is 32 bytes as 44 Base64
    ''' characters, and a 16-byte IV as 24 characters.
    ''' </summary>
    Sub Main()
        Dim aesAlg As Aes = Aes.Create()
        Dim generatedKey As Byte() = aesAlg.Key
        Dim generatedIV As Byte() = aesAlg.IV

        ' 将密钥和向量转换为Base64字符串以便使用
        Dim keyText As String = Convert.ToBase64String(generatedKey)
        Dim ivText As String = Convert.ToBase64String(generatedIV)

        ' 将Base64字符串转换回字节数组以验证长度
        Dim reconstructedKeyLength As Integer = Convert.FromBase64String(keyText).Length
        Dim reconstructedIVLength As Integer = Convert.FromBase64String(ivText).Length
    End Sub
    ''' <summary>
    ''' Writes the text as UTF-8 through an AES encryptor into memory and returns the cipher bytes
    ''' as Base64. With the default PKCS7 padding the output is always whole 16-byte blocks, so 5
    ''' characters give 16 bytes and 24 Base64 characters.
    ''' </summary>
    Public Shared Function EncryptString(plainText As String) As String
        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = Key
            aesAlg.IV = IV

            Dim encryptor As ICryptoTransform = aesAlg.CreateEncryptor(aesAlg.Key, aesAlg.IV)

            Using msEncrypt As New MemoryStream()
                Using csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)
                    Using swEncrypt As New StreamWriter(csEncrypt)
                        swEncrypt.Write(plainText)
                    End Using
                    ' ToArray runs only after the StreamWriter is disposed, which flushes the
                    ' final padded block through the CryptoStream; reading earlier would miss that
                    ' block. A closed MemoryStream still returns its bytes.
                    Return Convert.ToBase64String(msEncrypt.ToArray())
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reverses EncryptString: Base64 text to bytes, AES decrypt, then read as text. Malformed
    ''' Base64 throws FormatException, and a wrong key, wrong IV or broken padding throws
    ''' CryptographicException.
    ''' </summary>
    Public Shared Function DecryptString(cipherText As String) As String
        Dim cipher As Byte() = Convert.FromBase64String(cipherText)
        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = Key
            aesAlg.IV = IV

            Dim decryptor As ICryptoTransform = aesAlg.CreateDecryptor(aesAlg.Key, aesAlg.IV)

            Using msDecrypt As New MemoryStream(cipher)
                Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)
                    Using srDecrypt As New StreamReader(csDecrypt)
                        Return srDecrypt.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function
End Class

Public Class GETvalue
    Public Function GETBoolean(path1 As String, path2 As String, name As String) As Boolean
        Dim mystring As String
        If path2 <> "" Then
            mystring = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)

        End If
        If path2 = "" Then
            mystring = GETSETstring("/Setting/" & path1 & "/@" & name)

        End If
        If mystring = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GETstring(path1 As String, path2 As String, name As String) As String
        If path2 <> "" Then
            Return GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)

        ElseIf path2 = "" Then
            Return GETSETstring("/Setting/" & path1 & "/@" & name)

        End If
    End Function
    ''' <summary>
    ''' Uses the same lookup and parses with invariant culture, so "1,234.5" gives 1234.5. The
    ''' number comes back as a String, and a missing or unparsable value yields 0.
    ''' </summary>
    Public Function GETdouble(path1 As String, path2 As String, name As String) As String
        Dim mystring As String
        If path2 <> "" Then
            mystring = GETSETstring("/Setting/" & path1 & "/" & path2 & "/@" & name)

        End If
        If path2 = "" Then
            mystring = GETSETstring("/Setting/" & path1 & "/@" & name)

        End If
        Dim numValue As Double
        If Double.TryParse(mystring, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, numValue) Then
            Return numValue
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Loads setting.xml beside the executing assembly on each call and returns the selected node's
    ''' value, or an empty string when nothing matches. A missing file or a bad XPath throws to the
    ''' caller.
    ''' </summary>
    Public Function GETSETstring(name As String) As String
        Try

            Dim xmlFilePath As String = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "setting.xml")
            If Not File.Exists(xmlFilePath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If
            Dim doc As New XmlDocument()
            doc.Load(xmlFilePath)
            Dim node As XmlNode = doc.SelectSingleNode(name)
            If node IsNot Nothing Then
                Return node.Value

            End If
            Return String.Empty
        Catch ex As Exception
            Throw
        End Try
    End Function


End Class
