' Reads the preview bitmap embedded in a drawing file and turns it into an Image by putting a BMP
' file header in front of it. GetDwgImage follows a chain of offsets stored in the file and copies
' the header-plus-pixel bytes into a memory stream behind a hand-built BITMAPFILEHEADER. It then
' lets Image.FromStream decode that stream. The form itself only applies its font and icon on load
' and closes on its button.
Imports System.IO.File
Imports System.IO
Imports System.Drawing.Imaging
Public Class Form22

    Private Sub Form22_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim mStart As New hdstart
        mStart.SetSmoothFontForControls(Me) ' 应用平滑字体
        Me.Icon = mStart.GETicon()
    End Sub
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Me.Close()
    End Sub
    ' 定义结构体
    Public Structure BITMAPFILEHEADER
        ''' <summary>
        ''' The fields are written one by one in declaration order, giving the 14-byte file header
        ''' (2+4+2+2+4) that goes in front of the copied bytes.
        ''' </summary>
        Public bfType As UInt16
        Public bfSize As UInt32
        Public bfReserved1 As UInt16
        Public bfReserved2 As UInt16
        Public bfOffBits As UInt32
    End Structure

    Public filepath As String
    ''' <summary>
    ''' Returns Nothing when reading or decoding throws. It also returns Nothing when the file does
    ''' not exist or the compression code byte is outside 2 to 3, because those paths reach End
    ''' Function without a Return.
    ''' </summary>
    Public Function GetDwgImage(ByVal FileName As String) As Image
        If Exists(FileName) Then
            Dim dwgImageFileStream As System.IO.FileStream = Nothing
            Dim dwgImageFileReader As System.IO.BinaryReader

            Dim bmpImageFileHeader As BITMAPFILEHEADER

            Dim dwgFileHeaderSeek As Integer
            Dim dwgImageStartPosSeek As Integer
            Dim dwgImageSizeSeek As Integer
            Dim dwgBitPerPixelSeek As Short

            Dim dwgImageStartPos As Integer
            Dim dwgImageSize As Integer
            Dim dwgImageByte() As Byte
            ' This memory stream is not closed here, and Image.FromStream needs that, because the
            ' returned image keeps reading from its stream for its whole lifetime.
            Dim bmpImageStream As New MemoryStream
            Dim bmpImageWriter As New BinaryWriter(bmpImageStream)

            Try

                dwgImageFileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
                dwgImageFileReader = New BinaryReader(dwgImageFileStream)

                dwgImageFileStream.Seek(&HD, SeekOrigin.Begin) '跳到0x0D, 读取4字节BITMAPHEADERADDRESS：bh 00 00 00
                dwgFileHeaderSeek = dwgImageFileReader.ReadInt32 '读出bh的值：BITMAPHEADERADDRESS

                dwgImageFileStream.Seek(dwgFileHeaderSeek + &H1E, SeekOrigin.Begin) ' 跳到BITMAPHEADERADDRESS + 0x1E, 读取1字节得到bitmap压缩代号
                Select Case dwgImageFileReader.ReadByte()
                    Case &H2 To &H3
                        ' ReadByte has already moved the reader one byte on, so these two Int32
                        ' values come from the bitmap header address plus 0x1F and plus 0x23.
                        dwgImageStartPosSeek = dwgImageFileReader.ReadInt32 ' 0x02-0x05为像素数据位移值
                        dwgImageSizeSeek = dwgImageFileReader.ReadInt32     ' 0x06-0x09为图像数据尺寸Sizeimage，dwg中未使用，需自行计算
                        dwgImageFileStream.Seek(dwgImageStartPosSeek + &HE, SeekOrigin.Begin)  ' 跳到像素阵列值的开始+0XE，为Bitcount像素所占的二进制位数，即bmp的颜色数
                        dwgBitPerPixelSeek = dwgImageFileReader.ReadInt16
                        dwgImageFileStream.Seek(dwgImageStartPosSeek, SeekOrigin.Begin)
                        ' Copies as many bytes as the size field says, starting at the start
                        ' position. These bytes are handled as info header, palette and pixels, so
                        ' only the 14-byte file header is missing before they make a BMP.
                        dwgImageByte = dwgImageFileReader.ReadBytes(dwgImageSizeSeek)

                        dwgImageFileReader.Close()
                        dwgImageFileStream.Close()
                        bmpImageFileHeader.bfType = &H4D42  ' 0x00-0x01为BMP类型代码BM
                        ' Bit counts up to 8 carry a palette of 2^bpp four-byte entries. For 8 bpp
                        ' with 20000 copied bytes, bfSize = 54 + 1024 + 20000 = 21078, while 24
                        ' bpp gives 54 + 20000 = 20054.
                        If dwgBitPerPixelSeek < 9 Then
                            bmpImageFileHeader.bfSize = 54 + 4 * (2 ^ (dwgBitPerPixelSeek)) + dwgImageSizeSeek
                        Else
                            bmpImageFileHeader.bfSize = 54 + dwgImageSizeSeek
                        End If
                        bmpImageFileHeader.bfReserved1 = 0
                        bmpImageFileHeader.bfReserved2 = 0
                        ' Pixels follow the 14 + 40 header bytes and any palette; 1078 for 8 bpp.
                        bmpImageFileHeader.bfOffBits = CUInt(If(dwgBitPerPixelSeek < 9, 54 + 4 * (2 ^ (dwgBitPerPixelSeek)), 54))

                        bmpImageWriter.Write(bmpImageFileHeader.bfType)  ' 0x00-0x01
                        bmpImageWriter.Write(bmpImageFileHeader.bfSize)
                        bmpImageWriter.Write(bmpImageFileHeader.bfReserved1)
                        bmpImageWriter.Write(bmpImageFileHeader.bfReserved2)
                        bmpImageWriter.Write(bmpImageFileHeader.bfOffBits)

                        bmpImageWriter.Write(dwgImageByte)

                        ' Rewinds the stream so the decoder starts at the BM signature written
                        ' above.
                        bmpImageStream.Seek(0, SeekOrigin.Begin)

                        Return Image.FromStream(bmpImageStream)
                End Select
            Catch ex As Exception
                Return Nothing
            Finally
                ' Closes the file even when an exception stops the read; on the success path it
                ' was already closed earlier.
                If dwgImageFileStream IsNot Nothing Then dwgImageFileStream.Close()
            End Try
        End If
    End Function
End Class
