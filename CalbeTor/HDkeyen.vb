Imports System.Collections.Generic
Imports System.Xml
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' Packs an XML file and a DWG file into one package, each AES-encrypted, and reads either one back
''' by name. HDP and UpdateHDP write packages, and HDXL and HDDG read them after HDVCP has checked
''' the header; HDED and HDDD share one key and IV.
''' </summary>
Public Class HDkeyen

    ''' <summary>
    ''' Written as its 10 UTF-8 bytes with no length prefix; readers skip CUSTOM_HEADER.Length
    ''' bytes, which matches only while every character is ASCII.
    ''' </summary>
    Private Shared ReadOnly CUSTOM_HEADER As String = "HDCUSTOM01"
    ''' <summary>
    ''' HDED and HDDD both derive the AES key from this string, so changing it leaves packages
    ''' written earlier unreadable.
    ''' </summary>
    Private Shared ReadOnly ENCRYPTION_KEY As String = "YOUR_ENCRYPTION_KEY"

    '====================================
    '打包数据['xml/dwg']
    Public Sub HDP(xPath As String, dPath As String, oPath As String)
        ' Layout: the header, the XML entry, the DWG entry, the 14 bytes of END_HD_PROJECT, then
        ' 1024 random bytes; FileMode.Create replaces any file already at oPath.
        Using project As New FileStream(oPath, FileMode.Create)
            Using writer As New BinaryWriter(project)
                ' 写入自定义头部
                writer.Write(Encoding.UTF8.GetBytes(CUSTOM_HEADER))

                ' 打包XML文件
                HDCF(writer, xPath, "HDdata.xml")

                ' 打包DWG文件
                HDCF(writer, dPath, "HDdata.dwg")

                ' 写入尾部标记和随机数据
                writer.Write(Encoding.UTF8.GetBytes("END_HD_PROJECT"))
                ' No reader here interprets this tail, so it only makes two packages of the same
                ' inputs differ.
                DHRP(writer, 1024)
            End Using
        End Using
    End Sub

    '=============================
    '读取文件并加密写入包
    Private Sub HDCF(writer As BinaryWriter, filePath As String, fileName As String)
        ' The whole file is read into memory, and the encrypted copy is held alongside it.
        Dim rawData As Byte() = File.ReadAllBytes(filePath)
        ' The Aes defaults, CBC with PKCS7 padding, round up to the next whole 16-byte block and
        ' always add at least one byte: 1000 bytes become 1008, and 1024 bytes become 1040.
        Dim encryptedData As Byte() = HDED(rawData)

        ' 写入文件头声明
        writer.Write(Encoding.UTF8.GetBytes("HD_START_A"))

        ' 写入文件名信息
        writer.Write(fileName.Length)
        ' The Int32 prefix is the character count, which readers take as a byte count; the two
        ' agree for ASCII names such as HDdata.xml (10).
        writer.Write(Encoding.UTF8.GetBytes(fileName))

        ' 写入加密后的文件数据
        writer.Write(encryptedData.Length)
        ' The whole entry is 10 + 4 + name + 4 + payload + 8 bytes, for example 1044 bytes for a
        ' 1008-byte XML payload.
        writer.Write(encryptedData)

        ' 写入文件尾部声明
        writer.Write(Encoding.UTF8.GetBytes("HD_END_A"))
    End Sub

    '==================================
    '加入随机数据（废物）
    Private Sub DHRP(writer As BinaryWriter, length As Integer)
        Dim random As New Random()
        Dim randomBytes(length - 1) As Byte
        random.NextBytes(randomBytes)
        writer.Write(randomBytes)
    End Sub

    '模版解包['xml/dwg']
    Public Function HDXL(packageFilePath As String) As String
        If Not File.Exists(packageFilePath) Then
            Throw New FileNotFoundException("模版文件不存在")
        End If

        ' Only the first 10 bytes are checked, so a package with a valid header but broken entries
        ' can still fail inside the loop.
        If Not HDVCP(packageFilePath) Then
            Throw New InvalidDataException("无效的红豆模版文件")
        End If

        Using package As New FileStream(packageFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using reader As New BinaryReader(package)
                ' 跳过头部
                reader.ReadBytes(CUSTOM_HEADER.Length)

                ' The loop continues while at least 16 bytes remain; in a package written by HDP
                ' or UpdateHDP, that limit is reached only inside the random tail.
                While package.Position < package.Length - 15 ' 留出尾部空间
                    ' 读取文件头声明
                    Dim declaration As String = HDRS(reader, 10)

                    ' Any other chunk, such as the end marker or random bytes met when no entry
                    ' matches, is passed over and the next chunk is read.
                    If declaration = "HD_START_A" Then
                        ' 读取文件名
                        Dim nameLength As Integer = reader.ReadInt32()
                        ' Lengths come straight from the file; a length past the end makes
                        ' ReadBytes return fewer bytes, and a later ReadInt32 can then throw
                        ' EndOfStreamException.
                        Dim fileName As String = Encoding.UTF8.GetString(reader.ReadBytes(nameLength))

                        ' 检查是否是XML文件
                        If fileName = "HDdata.xml" Then
                            ' 读取加密数据并解密
                            Dim dataLength As Integer = reader.ReadInt32()
                            Dim encryptedData As Byte() = reader.ReadBytes(dataLength)
                            Dim decryptedData As Byte() = HDDD(encryptedData)

                            ' HDP and UpdateHDP both write the XML entry first, so it is found at
                            ' the first declaration; its bytes are decoded as UTF-8 text.
                            Return Encoding.UTF8.GetString(decryptedData)
                        Else
                            ' 跳过这个文件的数据
                            Dim dataLength As Integer = reader.ReadInt32()
                            reader.ReadBytes(dataLength)
                            ' HDRS stops early at a zero byte, but HD_END_A contains none, so all
                            ' 8 bytes are consumed and the next declaration lines up.
                            HDRS(reader, 8) ' 跳过尾部
                        End If
                    End If
                End While
            End Using
        End Using

        ' Returns Nothing when the package has no XML entry; the two-argument overload throws
        ' instead.
        Return Nothing
    End Function

    '模版解包（指定输出目录）
    Public Function HDXL(packageFilePath As String, outputDir As String) As String
        If Not File.Exists(packageFilePath) Then
            Throw New FileNotFoundException("模版文件不存在")
        End If

        If Not HDVCP(packageFilePath) Then
            Throw New InvalidDataException("无效的红豆模版文件")
        End If

        Using package As New FileStream(packageFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using reader As New BinaryReader(package)
                ' 跳过头部
                reader.ReadBytes(CUSTOM_HEADER.Length)

                While package.Position < package.Length - 15 ' 留出尾部空间
                    ' 读取文件头声明
                    Dim declaration As String = HDRS(reader, 10)

                    If declaration = "HD_START_A" Then
                        ' 读取文件名
                        Dim nameLength As Integer = reader.ReadInt32()
                        Dim fileName As String = Encoding.UTF8.GetString(reader.ReadBytes(nameLength))

                        ' 检查是否是XML文件
                        If fileName = "HDdata.xml" Then
                            ' 读取加密数据并解密
                            Dim dataLength As Integer = reader.ReadInt32()
                            Dim encryptedData As Byte() = reader.ReadBytes(dataLength)
                            Dim decryptedData As Byte() = HDDD(encryptedData)

                            ' 确保输出目录存在
                            If Not Directory.Exists(outputDir) Then
                                ' The directory is created only once the XML entry is found, so a
                                ' package without one leaves no new directory behind.
                                Directory.CreateDirectory(outputDir)
                            End If

                            ' 保存XML到指定路径
                            Dim xmlPath As String = Path.Combine(outputDir, fileName)
                            ' Overwrites any HDdata.xml already in outputDir, since the matched
                            ' entry name is always HDdata.xml.
                            File.WriteAllBytes(xmlPath, decryptedData)

                            Return xmlPath
                        Else
                            ' 跳过这个文件的数据
                            Dim dataLength As Integer = reader.ReadInt32()
                            reader.ReadBytes(dataLength)
                            HDRS(reader, 8) ' 跳过尾部
                        End If
                    End If
                End While
            End Using
        End Using

        Throw New FileNotFoundException("包中未找到XML文件")
    End Function

    '解包<字节>['DWG']
    Public Function HDDG(packageFilePath As String) As Byte()
        If Not File.Exists(packageFilePath) Then
            Throw New FileNotFoundException("模版不存在")
        End If

        If Not HDVCP(packageFilePath) Then
            Throw New InvalidDataException("无效的红豆模版文件")
        End If

        Using package As New FileStream(packageFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using reader As New BinaryReader(package)
                ' 跳过头部
                reader.ReadBytes(CUSTOM_HEADER.Length)

                While package.Position < package.Length - 15 ' 留出尾部空间
                    ' 读取文件头声明
                    Dim declaration As String = HDRS(reader, 10)

                    If declaration = "HD_START_A" Then
                        ' 读取文件名
                        Dim nameLength As Integer = reader.ReadInt32()
                        Dim fileName As String = Encoding.UTF8.GetString(reader.ReadBytes(nameLength))

                        ' 检查是否是DWG文件
                        If fileName = "HDdata.dwg" Then
                            ' 读取加密数据并解密，直接返回字节数组
                            Dim dataLength As Integer = reader.ReadInt32()
                            ' The DWG entry follows the XML entry, so the XML entry is skipped in
                            ' the Else branch before this one is reached.
                            Dim encryptedData As Byte() = reader.ReadBytes(dataLength)
                            Dim decryptedData As Byte() = HDDD(encryptedData)

                            Return decryptedData  ' 直接返回DWG文件数据
                        Else
                            ' 跳过这个文件的数据
                            Dim dataLength As Integer = reader.ReadInt32()
                            reader.ReadBytes(dataLength)
                            HDRS(reader, 8) ' 跳过尾部
                        End If
                    End If
                End While
            End Using
        End Using

        ' Returns Nothing if the package holds no DWG entry, as happens after UpdateHDP found none
        ' to copy.
        Return Nothing
    End Function

    '解包<返回路径>[DWG]
    Public Function HDDG(packageFilePath As String, Optional outputDir As String = Nothing) As String
        ' Called with only a path, HDDG resolves to the Byte() overload, because Visual Basic
        ' drops a candidate that relies on an optional default; this overload runs only when
        ' outputDir is passed, and a null or empty value falls back to the temp folder.
        If String.IsNullOrEmpty(outputDir) Then
            outputDir = Path.GetTempPath()
        End If

        If Not File.Exists(packageFilePath) Then
            Throw New FileNotFoundException("模版不存在")
        End If

        If Not HDVCP(packageFilePath) Then
            Throw New InvalidDataException("无效的红豆模版文件")
        End If

        ' 确保输出目录存在
        If Not Directory.Exists(outputDir) Then
            ' Unlike the XML overload, the directory is created before the search, so it exists
            ' even when no DWG entry is found.
            Directory.CreateDirectory(outputDir)
        End If

        Using package As New FileStream(packageFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using reader As New BinaryReader(package)
                ' 跳过头部
                reader.ReadBytes(CUSTOM_HEADER.Length)

                While package.Position < package.Length - 15
                    Dim declaration As String = HDRS(reader, 10)

                    If declaration = "HD_START_A" Then
                        ' 读取文件名
                        Dim nameLength As Integer = reader.ReadInt32()
                        Dim fileName As String = Encoding.UTF8.GetString(reader.ReadBytes(nameLength))

                        ' 检查是否是DWG文件
                        If fileName = "HDdata.dwg" Then
                            ' 读取加密数据并解密
                            Dim dataLength As Integer = reader.ReadInt32()
                            Dim encryptedData As Byte() = reader.ReadBytes(dataLength)
                            Dim decryptedData As Byte() = HDDD(encryptedData)

                            ' 保存DWG到指定路径，使用原始文件名
                            Dim dwgPath As String = Path.Combine(outputDir, fileName)
                            ' Overwrites any HDdata.dwg already in the folder, including in the
                            ' shared temp folder.
                            File.WriteAllBytes(dwgPath, decryptedData)

                            Return dwgPath  ' 返回输出路径，保持与HDXL类似的行为
                        Else
                            ' 跳过这个文件的数据
                            Dim dataLength As Integer = reader.ReadInt32()
                            reader.ReadBytes(dataLength)
                            HDRS(reader, 8) ' 跳过尾部
                        End If
                    End If
                End While
            End Using
        End Using

        Throw New FileNotFoundException("包中未找到DWG文件")
    End Function

    ''' <summary>
    ''' Reads at most maxLength bytes as UTF-8, stopping early at the end of the stream or at a zero
    ''' byte, which is consumed but left out of the result; the 10 bytes of HD_START_A come back
    ''' whole.
    ''' </summary>
    Private Function HDRS(reader As BinaryReader, maxLength As Integer) As String
        Dim bytes As New List(Of Byte)()
        Dim startPos As Long = reader.BaseStream.Position

        For i As Integer = 0 To maxLength - 1
            If reader.BaseStream.Position >= reader.BaseStream.Length Then
                Exit For
            End If

            Dim currentByte As Byte = reader.ReadByte()
            If currentByte = 0 Then Exit For
            bytes.Add(currentByte)
        Next

        Return Encoding.UTF8.GetString(bytes.ToArray())
    End Function

    '加密
    Private Function HDED(data As Byte()) As Byte()
        Using aes As Aes = Aes.Create()
            ' PadRight adds spaces up to 32 characters, and UTF-8 gives at least one byte per
            ' character, so Take(32) always yields exactly 32 bytes, an AES-256 key; any bytes
            ' past the 32nd are dropped.
            Dim keyBytes As Byte() = Encoding.UTF8.GetBytes(ENCRYPTION_KEY.PadRight(32))
            aes.Key = keyBytes.Take(32).ToArray()
            aes.IV = New Byte(15) {} ' 零IV

            Using encryptor As ICryptoTransform = aes.CreateEncryptor()
                Using ms As New MemoryStream()
                    Using cs As New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
                        ' Disposing cs writes the final padded block, and ms.ToArray still works
                        ' on the closed stream, so reading it after End Using gets the complete
                        ' ciphertext.
                        cs.Write(data, 0, data.Length)
                    End Using
                    Return ms.ToArray()
                End Using
            End Using
        End Using
    End Function

    '解密
    Private Function HDDD(encryptedData As Byte()) As Byte()
        ' Uses the same key and IV as HDED; a payload whose length is not a multiple of 16, or
        ' whose padding fails the check, throws CryptographicException.
        Using aes As Aes = Aes.Create()
            Dim keyBytes As Byte() = Encoding.UTF8.GetBytes(ENCRYPTION_KEY.PadRight(32))
            aes.Key = keyBytes.Take(32).ToArray()
            aes.IV = New Byte(15) {}

            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                Using ms As New MemoryStream(encryptedData)
                    Using cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                        Using result As New MemoryStream()
                            ' CopyTo reads until the stream ends and the padding is stripped, so
                            ' the result has the original length.
                            cs.CopyTo(result)
                            Return result.ToArray()
                        End Using
                    End Using
                End Using
            End Using
        End Using
    End Function

    'hdp包验证
    Private Function HDVCP(packageFilePath As String) As Boolean
        ' Any failure to open or read, such as a missing or locked file, gives False; a file
        ' shorter than 10 bytes yields a shorter string and also fails the comparison.
        Try
            Using package As New FileStream(packageFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using reader As New BinaryReader(package)
                    Dim header As String = Encoding.UTF8.GetString(reader.ReadBytes(CUSTOM_HEADER.Length))
                    Return header = CUSTOM_HEADER
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ' 更新HDP文件中的XML数据
    Public Sub UpdateHDP(hdpFilePath As String, newFilePath As String)
        ' Replaces the XML entry of an existing package and keeps its DWG entry, rewriting the
        ' file in place.
        If Not File.Exists(hdpFilePath) Then
            Throw New FileNotFoundException("HDP文件不存在")
        End If

        If Not File.Exists(newFilePath) Then
            Throw New FileNotFoundException("新的XML文件不存在")
        End If

        ' 读取原有的HDP文件数据
        Dim originalData As Byte() = File.ReadAllBytes(hdpFilePath)

        ' 创建新的HDP文件
        Using project As New FileStream(hdpFilePath, FileMode.Create)
            ' originalData was read in full before FileMode.Create truncated the file, and the DWG
            ' is taken from that copy, so this order must not change.
            Using writer As New BinaryWriter(project)
                ' 写入自定义头部
                writer.Write(Encoding.UTF8.GetBytes(CUSTOM_HEADER))

                ' 写入新的XML数据
                HDCF(writer, newFilePath, "HDdata.xml")

                ' 从原文件中提取并写入DWG数据
                Dim dwgData As Byte() = ExtractFileData(originalData, "HDdata.dwg")
                ' When the old package has no DWG entry, the new package holds only the XML entry.
                If dwgData IsNot Nothing Then
                    ' ExtractFileData returns the DWG decrypted, and it is encrypted again with
                    ' the same key and IV, so its payload bytes come out unchanged.
                    HDCF_FromBytes(writer, dwgData, "HDdata.dwg")
                End If

                ' 写入尾部标记和随机数据
                writer.Write(Encoding.UTF8.GetBytes("END_HD_PROJECT"))
                DHRP(writer, 1024)
            End Using
        End Using
    End Sub

    ' 从原始数据中提取指定文件的数据
    Private Function ExtractFileData(originalData As Byte(), targetFileName As String) As Byte()
        ' Follows the same walk as the readers above, but over bytes already in memory and for any
        ' entry name.
        Using ms As New MemoryStream(originalData)
            Using reader As New BinaryReader(ms)
                ' 跳过头部
                reader.ReadBytes(CUSTOM_HEADER.Length)

                While ms.Position < ms.Length - 15 ' 留出尾部空间
                    ' 读取文件头声明
                    Dim declaration As String = Encoding.UTF8.GetString(reader.ReadBytes(10))

                    ' Declarations here are read as exactly 10 bytes, without HDRS's stop at a
                    ' zero byte, so chunks in the random tail stay 10 bytes long.
                    If declaration = "HD_START_A" Then
                        ' 读取文件名
                        Dim nameLength As Integer = reader.ReadInt32()
                        Dim fileName As String = Encoding.UTF8.GetString(reader.ReadBytes(nameLength))

                        If fileName = targetFileName Then
                            ' 读取加密数据并解密
                            Dim dataLength As Integer = reader.ReadInt32()
                            Dim encryptedData As Byte() = reader.ReadBytes(dataLength)
                            Return HDDD(encryptedData)
                        Else
                            ' 跳过这个文件的数据
                            Dim dataLength As Integer = reader.ReadInt32()
                            reader.ReadBytes(dataLength)
                            reader.ReadBytes(8) ' 跳过尾部
                        End If
                    End If
                End While
            End Using
        End Using

        Return Nothing
    End Function

    ' 从字节数组写入加密的HDCF文件
    Private Sub HDCF_FromBytes(writer As BinaryWriter, fileData As Byte(), fileName As String)
        ' Writes the same entry layout as HDCF, but from bytes in memory instead of a file path.
        Dim encryptedData As Byte() = HDED(fileData)

        ' 写入文件头声明
        writer.Write(Encoding.UTF8.GetBytes("HD_START_A"))

        ' 写入文件名信息
        writer.Write(fileName.Length)
        writer.Write(Encoding.UTF8.GetBytes(fileName))

        ' 写入加密后的文件数据
        writer.Write(encryptedData.Length)
        writer.Write(encryptedData)

        ' 写入文件尾部声明
        writer.Write(Encoding.UTF8.GetBytes("HD_END_A"))
    End Sub

End Class
