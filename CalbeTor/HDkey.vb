Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms.ComponentModel.Com2Interop
''' <summary>
''' Encrypts and decrypts strings with AES using the shared Key and IV below, producing and
''' accepting Base64 text, so a string round-trips only through this class's pair.
''' </summary>
Public Class HDkey
    ' 生成的密钥和IV

    Private Shared ReadOnly Key As Byte() = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA=")
    ''' <summary>
    ''' Both arrays are decoded once, when the class is first used; AES takes a 16-, 24- or 32-byte
    ''' key and a 16-byte IV, and any other length makes the assignments in EncryptString and
    ''' DecryptString throw.
    ''' </summary>
    Private Shared ReadOnly IV As Byte() = Convert.FromBase64String("AAAAAAAAAAAAAAAAAAAAAA==")

    Public Sub [Main]()
        Dim aesAlg = Aes.Create()
        ' Aes.Create fills Key and IV with random bytes; with the default key size, the decoded
        ' lengths below come out as 32 and 16.
        Dim newKey = aesAlg.Key
        Dim newIV = aesAlg.IV

        ' 将密钥和IV转换为Base64字符串以便保存或传输
        Dim keyBase64 = Convert.ToBase64String(newKey)
        Dim ivBase64 = Convert.ToBase64String(newIV)

        ' 检查Base64字符串的实际解码长度
        Dim keyLength = Convert.FromBase64String(keyBase64).Length
        Dim ivLength = Convert.FromBase64String(ivBase64).Length

    End Sub


    Public Shared Function EncryptString(plainText As String) As String
        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = Key
            aesAlg.IV = IV

            Dim encryptor As ICryptoTransform = aesAlg.CreateEncryptor(aesAlg.Key, aesAlg.IV)
            Using ms As MemoryStream = New MemoryStream()
                Using cs As CryptoStream = New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
                    Using sw As StreamWriter = New StreamWriter(cs)
                        sw.Write(plainText)
                    End Using

                    ' This runs only after the StreamWriter is disposed, which closes the
                    ' CryptoStream and writes the final padded block; for example, five ASCII
                    ' characters pad to one 16-byte block, which is 24 Base64 characters.
                    Return Convert.ToBase64String(ms.ToArray())
                End Using
            End Using
        End Using
    End Function


    Public Shared Function DecryptString(cipherText As String) As String
        Dim buffer As Byte() = Convert.FromBase64String(cipherText)

        Using aesAlg As Aes = Aes.Create()
            aesAlg.Key = Key
            aesAlg.IV = IV

            Dim decryptor As ICryptoTransform = aesAlg.CreateDecryptor(aesAlg.Key, aesAlg.IV)
            Using ms As MemoryStream = New MemoryStream(buffer)
                Using cs As CryptoStream = New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                    Using sr As StreamReader = New StreamReader(cs)
                        Return sr.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function

End Class
