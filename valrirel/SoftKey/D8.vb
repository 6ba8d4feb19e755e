' Drives a USB HID dongle through HID feature reports, and adds a software block cipher for
' hex-string encryption and authorization blocks. Devices are found by enumerating HID interfaces
' with SetupAPI and matching three VID/PID pairs; an empty path means the first match. Public
' device methods hold the named semaphore "ex_sim" while a private helper opens the device,
' usually sends one SetFeature report with the command at index 1, reads a GetFeature reply, and
' closes the handle. Older commands check their own status bytes. The newer command set goes
' through HanldetransferEx, which returns the reply's 16-bit status. The cipher emulates 32-bit
' arithmetic on 64-bit Longs.
Imports System.Runtime.InteropServices

Namespace SoftKey
''' <summary>
''' Apart from CF, no state is kept between calls. Every device method receives the path, opens its
''' own handle and closes it before returning.
''' </summary>
Public Class D8

#Region "API"
    ''' <summary>
    ''' All five RtlMoveMemory aliases copy raw bytes; only the marshaling differs. A Byte() passes
    ''' its data pointer and a ByRef Integer passes the address of a 4-byte local. A ByVal String in
    ''' a Declare is marshaled as an ANSI copy, so string copies move ANSI bytes, not UTF-16
    ''' characters.
    ''' </summary>
    Private Declare Sub CopyByteArray Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDest As Byte(), ByVal pSource As Byte(), ByVal ByteLen As Integer)
    Private Declare Sub CopyByteArray_2 Lib "kernel32" Alias "RtlMoveMemory" (ByRef pDest As Integer, ByVal pSource As Byte(), ByVal ByteLen As Integer)
    Private Declare Sub CopyByteArray_3 Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDest As Byte(), ByRef pSource As Integer, ByVal ByteLen As Integer)
    Private Declare Sub CopyStringToByte Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDest As Byte(), ByVal pSource As String, ByVal ByteLen As Integer)
    ''' <summary>
    ''' The StringBuilder is marshaled as a writable ANSI buffer sized by its capacity. On return
    ''' the text is read back up to the first zero byte, which is how device or decrypted bytes
    ''' become a String here.
    ''' </summary>
    Private Declare Sub CopyByteToString Lib "kernel32" Alias "RtlMoveMemory" (ByVal pDest As System.Text.StringBuilder, ByVal pSource As Byte(), ByVal ByteLen As Integer)
    ''' <summary>
    ''' cbSize is not the marshaled size. Sub_isfindmydevice sets it to 5 or 8 depending on pointer
    ''' width, and DevicePath then receives the NUL-padded interface path.
    ''' </summary>
    Private Structure SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim cbSize As Int32
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=255)> Dim DevicePath() As Char
    End Structure

    ''' <summary>
    ''' Filled by SetupDiEnumDeviceInterfaces; cbSize must be set from Marshal.SizeOf before the
    ''' first call, or enumeration fails.
    ''' </summary>
    Private Structure SP_INTERFACE_DEVICE_DATA
        Dim cbSize As Integer
        Dim InterfaceClassGuid As GUID
        Dim Flags As Integer
        Dim Reserved As IntPtr
    End Structure

    Private Structure SP_INTERFACE_DEVICE_DATA_64
        Dim cbSize As Int64
        Dim InterfaceClassGuid As GUID
        Dim Flags As Integer
        Dim Reserved As Integer
    End Structure

    ''' <summary>
    ''' Sixteen bytes laid out 4+2+2+8, so it marshals with the size and order of the native GUID.
    ''' It is only passed through to the HID and SetupAPI calls, never inspected.
    ''' </summary>
    Private Structure GUID
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Dim Data1() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Dim Data2() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Dim Data3() As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Dim Data4() As Byte
    End Structure

    Private Structure SP_DEVINFO_DATA
        Dim cbSize As Integer
        Dim ClassGuid As GUID
        Dim DevInst As Integer
        Dim Reserved As Integer
    End Structure

    ''' <summary>
    ''' VendorID and ProductID are signed Shorts, so IDs above 32767 come back negative and are
    ''' compared with negative constants.
    ''' </summary>
    Private Structure HIDD_ATTRIBUTES
        Dim Size As Integer
        Dim VendorID As Short
        Dim ProductID As Short
        Dim VersionNumber As Short
    End Structure

    ''' <summary>
    ''' Only FeatureReportByteLength is read. It becomes the transfer length of every
    ''' HidD_GetFeature/HidD_SetFeature call and, minus 5, the chunk size from sub_GetTrashBufLen.
    ''' The 16 reserved Shorts keep the later count fields at their native offsets.
    ''' </summary>
    Private Structure HIDP_CAPS
        Dim Usage As Short
        Dim UsagePage As Short
        Dim InputReportByteLength As Short
        Dim OutputReportByteLength As Short
        Dim FeatureReportByteLength As Short
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray,
        sizeconst:=16)> Dim Reserved() As Short
        Dim NumberLinkCollectionNodes As Short
        Dim NumberInputButtonCaps As Short
        Dim NumberInputValueCaps As Short
        Dim NumberInputDataIndices As Short
        Dim NumberOutputButtonCaps As Short
        Dim NumberOutputValueCaps As Short
        Dim NumberOutputDataIndices As Short
        Dim NumberFeatureButtonCaps As Short
        Dim NumberFeatureValueCaps As Short
        Dim NumberFeatureDataIndices As Short
    End Structure

    ''' <summary>
    ''' The handle is taken as Integer, so callers narrow the IntPtr from CreateFile before the
    ''' call.
    ''' </summary>
    Private Declare Function HidD_GetAttributes Lib "HID.dll" (ByVal HidDeviceObject As Integer,
    ByRef Attributes As HIDD_ATTRIBUTES) As Boolean

    Private Declare Function HidD_GetHidGuid Lib "HID.dll" (ByRef HidGuid As GUID) As Integer

    Private Declare Function HidD_GetPreparsedData Lib "HID.dll" (ByVal HidDeviceObject As System.IntPtr,
    ByRef PreparsedData As System.IntPtr) As Boolean

    Private Declare Function HidP_GetCaps Lib "HID.dll" (ByVal PreparsedData As System.IntPtr,
    ByRef Capabilities As HIDP_CAPS) As Integer

    Private Declare Function HidD_FreePreparsedData Lib "HID.dll" (ByVal PreparsedData As System.IntPtr) As Boolean

    ''' <summary>
    ''' Both report calls send or fill ReportBufferLength bytes; byte 0 of the buffer carries the
    ''' report ID.
    ''' </summary>
    Private Declare Function HidD_SetFeature Lib "HID.dll" (ByVal HidDeviceObject As System.IntPtr,
    ByVal ReportBuffer() As Byte,
    ByVal ReportBufferLength As Integer) As Boolean

    Private Declare Function HidD_GetFeature Lib "HID.dll" (ByVal HidDeviceObject As System.IntPtr,
    ByVal ReportBuffer() As Byte,
    ByVal ReportBufferLength As Integer) As Boolean

    ''' <summary>
    ''' Returns -1 as an IntPtr on failure. Otherwise the list must be released with
    ''' SetupDiDestroyDeviceInfoList on every exit path.
    ''' </summary>
    Private Declare Function SetupDiGetClassDevsA Lib "SetupApi.dll" (
    ByRef ClassGuid As GUID,
    ByVal Enumerator As Integer,
    ByVal hwndParent As Integer,
    ByVal Flags As Integer) As System.IntPtr

    Private Declare Function SetupDiDestroyDeviceInfoList Lib "SetupApi.dll" (ByVal DeviceInfoSet As IntPtr) As Boolean

    Private Declare Function SetupDiGetDeviceInterfaceDetailA Lib "SetupApi.dll" (ByVal DeviceInfoSet As System.IntPtr,
    ByRef DeviceInterfaceData As SP_INTERFACE_DEVICE_DATA,
    ByRef DeviceInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA,
    ByVal DeviceInterfaceDetailDataSize As Integer,
    ByRef RequiredSize As Integer,
    ByVal DeviceInfoData As Integer) As Boolean

    Private Declare Function SetupDiEnumDeviceInterfaces Lib "SetupApi.dll" (
    ByVal DeviceInfoSet As System.IntPtr,
    ByVal DeviceInfoData As Integer,
    ByRef InterfaceClassGuid As GUID,
    ByVal MemberIndex As Integer,
    ByRef DeviceInterfaceData As SP_INTERFACE_DEVICE_DATA) As Boolean

    ''' <summary>
    ''' ANSI CreateFile: the path is marshaled as ANSI bytes, and a result of -1 means the open
    ''' failed.
    ''' </summary>
    Private Declare Function CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String,
    ByVal dwDesiredAccess As Integer,
    ByVal dwShareMode As Integer,
    ByVal lpSecurityAttributes As Integer,
    ByVal dwCreationDisposition As Integer,
    ByVal dwFlagsAndAttributes As Integer,
    ByVal hTemplateFile As Integer) As IntPtr

    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer
    Private Declare Function GetLastError Lib "kernel32" () As Integer
    Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString1 As String, ByRef lpString2 As Byte) As Integer
    ''' <summary>
    ''' When the name already exists, CreateSemaphore opens that semaphore and ignores the counts.
    ''' Every call using "ex_sim" therefore shares one count-1 lock across threads and processes.
    ''' </summary>
    Declare Function CreateSemaphore Lib "kernel32" Alias "CreateSemaphoreA" (ByVal lpSemaphoreAttributes As Integer, ByVal lInitialCount As Integer, ByVal lMaximumCount As Integer, ByVal lpName As String) As IntPtr
    Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    Declare Function ReleaseSemaphore Lib "kernel32" (ByVal hSemaphore As IntPtr, ByVal lReleaseCount As Integer, ByRef lpPreviousCount As Integer) As Integer
    Declare Function lstrlenA Lib "kernel32" (ByVal InString As String) As Integer
#End Region

#Region "Const Value"
    '硬件信息
    Const VID As Short = 13961
    ''' <summary>
    ''' IDs are matched as signed 16-bit values. Sub_isfindmydevice accepts a device whose
    ''' attributes equal any one of the three VID/PID pairs declared here.
    ''' </summary>
    Const PID As Short = -30878
    Const VID_NEW As Short = 13961
    Const PID_NEW As Short = 8224
    Const VID_NEW_2 As Short = 8224
    Const PID_NEW_2 As Short = 8224

    'API 常量
    Const DIGCF_PRESENT As Short = 2
    Const DIGCF_DEVICEINTERFACE As Short = &H10
    ''' <summary>
    ''' Widens to -1 when compared with the Integer handle that OpenMydivece stores.
    ''' </summary>
    Const INVALID_HANDLE_VALUE As Short = -1
    Const ERROR_NO_MORE_ITEMS As Short = 259

    ''' <summary>
    ''' As Int32, &amp;H80000000 is negative; combined with GENERIC_WRITE by Or, it gives the bit
    ''' pattern &amp;HC0000000 that CreateFile receives.
    ''' </summary>
    Const GENERIC_READ As Int32 = &H80000000
    Const GENERIC_WRITE As Int32 = &H40000000
    Const FILE_SHARE_READ As Short = &H1
    Const FILE_SHARE_WRITE As Short = &H2
    Const OPEN_EXISTING As Short = &H3
    Const FILE_ATTRIBUTE_NORMAL As Short = &H80

    ''' <summary>
    ''' Passed to WaitForSingleObject as Integer -1, which is the bit pattern of the Win32 INFINITE
    ''' timeout, so these waits never time out.
    ''' </summary>
    Const INFINITE As Short = -1

    ''' <summary>
    ''' Highest byte address accepted by Y_Read, YRead, YWrite and the range checks of the Ex and
    ''' String wrappers.
    ''' </summary>
    Const MAX_LEN As Short = 495

    Const MAX_KEY_LEN As Byte = 16
    Const MAX_FUNNAME As Byte = 25
    ''' <summary>
    ''' Upper bound for one Y_Read/Y_Write length, since the length travels in a single report byte.
    ''' </summary>
    Const MAX_BUF_SIZE As Byte = 255

    ''' <summary>
    ''' Chunk sizes chosen so header plus payload fill the 255-byte in_buf: 3 header bytes + 252 for
    ''' downloads, 6 + 249 for SetVar, and 3 + 251 for SetApiParam.
    ''' </summary>
    Const DOWNLOAD_SIZE As Byte = 252
    Const TRANSFER_VAR_SIZE As Byte = 249
    Const GETDATA_BUF_SIZE As Byte = 251

    Const VERF_CODE_SIZE As Byte = 8
    Const NEW_PWD_LEN As Byte = 9
    ''' <summary>
    ''' 23 header bytes (command, 2-byte address, length, two 9-byte key fields) plus 232 data bytes
    ''' fill the 255-byte in_buf of NT_WriteEprom.
    ''' </summary>
    Const NEW_EPROM_TRANSFER_SIZE As Byte = 232
    Const MAX_BIND_MAC_SIZE As Byte = 200


    ''' <summary>
    ''' Command bytes of the newer command set; each is placed at index 1 of the outgoing report by
    ''' HanldetransferEx or GetBufCarryData.
    ''' </summary>
    Const GET_LIMIT_DATE As Byte = &H71
    Const SET_LIMIT_DATE As Byte = &H72

    Const GET_USER_ID As Byte = &H73
    Const GET_LEAVE_NUMBER As Byte = &H74
    Const CHECK_NUMBER As Byte = &H75
    ''' <summary>
    ''' SET_NUMBER_AUTH, SET_BIND_AUTH and SET_DATE_AUTH must stay consecutive, because UpdateAuth
    ''' picks among them by adding a flag of 0, 1 or 2 to SET_NUMBER_AUTH.
    ''' </summary>
    Const SET_NUMBER_AUTH As Byte = &H76
    Const SET_BIND_AUTH As Byte = &H77
    Const SET_DATE_AUTH As Byte = &H78

    Const CHECK_DATE As Byte = &H79
    Const CHECK_BIND As Byte = &H7A
    Const GET_LEAVE_DAYS As Byte = &H7B
    Const GET_BIND_INFO As Byte = &H7C


    Const YTDOWNLOAD As Byte = &H80
    Const START_DOWNLOAD As Byte = &H81
    Const RUN_FUNCTION As Byte = &H82

    Const SET_VAR As Byte = &H84
    Const GET_VAR As Byte = &H85

    Const SET_DOWNLOAD_KEY As Byte = &H86
    Const OPEN_KEY As Byte = &H87
    Const CLOSE_KEY As Byte = &H88

    Const GET_API_PARAM As Byte = &H8A
    Const SET_API_PARAM As Byte = &H8B

    Const Cmd_GETFUNCVER As Byte = &H8C

    Const WRITE_NEW_EPROM As Byte = &H8D
    Const READ_NEW_EPROM As Byte = &H8E


    Const SET_PWD As Byte = &H8F

    Const GET_DY_DATA_SIZE As Byte = &H9E
    Const GET_DY_DATA_VALUE As Byte = &H9F
    Const SET_DY_DATA_VALUE As Byte = &HA0
    Const CLEAR_DY As Byte = &HA1

    ''' <summary>
    ''' Field widths of the dynamic-data requests. GETDYDATASIZE_LEN is a 4-byte memory address plus
    ''' a 2-byte index; GETDYDATA_LEN adds a 2-byte position, giving 8.
    ''' </summary>
    Const D8_USHORT_SIZE As Integer = 2
    Const D8_SHORT_SIZE As Integer = 2
    Const GETDYDATASIZE_LEN As Integer = 6
    Const UINT32_SIZE As Integer = 4
    Const GETDYDATA_LEN As Integer = GETDYDATASIZE_LEN + D8_USHORT_SIZE
    'SM2椭圆曲线相关
    Const SET_ECC_PARA As Byte = &H30
    Const GET_ECC_PARA As Byte = &H31
    Const SET_ECC_KEY As Byte = &H32
    Const GET_ECC_KEY As Byte = &H33
    Const MYENC As Byte = &H34
    Const MYDEC As Byte = &H35
    Const SET_PIN As Byte = &H36
    Const GEN_KEYPAIR As Byte = &H37
    Const YTSIGN As Byte = &H51
    Const YTVERIFY As Byte = &H52
    Const GET_CHIPID As Byte = &H53
    Const YTSIGN_2 As Byte = &H53
    ''' <summary>
    ''' SM2 ciphertext is 97 bytes longer than its plaintext. MAX_DECLEN equals MAX_ENCLEN +
    ''' SM2_ADDBYTE (128 + 97 = 225), so a full plaintext chunk maps to a full ciphertext chunk.
    ''' </summary>
    Public Const SM2_ADDBYTE As Integer = 97
    Public Const MAX_ENCLEN As Integer = 128
    Public Const MAX_DECLEN As Integer = 225
    Public Const SM2_USENAME_LEN As Integer = 80
    ''' <summary>
    ''' ECC_MAXLEN doubles as the success marker: the SM2 helpers treat a status byte equal to 32 as
    ''' success.
    ''' </summary>
    Public Const ECC_MAXLEN As Integer = 32
    Public Const PIN_LEN As Integer = 16

    ''' <summary>
    ''' Negative codes returned by the SM2 helpers when a status byte differs from ECC_MAXLEN or a
    ''' result flag is zero.
    ''' </summary>
    Public Const USBStatusFail As Integer = -50
    Public Const FAILEDGENKEYPAIR As Integer = -21
    Public Const FAILENC As Integer = -22
    Public Const FAILDEC As Integer = -23
    Public Const FAILPINPWD As Integer = -24

    Public Const D8_RUNSEM As String = "D8Run"
    Public Const D8_RUNOVERTIME As Integer = 10000
#End Region

#Region "Return Error Code"
    ''' <summary>
    ''' Errors raised on the host side before any device traffic.
    ''' </summary>
    Const FUNCTION_LENGTH_NAME_MORE_THEN_25 As Integer = -79
    Const CANNOT_OPEN_BIN_FILE As Integer = -8017
    Const CAN_NOT_READ_FILE As Integer = -8026
    Const OVER_KEY_LEN As Integer = -8025
    Const OVER_BIND_SIZE As Integer = -8035
#End Region

#Region "D8 entry"
    ''' <summary>
    ''' Constants for 32-bit arithmetic held in 64-bit Longs. MAXINT_4 masks the low 31 bits, Bit_32
    ''' is 2^31, and DELTA holds the hex constant in its comment as a signed 32-bit value.
    ''' </summary>
    Const OFFSET_4 As Long = 4294967296
    Const MAXINT_4 As Long = &H7FFFFFFF
    Const Bit_32 As Long = 2147483648
    Const DELTA As Long = -1640531527 '0x9e3779b9;

    ''' <summary>
    ''' Carry flag shared by RCL and RCR. yt_movebitleft and yt_movebitright reset and prime it for
    ''' every bit, so its value only matters within one of those calls. Being an instance field, it
    ''' is shared by all calls on the same object.
    ''' </summary>
    Dim CF As Long

    ''' <summary>
    ''' Parses hex digits from the right, each worth 16 times the one after it. Case is ignored, and
    ''' a character outside 0-9/A-F counts as 0 rather than failing. Example: "1F" gives 15 + 1*16 =
    ''' 31. Callers pass two or four digits.
    ''' </summary>
    Private Function HexToInt(ByVal s As String) As Integer
        Dim HexChars As String = "0123456789ABCDEF"
        Dim CurChar As String
        Dim pos As Integer
        Dim idx As Integer
        Dim total As Integer
        Dim digit As Integer
        Dim weight As Integer = 1

        s = UCase(s)
        total = 0
        For pos = s.Length To 1 Step -1
            CurChar = Mid(s, pos, 1)
            digit = 0
            For idx = 1 To 16
                If CurChar = Mid(HexChars, idx, 1) Then
                    digit = idx - 1
                End If
            Next
            total = total + digit * weight
            weight = weight * 16
        Next

        HexToInt = total
    End Function

    ''' <summary>
    ''' Adds two 32-bit values held as sign-extended Longs, modulo 2^32. The low 30 bits are summed
    ''' directly, and bits 30 and 31 are folded in by XOR with carry logic. Example:
    ''' AddLong(&amp;H40000000, &amp;H40000000) sums the low parts to 0 with both bit-30 flags set,
    ''' giving &amp;H80000000, i.e. -2147483648.
    ''' </summary>
    Private Function AddLong(ByVal lX As Long, ByVal lY As Long) As Long
        Dim l8Bit As Long, l7Bit As Long
        Dim lX4 As Long, lY4 As Long
        Dim lResult As Long

        ' &H80000000 is an Integer literal that sign-extends to Long, so l8Bit and l7Bit are
        ' either 0 or the whole upper mask. XOR with them flips bit 31 together with the upper 32
        ' bits, which keeps the result sign-extended.
        l8Bit = lX And &H80000000
        l7Bit = lY And &H80000000
        lX4 = lX And &H40000000
        lY4 = lY And &H40000000

        lResult = (lX And &H3FFFFFFF) + (lY And &H3FFFFFFF)
        ' Both operands have bit 30 set, so their sum carries into bit 31 and bit 31 toggles. The
        ' operands' own bit 31 values are then added by XOR, which drops any carry out of bit 31.
        If (lX4 And lY4) Then
            lResult = lResult Xor &H80000000 Xor l8Bit Xor l7Bit
        ElseIf (lX4 Or lY4) Then

            ' Exactly one operand has bit 30 set. If the low sum already reached bit 30, the two
            ' bit-30s carry: bit 30 clears and bit 31 toggles (&HC0000000). Otherwise bit 30 is
            ' simply set.
            If (lResult And &H40000000) Then
                lResult = lResult Xor &HC0000000 Xor l8Bit Xor l7Bit
            Else
                lResult = lResult Xor &H40000000 Xor l8Bit Xor l7Bit
            End If
        Else

            lResult = lResult Xor l8Bit Xor l7Bit
        End If

        AddLong = lResult

    End Function

    ''' <summary>
    ''' Subtracts modulo 2^32 using Doubles. Each operand's low 31 bits are taken, sign bits are
    ''' compensated per case, and the difference is folded back into a sign-extended 32-bit value.
    ''' Example: SubtractLong(0, 1) gives dResult -1, which the first branch below turns into
    ''' 2147483647 with bit 31 set, i.e. &amp;HFFFFFFFF = -1.
    ''' </summary>
    Private Function SubtractLong(ByVal lX As Long, ByVal lY As Long) As Long
        Dim l8Bit As Long, l7Bit As Long
        Dim lResult As Long
        Dim dX As Double, dY As Double
        Dim dResult As Double

        l8Bit = lX And &H80000000
        l7Bit = lY And &H80000000

        dX = lX And MAXINT_4
        dY = lY And MAXINT_4

        If l8Bit Then
            If l7Bit Then  'X=1,Y=1
                dResult = dX - dY
            Else 'X=1,Y=0
                ' lX has bit 31 set and lY not: adding Bit_32 restores lX's unsigned value before
                ' subtracting.
                dX = dX + Bit_32
                dResult = dX - dY
            End If
        Else
            If l7Bit Then 'X=0,Y=1
                ' A negative lY differs from its unsigned form by exactly 2^32, so subtracting the
                ' signed value directly gives the right result modulo 2^32.
                dY = lY
                dResult = dX - dY
            Else  'X=0,Y=0
                dResult = dX - dY
            End If
        End If

        ' Results below 0 or above 2^31-1 are shifted by 2^31 and given bit 31, so every outcome
        ' is re-encoded as a sign-extended 32-bit value.
        If dResult < 0 Then
            lResult = ((Bit_32 + dResult) Or &H80000000) And &HFFFFFFFF
        ElseIf dResult > MAXINT_4 Then
            lResult = ((dResult - Bit_32) Or &H80000000) And &HFFFFFFFF
        Else
            lResult = dResult And &HFFFFFFFF
        End If

        SubtractLong = lResult

    End Function

    ''' <summary>
    ''' Despite the name, this shifts left rather than rotating. Each step moves the low 30 bits up
    ''' one place and copies bit 30 into bit 31, and the old bit 31 is dropped. The cipher uses it
    ''' for its shift-by-4 terms. Example: 1 shifted by 4 gives 16; &amp;H40000000 shifted by 1
    ''' gives &amp;H80000000, which is negative.
    ''' </summary>
    Private Function LeftRotateLong(ByVal lValue As Long, ByVal lBits As Integer) As Long
        Dim lResult As Long

        Dim l8Bit As Long
        Dim i As Integer

        lResult = lValue
        ' A count of 0, or any multiple of 32, returns the value unchanged.
        lBits = lBits Mod 32

        If lBits = 0 Then
            LeftRotateLong = lResult
            Exit Function
        End If

        For i = 1 To lBits

            l8Bit = lResult And &H40000000
            lResult = (lResult And &H3FFFFFFF) * 2

            If l8Bit And &H40000000 Then
                lResult = lResult Or &H80000000
            End If
        Next i

        LeftRotateLong = lResult
    End Function

    ''' <summary>
    ''' Also a logical shift, not a rotate. Each step clears bit 31 and halves the value; if bit 31
    ''' was set, it reappears at bit 30, so zeros enter from the top. This gives the cipher's
    ''' shift-by-5 terms. Example: -1 (&amp;HFFFFFFFF) shifted by 5 gives &amp;H07FFFFFF.
    ''' </summary>
    Private Function RightRotateLong(ByVal lValue As Long, ByVal lBits As Integer) As Long

        Dim lResult As Long
        Dim lBit As Long
        Dim i As Integer

        lResult = lValue
        lBits = lBits Mod 32

        If lBits = 0 Then
            RightRotateLong = lResult
            Exit Function
        End If

        For i = 1 To lBits
            lBit = lResult And &H80000000
            lResult = (lResult And MAXINT_4) \ 2
            If lBit Then
                lResult = lResult Or &H40000000
            End If
        Next i

        RightRotateLong = lResult
    End Function

    ''' <summary>
    ''' Rotates a byte left through CF. CF's low bit enters at bit 0, and the old bit 7 becomes the
    ''' new CF as 0 or 1. Example: OPR &amp;H81 with CF 1 gives &amp;H03 and leaves CF at 1.
    ''' </summary>
    Private Function RCL(ByVal OPR As Byte) As Byte
        Dim tempCF As Byte
        Dim tempOut As Byte
        Dim tempOPR As Byte

        tempOPR = OPR

        tempCF = CF And 1
        tempOut = (tempOPR And &H80) \ &H80

        OPR = (tempOPR And &H7F) * 2 Or tempCF

        tempCF = tempOut
        CF = tempOut

        RCL = OPR
    End Function

    ''' <summary>
    ''' Rotates a byte right through CF. CF's bit 7 enters at the top, and the old bit 0 becomes the
    ''' new CF as 0 or &amp;H80. The two helpers keep CF in different bit positions, so they are not
    ''' mixed within one operation.
    ''' </summary>
    Private Function RCR(ByVal OPR As Byte) As Byte
        Dim tempCF As Byte
        Dim tempOut As Byte
        Dim tempOPR As Byte

        tempOPR = OPR

        tempCF = CF And &H80
        tempOut = (tempOPR And &H1) * &H80

        OPR = tempOPR \ 2 Or tempCF

        tempCF = tempOut
        CF = tempOut

        RCR = OPR
    End Function

#Region "位操作函数"
    ''' <summary>
    ''' Rotates a 32-bit value left by movebit bits, one bit per outer pass, working on its four
    ''' little-endian bytes; bits leaving the top re-enter at the bottom. Example: &amp;H80000001 by
    ''' 1 gives &amp;H00000003. ByteToLongEx and HexStringToLongArray only pass byte values with
    ''' counts 0, 8, 16 or 24, where rotating and shifting agree.
    ''' </summary>
    Public Function yt_movebitleft(ByVal OPR As Integer, ByVal movebit As Integer) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim tempOPR As Integer
        Dim P(3) As Byte

        tempOPR = OPR

        CopyByteArray_3(P, tempOPR, 4)

        For j = 1 To movebit
            CF = 0
            ' The result is discarded. The call only loads CF with bit 31 of the value, so the
            ' byte-0 step below wraps that bit into bit 0.
            RCL(P(3))

            For i = 0 To 3
                P(i) = RCL(P(i))
            Next
        Next j

        CopyByteArray_2(tempOPR, P, 4)
        yt_movebitleft = tempOPR

    End Function

    ''' <summary>
    ''' Rotates a 32-bit value right by movebit bits, mirroring yt_movebitleft; bit 0 re-enters at
    ''' bit 31. LongToByte uses counts 0, 8, 16 and 24 and masks the low byte, which extracts byte i
    ''' of the value.
    ''' </summary>
    Public Function yt_movebitright(ByVal OPR As Integer, ByVal movebit As Integer) As Integer
        Dim i As Integer
        Dim j As Integer
        Dim tempOPR As Integer
        Dim P(3) As Byte

        tempOPR = OPR

        CopyByteArray_3(P, tempOPR, 4)

        For j = 1 To movebit
            CF = 0
            ' Primes CF with bit 0 of the value, so the pass from byte 3 down to byte 0 carries it
            ' into bit 31.
            RCR(P(0))

            For i = 3 To 0 Step -1
                P(i) = RCR(P(i))
            Next
        Next j

        CopyByteArray_2(tempOPR, P, 4)
        yt_movebitright = tempOPR
    End Function
#End Region

    ''' <summary>
    ''' Encrypts one 64-bit block, held as two 32-bit words v(0) and v(1), with a 128-bit key
    ''' k(0..3) over 32 rounds. Each round adds DELTA to sum, then updates y from z and z from the
    ''' new y using ((w&lt;&lt;4)+key) Xor (w+sum) Xor ((w&gt;&gt;5)+key), all modulo 2^32. The
    ''' result is written back into v.
    ''' </summary>
    Private Sub sub_Encode(ByVal v As Long(), ByVal k As Long())

        Dim y As Long
        Dim z As Long
        Dim a As Long
        Dim b As Long
        Dim c As Long
        Dim d As Long
        Dim sum As Long

        Dim x1 As Long
        Dim x2 As Long
        Dim x3 As Long
        Dim x As Long
        Dim i As Integer

        y = v(0)
        z = v(1)

        a = k(0)
        b = k(1)
        c = k(2)
        d = k(3)

        ' sum starts at 0, the default of a local Long, and grows by DELTA each round. sub_Decode
        ' relies on exactly 32 rounds when it precomputes the final sum.
        For i = 1 To 32
            sum = AddLong(sum, DELTA)

            x1 = LeftRotateLong(z, 4)
            x1 = AddLong(x1, a)

            x2 = AddLong(z, sum)

            x3 = RightRotateLong(z, 5)
            x3 = AddLong(x3, b)

            x = x1 Xor x2
            x = x Xor x3

            y = AddLong(y, x)

            x1 = LeftRotateLong(y, 4)
            x1 = AddLong(x1, c)

            x2 = AddLong(y, sum)

            x3 = RightRotateLong(y, 5)
            x3 = AddLong(x3, d)

            x = x1 Xor x2 Xor x3

            z = AddLong(z, x)
        Next
        v(0) = y
        v(1) = z
    End Sub

    ''' <summary>
    ''' Inverse of sub_Encode: runs the 32 rounds backwards. It undoes the z update before the y
    ''' update, subtracts with SubtractLong, then steps sum back by DELTA. Decoding recovers the
    ''' block only with the same key and round count.
    ''' </summary>
    Private Sub sub_Decode(ByVal v As Long(), ByVal k As Long())
        Dim y As Long
        Dim z As Long
        Dim a As Long
        Dim b As Long
        Dim c As Long
        Dim d As Long
        Dim sum As Long

        Dim x1 As Long
        Dim x2 As Long
        Dim x3 As Long
        Dim x As Long
        Dim i As Integer
        Dim n As Integer = 32

        y = v(0)
        z = v(1)
        a = k(0)
        b = k(1)
        c = k(2)
        d = k(3)

        ' Starts from the sum that sub_Encode reaches after 32 rounds: shifting DELTA left by 5 is
        ' 32 * DELTA modulo 2^32.
        sum = LeftRotateLong(DELTA, 5)
        For i = 1 To n
            x1 = LeftRotateLong(y, 4)
            x1 = AddLong(x1, c)

            x2 = AddLong(y, sum)

            x3 = RightRotateLong(y, 5)
            x3 = AddLong(x3, d)

            x = x1 Xor x2 Xor x3

            z = SubtractLong(z, x)

            x1 = LeftRotateLong(z, 4)
            x1 = AddLong(x1, a)

            x2 = AddLong(z, sum)

            x3 = RightRotateLong(z, 5)
            x3 = AddLong(x3, b)

            x = x1 Xor x2 Xor x3

            y = SubtractLong(y, x)
            sum = SubtractLong(sum, DELTA)
        Next

        v(0) = y
        v(1) = z

    End Sub

    ''' <summary>
    ''' Packs 8 bytes starting at b(b_pos) into two little-endian 32-bit words at v(v_pos) and
    ''' v(v_pos+1). Example: bytes 01 02 03 04 give &amp;H04030201. The words are sign-extended
    ''' Integers, the form AddLong works on.
    ''' </summary>
    Private Sub ByteToLongEx(ByVal v() As Long, ByVal v_pos As Integer, ByVal b() As Byte, ByVal b_pos As Integer)
        Dim i As Integer
        v(0 + v_pos) = 0
        v(1 + v_pos) = 0
        For i = 0 To 3
            v(0 + v_pos) = yt_movebitleft(b(i + b_pos), i * 8) Or v(0 + v_pos)
            v(1 + v_pos) = yt_movebitleft(b((i + 4) + b_pos), i * 8) Or v(1 + v_pos)
        Next

    End Sub

    Private Sub ByteToLong(ByVal v As Long(), ByVal b As Byte())

        ByteToLongEx(v, 0, b, 0)
    End Sub

    ''' <summary>
    ''' Reverse of ByteToLong: writes v(0) to b(0..3) and v(1) to b(4..7), least significant byte
    ''' first, so the two round-trip.
    ''' </summary>
    Private Sub LongToByte(ByVal v As Long(), ByVal b() As Byte)
        Dim i As Integer

        For i = 0 To 3
            b(i) = yt_movebitright(v(0), i * 8) And &HFF
            b(i + 4) = yt_movebitright(v(1), i * 8) And &HFF
        Next
    End Sub

    ''' <summary>
    ''' Turns a hex key into four little-endian 32-bit words. Each pair of digits is one byte; bytes
    ''' 0-3 form k(0), bytes 4-7 form k(1), and so on. A 32-digit key fills all 16 bytes, and a
    ''' shorter key leaves the missing bytes at 0. KeyArray's 17 slots bound how long Key can be.
    ''' </summary>
    Private Sub HexStringToLongArray(ByVal Key As String, ByVal k As Long())
        Dim i As Integer
        Dim tmp_char As String
        Dim KeyLen As Integer
        Dim KeyArray(16) As Long
        Dim j As Integer

        KeyLen = Len(Key)

        j = 0
        For i = 1 To KeyLen Step 2
            tmp_char = Mid$(Key, i, 2)
            KeyArray(j) = HexToInt(tmp_char)
            j = j + 1
        Next

        For i = 0 To 3
            k(i) = 0
        Next

        For i = 0 To 3
            k(0) = (yt_movebitleft(KeyArray(i), (i * 8))) Or k(0)
            k(1) = (yt_movebitleft(KeyArray(i + 4), (i * 8))) Or k(1)
            k(2) = (yt_movebitleft(KeyArray(i + 4 + 4), (i * 8))) Or k(2)
            k(3) = (yt_movebitleft(KeyArray(i + 4 + 4 + 4), (i * 8))) Or k(3)
        Next
    End Sub

    ''' <summary>
    ''' Encrypts the first 8 bytes of b into outb using a 32-hex-digit key; both arrays need at
    ''' least 8 elements. outb may be b itself, because the block is read in full before it is
    ''' written. Only indexes 0-1 of v and 0-3 of k are used.
    ''' </summary>
    Public Sub Encode(ByVal b() As Byte, ByVal outb() As Byte, ByVal Key As String)
        Dim v(2) As Long
        Dim k(4) As Long

        HexStringToLongArray(Key, k)

        ByteToLong(v, b)
        sub_Encode(v, k)
        LongToByte(v, outb)
    End Sub

    ''' <summary>
    ''' Decrypts 8 bytes with the same key format as Encode, so Decode(Encode(x)) returns x for the
    ''' same key.
    ''' </summary>
    Public Sub Decode(ByVal b() As Byte, ByVal outb() As Byte, ByVal Key As String)
        Dim v(2) As Long
        Dim k(4) As Long

        HexStringToLongArray(Key, k)

        ByteToLong(v, b)
        sub_Decode(v, k)
        LongToByte(v, outb)

    End Sub

#End Region

#Region "软加密"
    ''' <summary>
    ''' Encrypts a string with the software cipher and returns uppercase hex. The ANSI bytes plus
    ''' terminator are padded to at least 8 bytes, each whole 8-byte block is encrypted, and every
    ''' buffer byte is printed as two digits. Example: "hello" is 5 bytes plus terminator, padded to
    ''' 8, giving one block and 16 hex digits.
    ''' </summary>
    Public Function StrEnc(ByVal InString As String, ByVal Key As String) As String
        Dim bytebuf(8) As Byte
        Dim encbuf(8) As Byte
        Dim StrLen As Integer
        Dim outBufLen As Integer
        Dim InBuf As Byte()
        Dim OutBuf As Byte()
        Dim i, j As Integer
        Dim tmpstr As String

        ' lstrlenA counts the ANSI form of the string, which can differ from .NET's Length for
        ' non-ASCII text; the +1 adds the terminator.
        StrLen = lstrlenA(InString) + 1

        If StrLen < 8 Then
            outBufLen = 8
        Else
            outBufLen = StrLen
        End If

        ' ReDim gives outBufLen + 1 elements; the extra last byte is never printed.
        ReDim InBuf(outBufLen)
        ReDim OutBuf(outBufLen)
        CopyStringToByte(InBuf, InString, StrLen)
        InBuf.CopyTo(OutBuf, 0)
        ' Steps over whole blocks only, so the last start index is outBufLen - 8. Example: with 11
        ' bytes, bytes 0-7 are encrypted and bytes 8-10 keep the plain values copied from InBuf.
        For i = 0 To outBufLen - 8 Step 8
            For j = 0 To 7
                bytebuf(j) = InBuf(j + i)
            Next
            Encode(bytebuf, encbuf, Key)
            For j = 0 To 7
                OutBuf(j + i) = encbuf(j)
            Next
        Next
        tmpstr = ""
        For i = 0 To outBufLen - 1
            tmpstr = tmpstr + OutBuf(i).ToString("X2")
        Next
        StrEnc = tmpstr
    End Function

    ''' <summary>
    ''' Reverses StrEnc. It parses the hex back into bytes, decrypts each whole 8-byte block, and
    ''' reads the result as an ANSI string up to its first zero byte, which is the terminator StrEnc
    ''' encrypted along with the text.
    ''' </summary>
    Public Function StrDec(ByVal InString As String, ByVal Key As String) As String
        Dim bytebuf(8) As Byte
        Dim decbuf(8) As Byte
        Dim StrLen As Integer
        Dim outBufLen As Integer
        Dim chartmp As String
        Dim InBuf As Byte()
        Dim OutBuf As Byte()
        Dim i As Integer
        Dim j As Integer

        StrLen = InString.Length


        If StrLen < 16 Then
            outBufLen = 16
        End If
        ' The byte count is half the number of hex digits.
        outBufLen = StrLen / 2

        ReDim InBuf(outBufLen)
        ReDim OutBuf(outBufLen)

        j = 0
        ' Reads two hex digits per byte. A trailing odd digit makes Substring throw, so the input
        ' must consist of whole byte pairs, as StrEnc produces.
        For i = 1 To StrLen Step 2
            chartmp = InString.Substring(i - 1, 2)
            InBuf(j) = HexToInt(chartmp)
            j = j + 1
        Next
        InBuf.CopyTo(OutBuf, 0)
        For i = 0 To outBufLen - 8 Step 8
            For j = 0 To 7
                bytebuf(j) = InBuf(j + i)
            Next
            Decode(bytebuf, decbuf, Key)
            For j = 0 To 7
                OutBuf(j + i) = decbuf(j)
            Next
        Next
        ' The builder's capacity bounds the ANSI buffer handed to RtlMoveMemory, and the returned
        ' string stops at the first zero byte.
        Dim returnvalue As New System.Text.StringBuilder("", outBufLen)
        CopyByteToString(returnvalue, OutBuf, outBufLen)
        StrDec = returnvalue.ToString
    End Function

    ''' <summary>
    ''' Allocates b with one element more than half the hex length (ReDim takes an upper bound) and
    ''' fills it from index 0. Because b is ByRef, the caller's array is replaced and any size it
    ''' had before is discarded.
    ''' </summary>
    Private Function HexStringToByteArray(ByVal InString As String, ByRef b As Byte()) As Integer
        Dim StrLen As Integer
        Dim OutBufLen As Integer


        StrLen = Len(InString)
        If StrLen < 16 Then
            OutBufLen = 16
        End If
        OutBufLen = StrLen / 2

        ReDim b(OutBufLen)

        OutBufLen = HexStringToByteArrayEx(InString, b, 0)
        Return OutBufLen

    End Function


    ''' <summary>
    ''' Writes one byte per two hex digits into b starting at pos; HexToInt turns invalid digits
    ''' into 0. b must already be large enough. NT_OpenKey uses pos to place the bytes directly into
    ''' a report buffer.
    ''' </summary>
    Private Function HexStringToByteArrayEx(ByVal InString As String, ByRef b As Byte(), ByVal pos As Integer) As Long
        Dim StrLen As Integer
        Dim i As Integer
        Dim tmpstring As String
        Dim OutBufLen As Integer
        StrLen = Len(InString)

        i = 0
        For OutBufLen = 1 To StrLen Step 2
            tmpstring = Mid$(InString, OutBufLen, 2)
            b(i + pos) = HexToInt(tmpstring)
            i = i + 1
        Next

    End Function
#End Region

#Region "底层HID通信"

    ''' <summary>
    ''' Reads one feature report with report ID 1 in byte 0 and copies its first out_len bytes to
    ''' array_out from index 0, so callers see the report's byte 0 at index 0. The transfer length
    ''' is the device's FeatureReportByteLength, not out_len, and it must fit the 513-byte tmpbuf.
    ''' Returns False when the preparsed data or capabilities can't be read.
    ''' </summary>
    Private Function GetFeature(ByVal hDevice As Integer, ByRef array_out As Byte(), ByVal out_len As Short) As Boolean
        Dim i As Short
        Dim set_feature_ok As Boolean
        Dim get_feature_ok As Boolean
        Dim result As Boolean
        Dim tmpbuf(512) As Byte
        Dim PreparsedData As System.IntPtr
        Dim Capabilities As HIDP_CAPS

        ' HID.dll allocates the preparsed data; once this succeeds it must be freed with
        ' HidD_FreePreparsedData on every path.
        If HidD_GetPreparsedData(CType(hDevice, System.IntPtr), PreparsedData) = 0 Then
            Exit Function
        End If
        If HidP_GetCaps(PreparsedData, Capabilities) = 0 Then
            HidD_FreePreparsedData(PreparsedData)
            Exit Function
        End If

        set_feature_ok = True

        tmpbuf(0) = &H1
        get_feature_ok = HidD_GetFeature(CType(hDevice, System.IntPtr), tmpbuf, Capabilities.FeatureReportByteLength)
        If get_feature_ok Then
            ' array_out must hold at least out_len bytes; nothing is copied when the read fails.
            For i = 0 To out_len - 1
                array_out(i) = tmpbuf(i)
            Next
        End If
        result = set_feature_ok And get_feature_ok

        HidD_FreePreparsedData(PreparsedData)
        GetFeature = result
    End Function

    ''' <summary>
    ''' Sends one feature report with report ID 2 in byte 0. Callers build the payload with the
    ''' command byte at index 1, and array_in(1) through array_in(in_len) are copied to the same
    ''' positions, so array_in(0) is ignored. The full FeatureReportByteLength is sent, with unused
    ''' bytes zero.
    ''' </summary>
    Private Function SetFeature(ByVal hDevice As Integer, ByRef array_in As Byte(), ByVal in_len As Short) As Boolean
        Dim i As Short
        Dim set_feature_ok, result As Boolean
        Dim tmpbuf(512) As Byte
        Dim PreparsedData As System.IntPtr
        Dim Capabilities As HIDP_CAPS

        If HidD_GetPreparsedData(CType(hDevice, System.IntPtr), PreparsedData) = 0 Then
            Exit Function
        End If
        If HidP_GetCaps(PreparsedData, Capabilities) = 0 Then
            HidD_FreePreparsedData(PreparsedData)
            Exit Function
        End If

        set_feature_ok = True

        tmpbuf(0) = &H2
        For i = 0 To in_len - 1
            tmpbuf(i + 1) = array_in(i + 1)
        Next

        set_feature_ok = HidD_SetFeature(CType(hDevice, System.IntPtr), tmpbuf, Capabilities.FeatureReportByteLength)
        result = set_feature_ok
        HidD_FreePreparsedData(PreparsedData)
        SetFeature = result

    End Function

    Private Function isfindmydevice(ByVal pos As Short, ByRef count As Short, ByRef OutPath As System.Text.StringBuilder) As Boolean
        isfindmydevice = Sub_isfindmydevice(pos, count, OutPath)
    End Function

    ''' <summary>
    ''' Walks every present HID interface, opens each path and counts the ones whose VID/PID match.
    ''' When the number of earlier matches equals pos, it returns True with OutPath set. count
    ''' starts at 0 and ends as the number of matches skipped. Returns False when the list runs out
    ''' or a detail query fails. Each path that exits destroys the device info list, and each opened
    ''' handle is closed.
    ''' </summary>
    Private Function Sub_isfindmydevice(ByVal pos As Short, ByRef count As Short, ByRef OutPath As System.Text.StringBuilder) As Boolean
        Dim mydata As SP_INTERFACE_DEVICE_DATA = New SP_INTERFACE_DEVICE_DATA
        Dim i As Integer
        Dim retval As System.IntPtr
        Dim ret As Boolean
        Dim DevInterfaceDetailData As SP_DEVICE_INTERFACE_DETAIL_DATA = New SP_DEVICE_INTERFACE_DETAIL_DATA
        Dim reqSize As Integer
        Dim mydevice As System.IntPtr

        Dim HidGuid As GUID = New GUID
        Dim i_Myfound As Integer

        Dim MyAttri As HIDD_ATTRIBUTES = New HIDD_ATTRIBUTES


        ' The HID interface class GUID selects which interfaces SetupDiGetClassDevsA lists.
        i_Myfound = HidD_GetHidGuid(HidGuid)
        count = 0
        ' 16 Or 2 is DIGCF_DEVICEINTERFACE Or DIGCF_PRESENT: list interfaces, and only for devices
        ' currently attached.
        retval = SetupDiGetClassDevsA(HidGuid, 0, 0, 16 Or 2)
        If (retval <> New IntPtr(-1)) Then
            mydata.cbSize = Marshal.SizeOf(mydata)

            i = 0

            While SetupDiEnumDeviceInterfaces(retval, 0, HidGuid, i, mydata)
                If GetLastError() = ERROR_NO_MORE_ITEMS Then
                    Exit While
                End If

                ' The ANSI detail structure's cbSize must be the native header size for the
                ' process bitness: 5 in a 32-bit process and 8 in a 64-bit one. Any other value
                ' makes the detail call fail.
                If System.IntPtr.Size = 4 Then
                    DevInterfaceDetailData.cbSize = 5
                Else
                    DevInterfaceDetailData.cbSize = 8
                End If

                ' A failure here ends the whole search with False rather than skipping that
                ' interface.
                ret = SetupDiGetDeviceInterfaceDetailA(retval, mydata, DevInterfaceDetailData, 300, reqSize, 0)
                If Not ret Then
                    SetupDiDestroyDeviceInfoList(retval)
                    Return False
                End If

                ' The char array is NUL-padded; CreateFile's ANSI path is read by the OS only up
                ' to the first zero.
                OutPath = New System.Text.StringBuilder(New String(DevInterfaceDetailData.DevicePath), 260)

                ' Opened read/write with shared access, only to read the attributes; the handle is
                ' closed before moving on or returning.
                mydevice = CreateFile(OutPath.ToString(), CType(GENERIC_READ Or GENERIC_WRITE, Integer), FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, 0, 0)

                If mydevice <> New IntPtr(-1) Then

                    If HidD_GetAttributes(CType(mydevice, Integer), MyAttri) Then

                        If (MyAttri.ProductID = PID And MyAttri.VendorID = VID) Or (MyAttri.ProductID = PID_NEW And MyAttri.VendorID = VID_NEW) Or (MyAttri.ProductID = PID_NEW_2 And MyAttri.VendorID = VID_NEW_2) Then
                            ' pos selects the n-th matching device in enumeration order; HID
                            ' devices that don't match do not advance count.
                            If pos = count Then
                                SetupDiDestroyDeviceInfoList(retval)
                                CloseHandle(mydevice)
                                Return True
                            Else
                                count = count + 1
                            End If
                        End If
                    End If
                    CloseHandle(mydevice)
                End If
                i += 1
            End While
            SetupDiDestroyDeviceInfoList(retval)
        End If

    End Function

    ''' <summary>
    ''' Returns the path of the start-th matching device, or -92 when fewer than start + 1 devices
    ''' match.
    ''' </summary>
    Private Function NT_FindPort(ByVal start As Short, ByRef OutPath As String) As Integer
        Dim result As Boolean, mycount As Short
        Dim tmpstr As New System.Text.StringBuilder("", 260)

        result = isfindmydevice(start, mycount, tmpstr)
        If (result = False) Then
            Return -92
        End If

        OutPath = tmpstr.ToString()
        Return 0
    End Function

    ''' <summary>
    ''' Finds a device by challenge. Starting at index start, it writes in_data to each matching
    ''' device with WriteDword, reads a dword back, and returns the first device whose answer equals
    ''' verf_data. -92 means the matching devices ran out, or index 256 was passed, without a match.
    ''' </summary>
    Private Function NT_FindPort_2(ByVal start As Short, ByVal in_data As Integer, ByVal verf_data As Integer, ByRef OutPath As String) As Integer
        Dim result As Boolean, mycount As Short
        Dim tmpstr As New System.Text.StringBuilder("", 260)
        Dim read_out_data As Integer
        Dim i As Short

        i = start

        While i <= 256
            result = isfindmydevice(i, mycount, tmpstr)
            If (result = False) Then
                Return -92
            End If
            ' A device that fails the write or read is skipped rather than ending the search.
            If WriteDword(in_data, tmpstr.ToString()) = 0 Then
                If ReadDword(read_out_data, tmpstr.ToString()) = 0 Then
                    If read_out_data = verf_data Then
                        OutPath = tmpstr.ToString()
                        Return 0
                    End If
                End If
            End If
            i = i + 1
        End While

        Return -92
    End Function
#End Region

#Region "NT串口操作相关"

    ''' <summary>
    ''' Opens a device handle and stores it in hUsbDevice, narrowed to Integer. An empty Path opens
    ''' the first matching device found by enumeration; otherwise Path is opened as given. Returns 0
    ''' on success and -92 on failure. The caller owns the handle and must CloseHandle it on every
    ''' path.
    ''' </summary>
    Private Function OpenMydivece(ByRef hUsbDevice As Integer, ByVal Path As String) As Integer
        Dim UserCount As Short
        Dim ret As Integer
        Dim OutPath As System.Text.StringBuilder

        If Len(Path) < 1 Then
            OutPath = New System.Text.StringBuilder("", 260)

            ret = isfindmydevice(0, UserCount, OutPath)
            If Not ret Then
                Return -92
            End If

            ' An invalid handle narrowed to Integer still compares equal to -1 in the check below.
            hUsbDevice = CType(CreateFile(OutPath.ToString(), CType(GENERIC_READ Or GENERIC_WRITE, Integer), FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0), Integer)
            If hUsbDevice = INVALID_HANDLE_VALUE Then
                Return -92
            End If
        Else
            hUsbDevice = CType(CreateFile(Path, CType(GENERIC_READ Or GENERIC_WRITE, Integer), FILE_SHARE_READ Or FILE_SHARE_WRITE, 0, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0), Integer)
            If hUsbDevice = -1 Then
                Return -92
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Reads four bytes with a bare GetFeature of 5 bytes and returns its first four in order. -92
    ''' means the device couldn't be opened; -93 means the read failed.
    ''' </summary>
    Private Function NT_Read(ByRef ele1 As Byte, ByRef ele2 As Byte, ByRef ele3 As Byte, ByRef ele4 As Byte, ByVal Path As String) As Integer
        Dim in_buf(25) As Byte
        Dim ret As Boolean
        Dim hUsbDevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(hUsbDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        ' No request report is sent before this read.
        ret = GetFeature(hUsbDevice, in_buf, 5)
        If (ret = False) Then
            CloseHandle(hUsbDevice)
            Return -93
        End If

        CloseHandle(hUsbDevice)
        ele1 = in_buf(0)
        ele2 = in_buf(1)
        ele3 = in_buf(2)
        ele4 = in_buf(3)

        Return 0
    End Function

    ''' <summary>
    ''' Sends four bytes with command 3. No reply is read, so success only means the report was
    ''' accepted.
    ''' </summary>
    Private Function NT_Write(ByVal ele1 As Byte, ByVal ele2 As Byte, ByVal ele3 As Byte, ByVal ele4 As Byte, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim ret As Boolean
        Dim hUsbDevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(hUsbDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        ' Command at index 1 and the four bytes at 2-5; an in_len of 5 copies indexes 1-5 into the
        ' report.
        out_buf(1) = &H3
        out_buf(2) = ele1
        out_buf(3) = ele2
        out_buf(4) = ele3
        out_buf(5) = ele4

        ret = SetFeature(hUsbDevice, out_buf, 5)
        If (ret = False) Then
            CloseHandle(hUsbDevice)
            Return -93
        End If

        CloseHandle(hUsbDevice)
        Return 0
    End Function


    ''' <summary>
    ''' Same layout as NT_Write but with command 4; sWrite_2 and sWrite_2Ex go through this path.
    ''' </summary>
    Private Function NT_Write_2(ByVal ele1 As Byte, ByVal ele2 As Byte, ByVal ele3 As Byte, ByVal ele4 As Byte, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim ret As Boolean
        Dim hUsbDevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(hUsbDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H4
        out_buf(2) = ele1
        out_buf(3) = ele2
        out_buf(4) = ele3
        out_buf(5) = ele4

        ret = SetFeature(hUsbDevice, out_buf, 5)
        If (ret = False) Then
            CloseHandle(hUsbDevice)
            Return -93
        End If

        CloseHandle(hUsbDevice)
        Return 0
    End Function

    ''' <summary>
    ''' Sends command 1, then reads one byte and returns it as the version.
    ''' </summary>
    Private Function GetIDVersion(ByRef Version As Short, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H1
        If Not (SetFeature(mydevice, out_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        Version = in_buf(0)
        Return 0
    End Function
    ''' <summary>
    ''' Sends command 2 and reads 8 bytes, which form two 32-bit IDs in big-endian order. in_buf is
    ''' an Integer array so the shifts below can't overflow a Byte. Example: reply bytes 12 34 56 78
    ''' give ID_1 = &amp;H12345678.
    ''' </summary>
    Private Function NT_GetID(ByRef ID_1 As Int32, ByRef ID_2 As Int32, ByVal Path As String) As Integer
        Dim in_buf(8) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf2(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        out_buf(1) = &H2
        If Not SetFeature(mydevice, out_buf, 1) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf2, 8) Then
            CloseHandle(mydevice)
            Return -93
        End If


        CloseHandle(mydevice)


        in_buf(0) = in_buf2(0) : in_buf(1) = in_buf2(1) : in_buf(2) = in_buf2(2) : in_buf(3) = in_buf2(3)
        in_buf(4) = in_buf2(4) : in_buf(5) = in_buf2(5) : in_buf(6) = in_buf2(6) : in_buf(7) = in_buf2(7)

        ID_1 = (in_buf(3) Or in_buf(2) << 8 Or in_buf(1) << 16 Or in_buf(0) << 24)
        ID_2 = (in_buf(7) Or in_buf(6) << 8 Or in_buf(5) << 16 Or in_buf(4) << 24)
        Return 0
    End Function

    ''' <summary>
    ''' Reads nlen bytes from address into OutData(pos...) using an 8-byte password. The request is
    ''' command &amp;H12, the address high and low bytes, the length, then the password at indexes
    ''' 5-12. Reply byte 0 is a status (nonzero gives -83), and the data follow from index 1. Codes:
    ''' -81 bad address, -87 nlen over 255, -88 range past 495, -92 open, -93 send, -94 receive.
    ''' </summary>
    Private Function Y_Read(ByRef OutData As Byte(), ByVal address As Short, ByVal nlen As Short, ByRef password As Byte(), ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim address_h As Short
        Dim address_l As Short
        Dim ret As Boolean
        Dim in_buf(512) As Byte
        Dim out_buf(512) As Byte
        Dim hUsbDevice As Integer
        Dim ret_t As Integer

        If address > MAX_LEN Or address < 0 Then
            Return -81
        End If

        If nlen > MAX_BUF_SIZE Then
            Return -87
        End If

        If (nlen + address) > MAX_LEN Then
            Return -88
        End If

        ' The high part is sent doubled. Example: address 300 gives address_h (300 >> 8) * 2 = 2
        ' and address_l 44.
        address_h = (address >> 8) * 2
        address_l = address And &HFF

        ret_t = OpenMydivece(hUsbDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = &H12

        in_buf(2) = CType(address_h, Byte)
        in_buf(3) = CType(address_l, Byte)
        in_buf(4) = CType(nlen, Byte)

        For i = 0 To 7
            in_buf(i + 5) = password(i)
        Next

        ret = SetFeature(hUsbDevice, in_buf, 13)
        If Not ret Then
            CloseHandle(hUsbDevice)
            Return -93
        End If

        ' nlen + 1 bytes: the status byte plus the data.
        ret = GetFeature(hUsbDevice, out_buf, nlen + 1)
        If Not ret Then
            CloseHandle(hUsbDevice)
            Return -94
        End If

        CloseHandle(hUsbDevice)
        If out_buf(0) Then
            Return -83
        End If
        For i = 0 To nlen - 1
            OutData(i + pos) = out_buf(i + 1)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Writes nlen bytes from indata(pos...) to address using an 8-byte password. The request is
    ''' command &amp;H13, the same address and length bytes as Y_Read, the password at 5-12, and
    ''' data from index 13. Byte 0 of the 2-byte reply is a status, and nonzero gives -82.
    ''' </summary>
    Private Function Y_Write(ByRef indata As Byte(), ByVal address As Short, ByVal nlen As Short, ByRef password As Byte(), ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim address_h As Short
        Dim address_l As Short
        Dim ret As Boolean

        Dim in_buf(512) As Byte
        Dim out_buf(512) As Byte
        Dim hUsbDevice As Integer
        Dim ret_t As Integer

        If nlen > MAX_BUF_SIZE Then
            Return -87
        End If


        ' The last byte may reach address 512, wider than the 495 read limit. SetReadPassword and
        ' SetWritePassword need this for their 8-byte writes at &H1F0 and &H1F8.
        If (address + nlen - 1) > 512 Or address < 0 Then
            Return -81
        End If

        address_h = (address >> 8) * 2
        address_l = address And &HFF

        ret_t = OpenMydivece(hUsbDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = &H13

        in_buf(2) = CType(address_h, Byte)
        in_buf(3) = CType(address_l, Byte)
        in_buf(4) = CType(nlen, Byte)

        For i = 0 To 7
            in_buf(i + 5) = password(i)
        Next

        For i = 0 To nlen - 1
            in_buf(i + 13) = indata(i + pos)
        Next

        ' 13 + nlen covers indexes 1 through 13 + nlen: the header, the password and all the data
        ' bytes.
        ret = SetFeature(hUsbDevice, in_buf, 13 + nlen)
        If Not ret Then
            CloseHandle(hUsbDevice)
            Return -93
        End If

        ret = GetFeature(hUsbDevice, out_buf, 2)
        If Not ret Then
            CloseHandle(hUsbDevice)
            Return -94
        End If

        CloseHandle(hUsbDevice)
        If out_buf(0) Then
            Return -82
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Runs one 8-byte block from InBuf(pos...) through device command 8 and writes the 8 result
    ''' bytes back to outbuf at the same pos. A ninth reply byte must be &amp;H55; otherwise -20 is
    ''' returned, after outbuf has already been overwritten.
    ''' </summary>
    Private Function NT_Cal(ByRef InBuf As Byte(), ByRef outbuf As Byte(), ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        out_buf(1) = &H8

        For i = 2 To 9
            out_buf(i) = InBuf(i - 2 + pos)
        Next

        If Not SetFeature(mydevice, out_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If


        CloseHandle(mydevice)
        For i = 0 To 7
            outbuf(i + pos) = in_buf(i)
        Next
        If (in_buf(8) <> &H55) Then
            Return -20
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Loads 8 key bytes from indata(pos...) with command 9; IsHi at index 2 tells the device which
    ''' half is being sent. Reply byte 0 is a status, and nonzero gives -82.
    ''' </summary>
    Private Function NT_SetCal_2(ByRef indata As Byte(), ByVal IsHi As Byte, ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim Out_buf(30) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        Out_buf(1) = &H9
        Out_buf(2) = IsHi
        For i = 0 To 7
            Out_buf(3 + i) = indata(i + pos)
        Next

        If Not SetFeature(mydevice, Out_buf, 11) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 2) Then
            CloseHandle(mydevice)
            Return -94
        End If


        CloseHandle(mydevice)

        If in_buf(0) Then
            Return -82
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Combines the four bytes from NT_Read in little-endian order. Example: 04 03 02 01 gives
    ''' &amp;H01020304. out_data is assigned even when NT_Read fails, and is then 0 because the
    ''' bytes keep their defaults.
    ''' </summary>
    Private Function ReadDword(ByRef out_data As Int32, ByVal Path As String) As Integer
        Dim ele1 As Byte, ele2 As Byte, ele3 As Byte, ele4 As Byte
        Dim result As Integer

        result = NT_Read(ele1, ele2, ele3, ele4, Path)

        out_data = (ele1) Or (CType(ele2, Integer) << 8) Or (CType(ele3, Integer) << 16) Or (CType(ele4, Integer) << 24)

        Return result
    End Function

    ''' <summary>
    ''' Splits in_data into little-endian bytes for NT_Write; masking before CType keeps each part
    ''' in Byte range. Example: &amp;H01020304 is sent as 04 03 02 01.
    ''' </summary>
    Private Function WriteDword(ByVal in_data As Int32, ByVal Path As String) As Integer
        Dim ele1 As Byte = CType(in_data And &HFF, Byte)
        Dim ele2 As Byte = CType((in_data >> 8) And &HFF, Byte)
        Dim ele3 As Byte = CType((in_data >> 16) And &HFF, Byte)
        Dim ele4 As Byte = CType((in_data >> 24) And &HFF, Byte)

        Return NT_Write(ele1, ele2, ele3, ele4, Path)
    End Function

    Private Function WriteDword_2(ByVal in_data As Int32, ByVal Path As String) As Integer
        Dim ele1 As Byte = CType(in_data And &HFF, Byte)
        Dim ele2 As Byte = CType((in_data >> 8) And &HFF, Byte)
        Dim ele3 As Byte = CType((in_data >> 16) And &HFF, Byte)
        Dim ele4 As Byte = CType((in_data >> 24) And &HFF, Byte)

        Return NT_Write_2(ele1, ele2, ele3, ele4, Path)
    End Function

    ''' <summary>
    ''' The public wrappers follow this pattern: open or create the named semaphore "ex_sim", wait
    ''' without timeout, run one device operation, then release and close. The semaphore is count 1
    ''' and not reentrant, so a public method must not be called while it is held. YWriteEx and
    ''' similar methods release it before falling back to public per-byte calls.
    ''' </summary>
    Public Function NT_GetIDVersion(ByRef Version As Short, ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = GetIDVersion(Version, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Serialized wrapper for NT_GetID, following the same lock pattern as NT_GetIDVersion.
    ''' </summary>
    Public Function GetID(ByRef ID_1 As Int32, ByRef ID_2 As Int32, ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_GetID(ID_1, ID_2, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Reads the device's 32-bit value via ReadDword under the lock; the parameter named in_data is
    ''' the output.
    ''' </summary>
    Public Function sRead(ByRef in_data As Integer, ByVal Path As String) As Integer
        Dim mysem As Integer
        Dim ReturnValue As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = ReadDword(in_data, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Writes a 32-bit value with command 3 under the lock.
    ''' </summary>
    Public Function sWrite(ByVal out_data As Integer, ByVal Path As String) As Integer
        Dim mysem As Integer
        Dim ReturnValue As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = WriteDword(out_data, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Writes nlen bytes from indata to address in chunks sized to the device report. It first
    ''' writes up to the next chunk boundary, then whole chunks, then a remainder. If a chunk fails,
    ''' it releases the lock and redoes the job byte by byte through sub_YWriteEx. Example with a
    ''' chunk of 8: address 5, nlen 20 writes 3 bytes at 5, 8 at 8, 8 at 16 and 1 at 24, taken from
    ''' indata offsets 0, 3, 11 and 19.
    ''' </summary>
    Public Function YWriteEx(ByRef indata As Byte(), ByVal address As Short, ByVal nlen As Short, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim i As Short, re As Integer
        Dim MaxBufLen As Integer
        Dim paddhex As Short
        Dim newpwd(8) As Byte
        Dim mysem As Integer
        Dim ExistData As Short


        If ((address + nlen) - 1) > MAX_LEN Or (address < 0) Then
            Return -81
        End If

        ' GetTrashBufLen returns the report length minus 5, and values under 100 fall back to 16.
        ' Subtracting 8 more makes the chunk the report length minus 13, which is exactly what
        ' fits after Y_Write's 13-byte header. The query's error code is checked only after this
        ' adjustment.
        re = GetTrashBufLen(Path, MaxBufLen)

        If MaxBufLen < 100 Then
            MaxBufLen = MAX_KEY_LEN
        End If
        MaxBufLen = MaxBufLen - 8
        If re <> 0 Then
            Return re
        End If

        myconvert(HKey, LKey, newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ' paddhex is the offset within the current chunk-sized block, and ExistData is how much
        ' fits before the next block boundary, capped at nlen.
        paddhex = address Mod MaxBufLen
        ExistData = MaxBufLen - paddhex

        If ExistData > nlen Then
            ExistData = nlen
        End If
        If ExistData > 0 Then
            ' ExistData never exceeds MaxBufLen, so this loop runs once only when address is
            ' already aligned. Afterwards i holds the number of whole chunks written, which the
            ' remainder step uses.
            For i = 0 To (ExistData \ MaxBufLen) - 1
                re = Y_Write(indata, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, MaxBufLen * i)
                If re <> 0 Then
                    ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                    CloseHandle(CType(mysem, IntPtr))
                    ' The lock is released first because sub_YWriteEx calls the public YWrite,
                    ' which takes the same count-1 semaphore and would otherwise wait forever.
                    Return sub_YWriteEx(indata, address, nlen, HKey, LKey, Path)
                End If
            Next
            If (ExistData - (MaxBufLen * i)) > 0 Then
                re = Y_Write(indata, address + (i * MaxBufLen), ExistData - (i * MaxBufLen), newpwd, Path, MaxBufLen * i)
                If re <> 0 Then
                    ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                    CloseHandle(CType(mysem, IntPtr))
                    Return sub_YWriteEx(indata, address, nlen, HKey, LKey, Path)
                End If
            End If
        End If

        ' Skip past the head; the rest goes in whole chunks from block boundaries, with source
        ' offsets shifted by ExistData.
        nlen = nlen - ExistData
        address = address + ExistData

        If nlen > 0 Then
            For i = 0 To (nlen \ MaxBufLen) - 1
                re = Y_Write(indata, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, ExistData + (MaxBufLen * i))
                If re <> 0 Then
                    ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                    CloseHandle(CType(mysem, IntPtr))
                    Return sub_YWriteEx(indata, address, nlen, HKey, LKey, Path)
                End If
            Next
            If (nlen - (MaxBufLen * i)) > 0 Then
                re = Y_Write(indata, address + (i * MaxBufLen), nlen - (i * MaxBufLen), newpwd, Path, ExistData + (MaxBufLen * i))
                If re <> 0 Then
                    ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                    CloseHandle(CType(mysem, IntPtr))
                    Return sub_YWriteEx(indata, address, nlen, HKey, LKey, Path)
                End If
            End If
        End If
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return re
    End Function

    ''' <summary>
    ''' Reads nlen bytes in chunks of MaxBufLen (report length minus 5, or 16 when that is under
    ''' 100) with no alignment step, then reads a remainder. On a chunk error it releases the lock
    ''' and redoes the read one byte at a time through sub_YReadEx. Example with a chunk of 16 and
    ''' nlen 40: reads 16 at address, 16 at address+16, then 8 at address+32.
    ''' </summary>
    Public Function YReadEx(ByRef OutData As Byte(), ByVal address As Short, ByVal nlen As Short, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer

        Dim i As Short, re As Integer
        Dim MaxBufLen As Integer
        Dim newpwd(8) As Byte
        Dim mysem As Integer

        If ((address + nlen) - 1) > MAX_LEN Or (address < 0) Then
            Return -81
        End If

        re = GetTrashBufLen(Path, MaxBufLen)

        If MaxBufLen < 100 Then
            MaxBufLen = MAX_KEY_LEN
        End If

        If re <> 0 Then
            Return re
        End If

        myconvert(HKey, LKey, newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        For i = 0 To (nlen \ MaxBufLen) - 1
            re = Y_Read(OutData, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, i * MaxBufLen)
            If re <> 0 Then
                ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                CloseHandle(CType(mysem, IntPtr))
                Return sub_YReadEx(OutData, address, nlen, HKey, LKey, Path)
            End If
        Next

        If (nlen - (MaxBufLen * i)) > 0 Then
            re = Y_Read(OutData, address + (i * MaxBufLen), nlen - (MaxBufLen * i), newpwd, Path, i * MaxBufLen)
            If re <> 0 Then
                ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                CloseHandle(CType(mysem, IntPtr))
                Return sub_YReadEx(OutData, address, nlen, HKey, LKey, Path)
            End If
        End If

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return re
    End Function

    ''' <summary>
    ''' Serialized wrapper for NT_FindPort_2's challenge-based search.
    ''' </summary>
    Public Function FindPort_2(ByVal start As Short, ByVal in_data As Integer, ByVal verf_data As Integer, ByRef OutPath As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_FindPort_2(start, in_data, verf_data, OutPath)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Serialized wrapper for NT_FindPort; start is the zero-based index among matching devices.
    ''' </summary>
    Public Function FindPort(ByVal start As Short, ByRef OutPath As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_FindPort(start, OutPath)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Serialized write of a 32-bit value with command 4.
    ''' </summary>
    Public Function sWrite_2(ByVal out_data As Integer, ByVal Path As String) As Integer
        Dim mysem As Integer
        Dim ReturnValue As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = WriteDword_2(out_data, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Left-pads a hex key with zeros to 8 digits, so "1234" becomes "00001234"; strings of 8 or
    ''' more characters come back unchanged.
    ''' </summary>
    Private Function AddZero(ByVal InKey As String) As String
        Dim i As Short

        For i = Len(InKey) To 7
            InKey = "0" + InKey
        Next

        AddZero = InKey
    End Function

    ''' <summary>
    ''' Converts the HKey/LKey pair into the 8-byte password sent at report indexes 5-12. HKey gives
    ''' bytes 0-3 and LKey bytes 4-7, most significant first. Example: HKey "1234" gives 00 00 12
    ''' 34. Only the first 8 digits of a longer key are used.
    ''' </summary>
    Private Sub myconvert(ByVal HKey As String, ByVal LKey As String, ByRef out_data As Byte())
        Dim i As Short
        Dim tmpstring1 As String
        Dim tmpstring2 As String
        tmpstring1 = AddZero(HKey)
        tmpstring2 = AddZero(LKey)
        For i = 0 To 3
            out_data(i) = HexToInt(Mid$(tmpstring1, 1 + (i * 2), 2))
        Next
        For i = 0 To 3
            out_data(i + 4) = HexToInt(Mid$(tmpstring2, 1 + (i * 2), 2))

        Next
    End Sub

    ''' <summary>
    ''' Reads one byte at address (0-495) under the lock, using the HKey/LKey password; -81 for an
    ''' address outside that range.
    ''' </summary>
    Public Function YRead(ByRef indata As Byte, ByVal address As Integer, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim mysem As Integer
        Dim tmpret As Integer

        If (address > MAX_LEN) Or (address < 0) Then
            Return -81
        End If
        myconvert(HKey, LKey, newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        tmpret = sub_YRead(indata, address, newpwd, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return tmpret
    End Function

    ''' <summary>
    ''' Single-byte read with command &amp;H10. Addresses above 255 select IdCode &amp;HA0 and are
    ''' sent minus 256; for example, 300 is sent as &amp;HA0 with offset 44. Reply byte 0 must be
    ''' &amp;H53 for success and the value is byte 1; anything else gives -83.
    ''' </summary>
    Private Function sub_YRead(ByRef OutData As Byte, ByVal address As Short, ByRef password As Byte(), ByVal Path As String) As Integer
        Dim i As Short
        Dim ret As Boolean
        Dim in_buf(25) As Byte
        Dim out_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim IdCode As Byte

        If (address > MAX_LEN) Or (address < 0) Then
            Return -81
        End If

        IdCode = &H80
        If (address > 255) Then
            IdCode = &HA0
            address = address - 256
        End If

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = &H10
        in_buf(2) = IdCode
        in_buf(3) = CType(address, Byte)
        ' The offset byte is sent at both index 3 and index 4.
        in_buf(4) = CType(address, Byte)

        For i = 0 To 7
            in_buf(i + 5) = password(i)
        Next

        ret = SetFeature(mydevice, in_buf, 13)
        If Not ret Then
            CloseHandle(mydevice)
            Return -93
        End If

        ret = GetFeature(mydevice, out_buf, 2)
        If Not ret Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If out_buf(0) <> &H53 Then
            Return -83
        Else
            OutData = out_buf(1)
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Writes one byte at address under the lock. This wrapper allows addresses 0-495, while
    ''' sub_YWrite itself accepts up to 511.
    ''' </summary>
    Public Function YWrite(ByVal indata As Byte, ByVal address As Integer, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim mysem As Integer
        Dim tmpret As Integer

        If (address > MAX_LEN) Or (address < 0) Then
            Return -81
        End If

        myconvert(HKey, LKey, newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        tmpret = sub_YWrite(indata, address, newpwd, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return tmpret
    End Function

    ''' <summary>
    ''' Single-byte write with command &amp;H11. IdCode is &amp;H40 for addresses 0-255 and &amp;H60
    ''' above, with the offset reduced by 256. Success is signalled by byte 1 of the reply equal to
    ''' 1, not byte 0 as in the block commands; anything else gives -82.
    ''' </summary>
    Private Function sub_YWrite(ByVal indata As Byte, ByVal address As Short, ByRef password As Byte(), ByVal Path As String) As Integer
        Dim i As Short
        Dim ret As Boolean
        Dim in_buf(25) As Byte
        Dim out_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim IdCode As Byte

        If (address > &H1FF) Or (address < 0) Then
            Return -81
        End If

        IdCode = &H40

        If (address > 255) Then
            IdCode = &H60
            address = address - 256
        End If

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = &H11
        in_buf(2) = IdCode
        in_buf(3) = CType(address And &HFF, Byte)
        in_buf(4) = indata
        For i = 0 To 7
            in_buf(5 + i) = password(i)
        Next

        ret = SetFeature(mydevice, in_buf, 13)
        If Not ret Then
            CloseHandle(mydevice)
            Return -93
        End If

        ret = GetFeature(mydevice, out_buf, 2)
        If Not ret Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If out_buf(1) <> &H1 Then
            Return -82
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Writes a new 8-byte key at address &amp;H1F0 with Y_Write, authenticated by the password
    ''' built from W_HKey/W_LKey. It goes through Y_Write directly because &amp;H1F0 + 7 = 503
    ''' exceeds the 495 limit of the public byte calls.
    ''' </summary>
    Public Function SetReadPassword(ByVal W_HKey As String, ByVal W_LKey As String, ByVal new_HKey As String, ByVal new_LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim write_newpwd(8) As Byte
        Dim mysem As Integer
        Dim tmpret As Integer

        myconvert(W_HKey, W_LKey, newpwd)
        myconvert(new_HKey, new_LKey, write_newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        tmpret = Y_Write(write_newpwd, &H1F0, 8, newpwd, Path, 0)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return tmpret
    End Function

    ''' <summary>
    ''' Same as SetReadPassword, but stores the key at &amp;H1F8, bytes 504-511, within Y_Write's
    ''' limit.
    ''' </summary>
    Public Function SetWritePassword(ByVal W_HKey As String, ByVal W_LKey As String, ByVal new_HKey As String, ByVal new_LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim write_newpwd(8) As Byte
        Dim mysem As Integer
        Dim tmpret As Integer

        myconvert(W_HKey, W_LKey, newpwd)
        myconvert(new_HKey, new_LKey, write_newpwd)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        tmpret = Y_Write(write_newpwd, &H1F8, 8, newpwd, Path, 0)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return tmpret
    End Function

    ''' <summary>
    ''' Writes the ANSI bytes of InString, without a terminator, starting at address. It uses the
    ''' same aligned chunking and byte-by-byte fallback as YWriteEx, and returns -47 when address
    ''' plus the ANSI length exceeds 495.
    ''' </summary>
    Public Function YWriteString(ByVal InString As String, ByVal address As Short, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim add_count As Short
        Dim i As Short, ret_t As Integer
        Dim MaxBufLen As Integer
        Dim paddhex As Short
        Dim mysem As Integer
        Dim ExistData As Short

        If (address < 0) Then
            Return -81
        End If

        ret_t = GetTrashBufLen(Path, MaxBufLen)
        If MaxBufLen < 100 Then
            MaxBufLen = MAX_KEY_LEN
        End If
        MaxBufLen = MaxBufLen - 8
        If ret_t <> 0 Then
            Return ret_t
        End If

        myconvert(HKey, LKey, newpwd)
        add_count = lstrlenA(InString)
        ' tmpbuf has add_count + 1 elements, but only add_count bytes are copied and written.
        Dim tmpbuf(add_count) As Byte
        CopyStringToByte(tmpbuf, InString, add_count)
        If (CShort(address + add_count)) > 495 Then
            Return -47
        Else
            mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
            WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

            paddhex = address Mod MaxBufLen
            ExistData = MaxBufLen - paddhex

            If ExistData > add_count Then
                ExistData = add_count
            End If

            If ExistData > 0 Then
                For i = 0 To (ExistData \ MaxBufLen) - 1
                    ret_t = Y_Write(tmpbuf, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, MaxBufLen * i)
                    If ret_t <> 0 Then
                        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                        CloseHandle(CType(mysem, IntPtr))
                        ' sub_YWrite_new redoes the whole string one byte at a time, after the
                        ' lock is released so its public YWrite calls can take it.
                        Return sub_YWrite_new(InString, address, HKey, LKey, Path)
                    End If
                Next
                If (ExistData - (MaxBufLen * i)) > 0 Then
                    ret_t = Y_Write(tmpbuf, address + (i * MaxBufLen), ExistData - (MaxBufLen * i), newpwd, Path, MaxBufLen * i)
                    If ret_t <> 0 Then
                        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                        CloseHandle(CType(mysem, IntPtr))
                        Return sub_YWrite_new(InString, address, HKey, LKey, Path)
                    End If
                End If
            End If

            add_count = add_count - ExistData
            address = address + ExistData

            If add_count > 0 Then
                For i = 0 To (add_count \ MaxBufLen) - 1
                    ret_t = Y_Write(tmpbuf, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, ExistData + (MaxBufLen * i))
                    If ret_t <> 0 Then
                        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                        CloseHandle(CType(mysem, IntPtr))
                        Return sub_YWrite_new(InString, address, HKey, LKey, Path)
                    End If
                Next
                If (add_count - (MaxBufLen * i)) > 0 Then
                    ret_t = Y_Write(tmpbuf, address + (i * MaxBufLen), add_count - (MaxBufLen * i), newpwd, Path, ExistData + (MaxBufLen * i))
                    If ret_t <> 0 Then
                        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                        CloseHandle(CType(mysem, IntPtr))
                        Return sub_YWrite_new(InString, address, HKey, LKey, Path)
                    End If
                End If
            End If
            ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
            CloseHandle(CType(mysem, IntPtr))

            Return ret_t
        End If
    End Function

    ''' <summary>
    ''' Reads nlen bytes from address and returns them as an ANSI string ending at the first zero
    ''' byte. Reads use chunks of MaxBufLen without the -8 that writes apply, and a failure falls
    ''' back to per-byte reads through sub_YRead_new. Returns -47 when address + nlen exceeds 495;
    ''' the return type is Short.
    ''' </summary>
    Public Function YReadString(ByRef OutString As String, ByVal address As Short, ByVal nlen As Integer, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Short
        Dim i As Short, re As Integer
        Dim MaxBufLen As Integer
        Dim newpwd(8) As Byte
        Dim mysem As Integer
        Dim tmpbuf(nlen) As Byte
        Dim returnvalue As System.Text.StringBuilder

        myconvert(HKey, LKey, newpwd)
        If (address < 0) Then
            Return -81
        End If

        re = GetTrashBufLen(Path, MaxBufLen)
        If MaxBufLen < 100 Then
            MaxBufLen = MAX_KEY_LEN
        End If

        If re <> 0 Then
            Return re
        End If

        If (CShort(address + nlen) > 495) Then
            Return -47
        End If

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        For i = 0 To (nlen \ MaxBufLen) - 1
            re = Y_Read(tmpbuf, address + (i * MaxBufLen), MaxBufLen, newpwd, Path, i * MaxBufLen)
            If re <> 0 Then
                ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                CloseHandle(CType(mysem, IntPtr))

                Return sub_YRead_new(OutString, address, nlen, HKey, LKey, Path)
            End If
        Next

        If (nlen - (MaxBufLen * i)) > 0 Then
            re = Y_Read(tmpbuf, address + (i * MaxBufLen), nlen - (MaxBufLen * i), newpwd, Path, i * MaxBufLen)
            If re <> 0 Then
                ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
                CloseHandle(CType(mysem, IntPtr))
                Return sub_YRead_new(OutString, address, nlen, HKey, LKey, Path)
            End If

        End If
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        ' The builder is prefilled with nlen "0" characters; the copy then replaces them with the
        ' bytes read, up to the first zero.
        returnvalue = New System.Text.StringBuilder("", nlen)
        For i = 1 To nlen
            returnvalue.Append(0)
        Next
        CopyByteToString(returnvalue, tmpbuf, nlen)
        OutString = returnvalue.ToString
        Return re
    End Function

    ''' <summary>
    ''' Loads a 16-byte key, given as 32 hex digits, in two 8-byte halves with command 9. Bytes 8-15
    ''' go first with IsHi 0, then bytes 0-7 with IsHi 1; the second half is sent only if the first
    ''' succeeded.
    ''' </summary>
    Public Function SetCal_2(ByVal Key As String, ByVal Path As String) As Integer
        Dim Key_byte() As Byte
        Dim ReturnValue As Integer
        Dim mysem As Integer

        HexStringToByteArray(Key, Key_byte)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        ReturnValue = NT_SetCal_2(Key_byte, 0, Path, 8)
        If (ReturnValue = 0) Then
            ReturnValue = NT_SetCal_2(Key_byte, 1, Path, 0)
        End If

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Transforms one 8-byte block on the device with command 8 under the lock; InBuf and outbuf
    ''' need 8 elements.
    ''' </summary>
    Public Function Cal(ByRef InBuf As Byte(), ByRef outbuf As Byte(), ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer
        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_Cal(InBuf, outbuf, Path, 0)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Device-side counterpart of StrEnc. The ANSI string plus terminator, padded to at least 8
    ''' bytes, is sent block by block through NT_Cal, and each result is written back at its own
    ''' offset before the whole buffer is returned as hex. The loop stops at the first failing
    ''' block, but the hex is still built, and the code of the last block tried is returned.
    ''' </summary>
    Public Function EncString(ByVal InString As String, ByRef OutString As String, ByVal Path As String) As Integer
        Dim StrLen As Integer
        Dim outBufLen As Integer
        Dim out_len As Integer
        Dim InBuf As Byte()
        Dim OutBuf As Byte()
        Dim i, reault As Integer
        Dim mysem As Integer

        StrLen = lstrlenA(InString) + 1
        out_len = StrLen

        If StrLen < 8 Then
            outBufLen = 8
        Else
            outBufLen = StrLen
        End If

        ReDim InBuf(outBufLen)
        ReDim OutBuf(outBufLen)

        CopyStringToByte(InBuf, InString, out_len)
        InBuf.CopyTo(OutBuf, 0)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        ' Blocks start at 0, 8, 16 and so on up to outBufLen - 8, so a tail shorter than 8 bytes
        ' stays as plain bytes, as in StrEnc.
        For i = 0 To outBufLen - 8 Step 8
            reault = NT_Cal(InBuf, OutBuf, Path, CType(i, Short))
            If reault <> 0 Then
                Exit For
            End If
        Next
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        OutString = ""
        For i = 0 To outBufLen - 1
            OutString = OutString + OutBuf(i).ToString("X2")
        Next

        Return reault
    End Function

    ''' <summary>
    ''' Writes a value with command 3 and, only if that succeeds, reads the device's 4-byte reply
    ''' into out_data. Both steps run under one lock, so no other caller can run between them.
    ''' </summary>
    Public Function sWriteEx(ByVal in_data As Integer, ByRef out_data As Integer, ByVal Path As String) As Integer
        Dim mysem As Integer, reault As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        reault = WriteDword(in_data, Path)

        If reault = 0 Then
            reault = ReadDword(out_data, Path)
        End If

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return reault
    End Function

    ''' <summary>
    ''' Like sWriteEx, but the write uses command 4.
    ''' </summary>
    Public Function sWrite_2Ex(ByVal in_data As Integer, ByRef out_data As Integer, ByVal Path As String) As Integer
        Dim mysem As Integer, reault As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        reault = WriteDword_2(in_data, Path)

        If reault = 0 Then
            reault = ReadDword(out_data, Path)

        End If

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return reault
    End Function

    ''' <summary>
    ''' Sends the reset command &amp;H20 under the lock.
    ''' </summary>
    Public Function ReSet(ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_ReSet(Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function

    ''' <summary>
    ''' The result is byte 0 of the 2-byte reply; nonzero gives -82.
    ''' </summary>
    Private Function NT_ReSet(ByVal Path As String) As Integer
        Dim in_buf(25) As Byte
        Dim out_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = &H20

        If Not SetFeature(mydevice, in_buf, 2) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, out_buf, 2) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        If out_buf(0) Then
            Return -82
        Else
            Return 0
        End If
    End Function
#End Region

    ''' <summary>
    ''' Same two-half key load as SetCal_2, using command &amp;HD through NT_SetCal_New.
    ''' </summary>
    Public Function SetCal_New(ByVal Key As String, ByVal Path As String) As Integer
        Dim Key_byte() As Byte
        Dim ReturnValue As Integer
        Dim mysem As Integer

        HexStringToByteArray(Key, Key_byte)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        ReturnValue = NT_SetCal_New(Key_byte, 0, Path, 8)
        If (ReturnValue = 0) Then
            ReturnValue = NT_SetCal_New(Key_byte, 1, Path, 0)
        End If

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Transforms one 8-byte block with command &amp;HC, the counterpart of Cal.
    ''' </summary>
    Public Function Cal_New(ByRef InBuf As Byte(), ByRef outbuf As Byte(), ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer
        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_Cal_New(InBuf, outbuf, Path, 0)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function


    ''' <summary>
    ''' Same as EncString, but each block goes through NT_Cal_New (command &amp;HC) instead of
    ''' command 8.
    ''' </summary>
    Public Function EncString_New(ByVal InString As String, ByRef OutString As String, ByVal Path As String) As Integer
        Dim StrLen As Integer
        Dim outBufLen As Integer
        Dim out_len As Integer
        Dim InBuf As Byte()
        Dim OutBuf As Byte()
        Dim i, reault As Integer
        Dim mysem As Integer

        StrLen = lstrlenA(InString) + 1
        out_len = StrLen

        If StrLen < 8 Then
            outBufLen = 8
        Else
            outBufLen = StrLen
        End If

        ReDim InBuf(outBufLen)
        ReDim OutBuf(outBufLen)

        CopyStringToByte(InBuf, InString, out_len)
        InBuf.CopyTo(OutBuf, 0)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        For i = 0 To outBufLen - 8 Step 8
            reault = NT_Cal_New(InBuf, OutBuf, Path, CType(i, Short))
            If reault <> 0 Then
                Exit For
            End If
        Next
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        OutString = ""
        For i = 0 To outBufLen - 1
            OutString = OutString + OutBuf(i).ToString("X2")
        Next

        Return reault
    End Function


    ''' <summary>
    ''' Serialized wrapper that reads a version byte with command 5.
    ''' </summary>
    Public Function NT_GetVersionEx(ByRef Version As Short, ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = F_GetVersionEx(Version, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Same exchange as NT_Cal with command &amp;HC; the ninth reply byte must again be &amp;H55.
    ''' </summary>
    Private Function NT_Cal_New(ByRef InBuf As Byte(), ByRef outbuf As Byte(), ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        out_buf(1) = &HC

        For i = 2 To 9
            out_buf(i) = InBuf(i - 2 + pos)
        Next

        If Not SetFeature(mydevice, out_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If


        CloseHandle(mydevice)
        For i = 0 To 7
            outbuf(i + pos) = in_buf(i)
        Next
        If (in_buf(8) <> &H55) Then
            Return -20
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same exchange as NT_SetCal_2 with command &amp;HD.
    ''' </summary>
    Private Function NT_SetCal_New(ByRef indata As Byte(), ByVal IsHi As Byte, ByVal Path As String, ByVal pos As Short) As Integer
        Dim i As Short
        Dim Out_buf(30) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        Out_buf(1) = &HD
        Out_buf(2) = IsHi
        For i = 0 To 7
            Out_buf(3 + i) = indata(i + pos)
        Next

        If Not SetFeature(mydevice, Out_buf, 11) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 2) Then
            CloseHandle(mydevice)
            Return -94
        End If


        CloseHandle(mydevice)

        If in_buf(0) Then
            Return -82
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Sends command 5 and returns reply byte 0 as the version.
    ''' </summary>
    Private Function F_GetVersionEx(ByRef Version As Short, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H5

        If Not (SetFeature(mydevice, out_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        Version = CType(in_buf(0), Short)
        Return 0
    End Function
    ''' <summary>
    ''' Sends command &amp;H55 with 0 when IsHidOnly is True and &amp;HFF otherwise; reply byte 0
    ''' nonzero gives -82. mydevice is a Long here, and VB converts it to and from OpenMydivece's
    ''' Integer ByRef parameter.
    ''' </summary>
    Private Function NT_SetHidOnly(ByVal IsHidOnly As Boolean, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Long
        Dim ret_t As Integer


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H55
        If IsHidOnly Then
            out_buf(2) = 0
        Else
            out_buf(2) = &HFF
        End If

        If Not (SetFeature(mydevice, out_buf, 3)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        If in_buf(0) Then
            Return -82
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Serialized wrapper for NT_SetHidOnly.
    ''' </summary>
    Public Function SetHidOnly(ByVal IsHidOnly As Boolean, ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Long

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Long)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_SetHidOnly(IsHidOnly, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Sends command &amp;H56 with no data; reply byte 0 nonzero gives -82.
    ''' </summary>
    Private Function NT_SetUReadOnly(ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Long
        Dim ret_t As Integer


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H56

        If Not (SetFeature(mydevice, out_buf, 3)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        If in_buf(0) Then
            Return -82
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Serialized wrapper for NT_SetUReadOnly.
    ''' </summary>
    Public Function SetUReadOnly(ByVal Path As String) As Integer
        Dim ReturnValue As Integer
        Dim mysem As Long

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Long)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ReturnValue = NT_SetUReadOnly(Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Puts the device's FeatureReportByteLength minus 5 into outlen. Returns -93, with outlen
    ''' unchanged, when the HID capabilities can't be read.
    ''' </summary>
    Private Function sub_GetTrashBufLen(ByVal hDevice As Long, ByRef outlen As Integer) As Integer
        Dim PreparsedData As System.IntPtr
        Dim Capabilities As HIDP_CAPS

        sub_GetTrashBufLen = -93
        If HidD_GetPreparsedData(CType(hDevice, System.IntPtr), PreparsedData) = 0 Then
            Exit Function
        End If

        If HidP_GetCaps(PreparsedData, Capabilities) = 0 Then
            HidD_FreePreparsedData(PreparsedData)
            Exit Function
        End If

        outlen = Capabilities.FeatureReportByteLength - 5
        HidD_FreePreparsedData(PreparsedData)
        Return 0
    End Function

    ''' <summary>
    ''' Opens the device only to query its report length, then closes it. It takes no lock, so
    ''' callers run it before acquiring the semaphore.
    ''' </summary>
    Private Function GetTrashBufLen(ByVal Path As String, ByRef outlen As Integer) As Integer
        Dim hDevice As Long
        Dim ret_t As Integer

        ret_t = OpenMydivece(hDevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        Dim tmp As Integer = sub_GetTrashBufLen(hDevice, outlen)
        CloseHandle(CType(hDevice, IntPtr))
        Return tmp
    End Function


    ''' <summary>
    ''' Fallback for YReadString: reads nlen bytes one at a time with the public YRead, which takes
    ''' the lock for each byte, and stops at the first error. On success the function's return value
    ''' stays at its default of 0.
    ''' </summary>
    Private Function sub_YRead_new(ByRef OutString As String, _
                                   ByVal address As Short, _
                                   ByVal nlen As Integer, _
                                   ByVal HKey As String, _
                                   ByVal LKey As String, _
                                   ByVal Path As String) As Short

        Dim i As Short, re As Integer
        Dim tmpbuf(nlen) As Byte
        Dim returnvalue As System.Text.StringBuilder

        For i = 0 To nlen - 1
            re = YRead(tmpbuf(i), address + i, HKey, LKey, Path)
            If re <> 0 Then
                Return re
            End If
        Next


        returnvalue = New System.Text.StringBuilder("", nlen)
        For i = 1 To nlen
            returnvalue.Append(0)
        Next
        CopyByteToString(returnvalue, tmpbuf, nlen)
        OutString = returnvalue.ToString
    End Function

    ''' <summary>
    ''' Fallback for YWriteString: writes the ANSI bytes one at a time with the public YWrite from
    ''' the given address, stopping at the first error.
    ''' </summary>
    Private Function sub_YWrite_new(ByVal InString As String, _
                                    ByVal address As Short, _
                                    ByVal HKey As String, _
                                    ByVal LKey As String, _
                                    ByVal Path As String) As Integer


        Dim ret_t As Integer, add_count As Short, tmpbuf() As Byte
        Dim i As Short

        add_count = lstrlenA(InString)
        ReDim tmpbuf(add_count)
        CopyStringToByte(tmpbuf, InString, add_count)

        For i = 0 To (add_count - 1)
            ret_t = YWrite(tmpbuf(i), address + i, HKey, LKey, Path)
            If ret_t <> 0 Then
                Return ret_t
            End If
        Next
        Return ret_t
    End Function


    ''' <summary>
    ''' Fallback for YReadEx: per-byte YRead into OutData(0..nlen-1), returning the first error or
    ''' the last result.
    ''' </summary>
    Private Function sub_YReadEx(ByRef OutData As Byte(), ByVal address As Short, ByVal nlen As Short, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim i As Short, re As Integer

        For i = 0 To nlen - 1
            re = YRead(OutData(i), address + i, HKey, LKey, Path)
            If re <> 0 Then
                Return re
            End If
        Next

        Return re
    End Function

    ''' <summary>
    ''' Fallback for YWriteEx: per-byte YWrite from indata(0..nlen-1), returning the first error or
    ''' the last result.
    ''' </summary>
    Private Function sub_YWriteEx(ByRef indata As Byte(), ByVal address As Short, ByVal nlen As Short, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim i As Short, re As Integer

        For i = 0 To nlen - 1
            re = YWrite(indata(i), address + i, HKey, LKey, Path)
            If re <> 0 Then
                Return re
            End If
        Next

        Return re
    End Function

#Region "SM2椭圆曲线相关"

#Region "通信函数"
    ''' <summary>
    ''' Sends command &amp;H53 and reads 17 bytes. Byte 0 must equal ECC_MAXLEN (32), or
    ''' USBStatusFail is returned; bytes 1-16 are the chip ID. OutChipID needs 16 elements.
    ''' </summary>
    Private Function NT_GetChipID(ByRef OutChipID As Byte(), ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H53

        If Not SetFeature(mydevice, out_buf, 1) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 17) Then
            CloseHandle(mydevice)
            Return -93
        End If
        CloseHandle(mydevice)

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        Dim i As Integer
        For i = 0 To 15
            OutChipID(i) = in_buf(i + 1)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Returns the 16-byte chip ID as 32 uppercase hex digits. The hex is built even when the read
    ''' failed, from whatever the buffer holds.
    ''' </summary>
    Public Function GetChipID(ByRef OutChipID As String, ByVal Path As String) As Integer
        Dim mysem As Integer
        Dim ret_t As Integer
        Dim temp_ChipID(16) As Byte
        Dim i As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)

        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ret_t = NT_GetChipID(temp_ChipID, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))

        OutChipID = ""
        For i = 0 To 15
            OutChipID = OutChipID + temp_ChipID(i).ToString("X2")
        Next

        Return ret_t
    End Function

    ''' <summary>
    ''' Uploads a key pair and a user name with command &amp;H32. From index 2 it lays out the
    ''' private key, public X and public Y at 32 bytes each (indexes 2-97), then 80 name bytes
    ''' (98-177); 178 covers indexes 1-178. Reply byte 0 must be 32.
    ''' </summary>
    Private Function NT_Set_SM2_KeyPair(ByRef PriKey As Byte(), ByRef PubKeyX As Byte(), ByRef PubKeyY As Byte(), ByRef sm2_UerName As Byte(), ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H32

        For i = 0 To (ECC_MAXLEN - 1)
            out_buf(i + 2 + 0) = PriKey(i)
            out_buf(i + 2 + ECC_MAXLEN) = PubKeyX(i)
            out_buf(i + 2 + (ECC_MAXLEN * 2)) = PubKeyY(i)
        Next

        For i = 0 To (SM2_USENAME_LEN - 1)
            out_buf(i + 2 + (ECC_MAXLEN * 3)) = sm2_UerName(i)
        Next

        If Not (SetFeature(mydevice, out_buf, 178)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 2)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        Return 0
    End Function


    ''' <summary>
    ''' Has the device generate a key pair (command &amp;H37) and reads 98 bytes. Byte 0 is the
    ''' status (it must be 32, else FAILEDGENKEYPAIR), bytes 1-32 are the private key and bytes
    ''' 33-97 a 65-byte public key. PubKey needs 65 elements.
    ''' </summary>
    Private Function NT_GenKeyPair(ByRef PriKey As Byte(), ByRef PubKey As Byte(), ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = GEN_KEYPAIR

        If Not (SetFeature(mydevice, out_buf, 2)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 98)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If in_buf(0) <> ECC_MAXLEN Then
            Return FAILEDGENKEYPAIR
        End If

        For i = 0 To (ECC_MAXLEN - 1)
            PriKey(i) = in_buf(1 + i)
        Next

        ' (2 * 32 + 1) - 1 = 64 is the last index, so 65 public-key bytes are copied.
        For i = 0 To (((2 * ECC_MAXLEN) + 1) - 1)
            PubKey(i) = in_buf(i + 1 + ECC_MAXLEN)
        Next

        Return 0
    End Function


    ''' <summary>
    ''' Reads the stored public key and user name with command &amp;H33. The 146-byte reply has the
    ''' status at 0, X at 1-32, Y at 33-64 and the 80-byte name at 65-144.
    ''' </summary>
    Private Function NT_Get_SM2_PubKey(ByRef KGx As Byte(), ByRef KGy As Byte(), ByRef sm2_UerName As Byte(), ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H33

        If Not (SetFeature(mydevice, out_buf, 2)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 146)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        For i = 0 To (ECC_MAXLEN - 1)
            KGx(i) = in_buf(1 + i)
            KGy(i) = in_buf(33 + i)
        Next

        For i = 0 To (SM2_USENAME_LEN - 1)
            sm2_UerName(i) = in_buf(65 + i)
        Next

        Return 0
    End Function


    ''' <summary>
    ''' Changes the PIN with command &amp;H36; the old and new PINs are copied as 16 ANSI bytes each
    ''' to indexes 2-17 and 18-33. Reply byte 0 must be 32 (else USBStatusFail), and byte 1 must be
    ''' 32 (else FAILPINPWD).
    ''' </summary>
    Private Function NT_Set_Pin(ByVal old_pin As String, ByVal new_pin As String, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim old_pintemp(PIN_LEN) As Byte
        Dim new_pintemp(PIN_LEN) As Byte


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H36

        CopyStringToByte(old_pintemp, old_pin, PIN_LEN)
        CopyStringToByte(new_pintemp, new_pin, PIN_LEN)
        For i = 0 To (PIN_LEN - 1)
            out_buf(2 + i) = old_pintemp(i)
            out_buf(2 + PIN_LEN + i) = new_pintemp(i)
        Next

        If Not (SetFeature(mydevice, out_buf, 34)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 2)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        If in_buf(1) <> ECC_MAXLEN Then
            Return FAILPINPWD
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Encrypts inlen bytes with command &amp;H34, with the length at index 2 and data from 3. The
    ''' reply holds the status at 0, a success flag at 1, and inlen + 97 ciphertext bytes from 2.
    ''' Example: 128 bytes in give 225 bytes out.
    ''' </summary>
    Private Function NT_SM2_Enc(ByRef inbuf As Byte(), ByRef outbuf As Byte(), ByVal inlen As Byte, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H34
        out_buf(2) = inlen

        For i = 0 To inlen - 1
            out_buf(3 + i) = inbuf(i)
        Next

        ' inlen + 3 covers the command, the length byte and all data bytes.
        If Not SetFeature(mydevice, out_buf, inlen + 1 + 2) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, inlen + SM2_ADDBYTE + 3) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        If in_buf(1) = 0 Then
            Return FAILENC
        End If

        For i = 0 To (inlen + SM2_ADDBYTE - 1)
            outbuf(i) = in_buf(2 + i)
        Next

        Return 0
    End Function


    ''' <summary>
    ''' Decrypts one ciphertext chunk with command &amp;H35 and a PIN: the PIN's 16 ANSI bytes at
    ''' 2-17, the length at 18 and data from 19. The reply has the status at 0, a result flag at 1,
    ''' a PIN check at 2 and inlen - 97 plaintext bytes from 3. The PIN is checked first, then the
    ''' flag, then the status. Example: a 225-byte chunk yields 128 bytes.
    ''' </summary>
    Private Function NT_SM2_Dec(ByRef inbuf As Byte(), ByRef outbuf As Byte(), ByVal inlen As Byte, ByVal pin As String, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim pintemp(PIN_LEN) As Byte


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H35

        CopyStringToByte(pintemp, pin, PIN_LEN)
        For i = 0 To PIN_LEN - 1
            out_buf(2 + i) = pintemp(i)
        Next

        out_buf(2 + PIN_LEN) = inlen


        For i = 0 To (inlen - 1)
            out_buf(2 + PIN_LEN + 1 + i) = inbuf(i)
        Next

        If Not SetFeature(mydevice, out_buf, (inlen + 1) + 2 + PIN_LEN) Then
            CloseHandle(mydevice)
            Return -93
        End If

        ' Asks for the plaintext length plus four header bytes; inlen must be at least 97 for this
        ' to be positive.
        If Not GetFeature(mydevice, in_buf, (inlen - SM2_ADDBYTE) + 4) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)

        If in_buf(2) <> ECC_MAXLEN Then
            Return FAILPINPWD
        End If

        If in_buf(1) = 0 Then
            Return FAILENC
        End If

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        For i = 0 To inlen - SM2_ADDBYTE - 1
            outbuf(i) = in_buf(3 + i)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Signs a 32-byte value with command &amp;H51: PIN at 2-17, data at 18-49, 50 bytes sent. The
    ''' 67-byte reply has the status at 0, the PIN check at 1 and a 64-byte signature at 2-65. A PIN
    ''' byte other than 32 gives FAILPINPWD.
    ''' </summary>
    Private Function NT_Sign(ByRef inbuf As Byte(), ByRef outbuf As Byte(), ByVal pin As String, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim pintemp(PIN_LEN) As Byte

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H51

        CopyStringToByte(pintemp, pin, PIN_LEN)
        For i = 0 To PIN_LEN - 1
            out_buf(2 + i) = pintemp(i)
        Next

        For i = 0 To ECC_MAXLEN - 1
            out_buf(2 + PIN_LEN + i) = inbuf(i)
        Next

        If Not (SetFeature(mydevice, out_buf, 50)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 64 + 3)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If in_buf(1) <> ECC_MAXLEN Then
            Return FAILPINPWD
        End If

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        For i = 0 To 63
            outbuf(i) = in_buf(2 + i)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Same exchange as NT_Sign, but with command byte YTSIGN_2.
    ''' </summary>
    Private Function NT_Sign_2(ByRef inbuf As Byte(), ByRef outbuf As Byte(), ByVal pin As String, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim pintemp(PIN_LEN) As Byte

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = YTSIGN_2

        CopyStringToByte(pintemp, pin, PIN_LEN)
        For i = 0 To PIN_LEN - 1
            out_buf(2 + i) = pintemp(i)
        Next

        For i = 0 To ECC_MAXLEN - 1
            out_buf(2 + PIN_LEN + i) = inbuf(i)
        Next

        If Not (SetFeature(mydevice, out_buf, 50)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 67)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)
        If in_buf(1) <> ECC_MAXLEN Then
            Return FAILPINPWD
        End If

        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        For i = 0 To 63
            outbuf(i) = in_buf(2 + i)
        Next

        Return 0
    End Function
    ''' <summary>
    ''' Verifies a 64-byte signature over a 32-byte value with command &amp;H52 (data at 2-33,
    ''' signature at 34-97). outbiao is set from reply byte 1 before the status check, so it is
    ''' assigned even when USBStatusFail is returned.
    ''' </summary>
    Private Function NT_Verfiy(ByRef inbuf As Byte(), ByRef InSignBuf As Byte(), ByRef outbiao As Boolean, ByVal Path As String) As Integer
        Dim out_buf(ECC_MAXLEN * 8) As Byte
        Dim in_buf(ECC_MAXLEN * 8) As Byte
        Dim i As Integer
        Dim mydevice As Integer
        Dim ret_t As Integer


        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        out_buf(1) = &H52

        For i = 0 To ECC_MAXLEN - 1
            out_buf(2 + i) = inbuf(i)
        Next

        For i = 0 To 63
            out_buf(34 + i) = InSignBuf(i)
        Next



        If Not (SetFeature(mydevice, out_buf, 98)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 3)) Then
            CloseHandle(mydevice)
            Return -94
        End If

        CloseHandle(mydevice)

        If in_buf(1) = 0 Then
            outbiao = False
        Else
            outbiao = True
        End If


        If in_buf(0) <> ECC_MAXLEN Then
            Return USBStatusFail
        End If

        Return 0
    End Function
#End Region


    ''' <summary>
    ''' Generates a key pair on the device and returns the private key and the public X and Y as 64
    ''' hex digits each. The first byte of the 65-byte public key is skipped: X is bytes 1-32 and Y
    ''' bytes 33-64. The strings are built even when generation failed.
    ''' </summary>
    Public Function YT_GenKeyPair(ByRef PriKey As String, ByRef PubKeyX As String, ByRef PubKeyY As String, ByVal InPath As String) As Integer
        Dim ReturnValue As Integer
        Dim temp_PriKey(ECC_MAXLEN) As Byte
        Dim temp_PubKey(2 * ECC_MAXLEN + 1) As Byte
        Dim mysem As IntPtr
        Dim i As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        ReturnValue = NT_GenKeyPair(temp_PriKey, temp_PubKey, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        PriKey = ByteArrayToHexString(temp_PriKey, ECC_MAXLEN)
        PubKeyX = ""
        PubKeyY = ""
        For i = 0 To (ECC_MAXLEN - 1)
            PubKeyX = PubKeyX + temp_PubKey(1 + i).ToString("X2")
            PubKeyY = PubKeyY + temp_PubKey(1 + i + ECC_MAXLEN).ToString("X2")
        Next
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Uploads a key pair given as hex strings, plus a user name. HexStringToByteArray replaces
    ''' each buffer with one sized from its string, so each hex value needs 64 digits to supply the
    ''' 32 bytes NT_Set_SM2_KeyPair copies. The name is copied as 80 ANSI bytes.
    ''' </summary>
    Public Function Set_SM2_KeyPair(ByVal PriKey As String, ByVal PubKeyX As String, ByVal PubKeyY As String, ByVal SM2_UserName As String, ByVal InPath As String) As Integer
        Dim tbylPriKey(ECC_MAXLEN) As Byte
        Dim tbylPubKeyX(ECC_MAXLEN) As Byte
        Dim tbylPubKeyY(ECC_MAXLEN) As Byte
        Dim temp_sm2_UserName(SM2_USENAME_LEN) As Byte
        Dim ReturnValue As Integer
        Dim mysem As IntPtr

        HexStringToByteArray(PriKey, tbylPriKey)
        HexStringToByteArray(PubKeyX, tbylPubKeyX)
        HexStringToByteArray(PubKeyY, tbylPubKeyY)
        CopyStringToByte(temp_sm2_UserName, SM2_UserName, SM2_USENAME_LEN)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        ReturnValue = NT_Set_SM2_KeyPair(tbylPriKey, tbylPubKeyX, tbylPubKeyY, temp_sm2_UserName, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Reads the stored public key and user name, returning X and Y as 64 hex digits each and the
    ''' name as an ANSI string cut at its first zero byte.
    ''' </summary>
    Public Function Get_SM2_PubKey(ByRef PubKeyX As String, ByRef PubKeyY As String, ByRef sm2UserName As String, ByVal InPath As String) As Integer
        Dim KGx(ECC_MAXLEN) As Byte
        Dim KGy(ECC_MAXLEN) As Byte
        Dim temp_sm2_UserName(SM2_USENAME_LEN) As Byte
        Dim ReturnValue As Integer
        Dim mysem As IntPtr

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        ReturnValue = NT_Get_SM2_PubKey(KGx, KGy, temp_sm2_UserName, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        PubKeyX = ByteArrayToHexString(KGx, ECC_MAXLEN)
        PubKeyY = ByteArrayToHexString(KGy, ECC_MAXLEN)

        Dim namebuilder As New System.Text.StringBuilder("", SM2_USENAME_LEN)
        CopyByteToString(namebuilder, temp_sm2_UserName, SM2_USENAME_LEN)
        sm2UserName = namebuilder.ToString

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Encrypts inlen bytes in chunks of 128, each becoming 128 + 97 = 225 output bytes placed 225
    ''' apart in OutBuf; the last chunk is the remainder plus 97. Example: 300 bytes form chunks of
    ''' 128, 128 and 44 at output offsets 0, 225 and 450, 591 bytes in all. Each chunk's output is
    ''' copied before its error is checked, then the loop stops.
    ''' </summary>
    Public Function SM2_EncBuf(ByRef InBuf As Byte(), ByRef OutBuf As Byte(), ByVal inlen As Integer, ByVal InPath As String) As Integer
        Dim InBufOffset As Integer = 0
        Dim OutBufOffset As Integer = 0
        Dim ReturnValue As Integer = 0
        Dim i As Integer
        Dim len As Integer
        Dim tmpinbuf(MAX_DECLEN) As Byte
        Dim tmpoutbuf(MAX_DECLEN) As Byte
        Dim mysem As IntPtr

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        While (inlen > 0)
            If (inlen > MAX_ENCLEN) Then
                len = MAX_ENCLEN
            Else
                len = inlen
            End If

            For i = 0 To len - 1
                tmpinbuf(i) = InBuf(InBufOffset + i)
            Next

            ReturnValue = NT_SM2_Enc(tmpinbuf, tmpoutbuf, len, InPath)

            For i = 0 To (len + SM2_ADDBYTE - 1)
                OutBuf(OutBufOffset + i) = tmpoutbuf(i)
            Next

            If (ReturnValue <> 0) Then
                Exit While
            End If

            inlen = inlen - MAX_ENCLEN
            InBufOffset = InBufOffset + MAX_ENCLEN
            OutBufOffset = OutBufOffset + MAX_DECLEN
        End While
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Inverse of SM2_EncBuf: reads 225-byte ciphertext chunks and writes chunk length - 97
    ''' plaintext bytes, placed 128 apart. Each chunk must be the exact size SM2_EncBuf produced.
    ''' </summary>
    Public Function SM2_DecBuf(ByRef InBuf As Byte(), ByRef OutBuf As Byte(), ByVal inlen As Integer, ByVal pin As String, ByVal InPath As String) As Integer
        Dim InBufOffset As Integer = 0
        Dim OutBufOffset As Integer = 0
        Dim ReturnValue As Integer = 0
        Dim i As Integer
        Dim len As Integer
        Dim tmpinbuf(MAX_DECLEN) As Byte
        Dim tmpoutbuf(MAX_DECLEN) As Byte
        Dim mysem As IntPtr

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        While (inlen > 0)
            If (inlen > MAX_DECLEN) Then
                len = MAX_DECLEN
            Else
                len = inlen
            End If

            For i = 0 To len - 1
                tmpinbuf(i) = InBuf(InBufOffset + i)
            Next
            ReturnValue = NT_SM2_Dec(tmpinbuf, tmpoutbuf, len, pin, InPath)

            For i = 0 To (len - SM2_ADDBYTE - 1)
                OutBuf(OutBufOffset + i) = tmpoutbuf(i)
            Next

            If (ReturnValue <> 0) Then
                Exit While
            End If

            inlen = inlen - MAX_DECLEN
            InBufOffset = InBufOffset + MAX_DECLEN
            OutBufOffset = OutBufOffset + MAX_ENCLEN
        End While
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Encrypts the ANSI string plus its terminator and returns the ciphertext as hex. outlen
    ''' allows 97 extra bytes for each started 128-byte chunk. Example: "abc" is 4 bytes, so outlen
    ''' = (4 \ 128 + 1) * 97 + 4 = 101, giving 202 hex digits.
    ''' </summary>
    Public Function SM2_EncString(ByVal InString As String, ByRef OutString As String, ByVal InPath As String) As Integer
        Dim InBufOffset As Integer = 0
        Dim OutBufOffset As Integer = 0
        Dim ReturnValue As Integer = 0
        Dim i As Integer
        Dim len As Integer
        Dim tmpinbuf(MAX_DECLEN) As Byte
        Dim tmpoutbuf(MAX_DECLEN) As Byte
        Dim inlen As Integer = lstrlenA(InString) + 1
        Dim outlen As Integer = ((inlen \ MAX_ENCLEN) + 1) * SM2_ADDBYTE + inlen
        Dim InBuf() As Byte
        Dim OutBuf() As Byte
        Dim mysem As IntPtr

        ReDim InBuf(inlen)
        ReDim OutBuf(outlen)
        CopyStringToByte(InBuf, InString, inlen)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        While inlen > 0
            If inlen > MAX_ENCLEN Then
                len = MAX_ENCLEN
            Else
                len = inlen
            End If

            For i = 0 To len - 1
                tmpinbuf(i) = InBuf(InBufOffset + i)
            Next

            ReturnValue = NT_SM2_Enc(tmpinbuf, tmpoutbuf, len, InPath)

            For i = 0 To (len + SM2_ADDBYTE - 1)
                OutBuf(OutBufOffset + i) = tmpoutbuf(i)
            Next

            If (ReturnValue <> 0) Then
                Exit While
            End If

            inlen = inlen - MAX_ENCLEN
            InBufOffset = InBufOffset + MAX_ENCLEN
            OutBufOffset = OutBufOffset + MAX_DECLEN
        End While
        OutString = ByteArrayToHexString(OutBuf, outlen)

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Decodes hex ciphertext from SM2_EncString. inlen is half the digit count, and outlen removes
    ''' 97 bytes per 225-byte chunk. Example: 202 digits give inlen 101 and outlen 101 - 97 = 4, the
    ''' "abc" plus terminator from SM2_EncString. The plaintext is read as an ANSI string ending at
    ''' its first zero.
    ''' </summary>
    Public Function SM2_DecString(ByVal InString As String, ByRef OutString As String, ByVal pin As String, ByVal InPath As String) As Integer
        Dim InBufOffset As Integer = 0
        Dim OutBufOffset As Integer = 0
        Dim ReturnValue As Integer = 0
        Dim i As Integer
        Dim len As Integer
        Dim tmpinbuf(MAX_DECLEN) As Byte
        Dim tmpoutbuf(MAX_DECLEN) As Byte
        Dim inlen As Integer = CInt(lstrlenA(InString) / 2)
        Dim outlen As Integer = inlen - ((inlen \ MAX_DECLEN) + 1) * SM2_ADDBYTE
        Dim InBuf() As Byte
        Dim OutBuf() As Byte
        Dim mysem As IntPtr

        ReDim InBuf(inlen)
        ReDim OutBuf(outlen)
        ' HexStringToByteArray replaces InBuf with its own array sized from the hex string.
        HexStringToByteArray(InString, InBuf)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")

        WaitForSingleObject(mysem, INFINITE)
        While inlen > 0
            If inlen > MAX_DECLEN Then
                len = MAX_DECLEN
            Else
                len = inlen
            End If

            For i = 0 To (len - 1)
                tmpinbuf(i) = InBuf(InBufOffset + i)
            Next

            ReturnValue = NT_SM2_Dec(tmpinbuf, tmpoutbuf, len, pin, InPath)

            For i = 0 To (len - SM2_ADDBYTE - 1)
                OutBuf(OutBufOffset + i) = tmpoutbuf(i)
            Next

            If (ReturnValue <> 0) Then
                Exit While
            End If

            inlen = inlen - MAX_DECLEN
            InBufOffset = InBufOffset + MAX_DECLEN
            OutBufOffset = OutBufOffset + MAX_ENCLEN
        End While
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Dim strbuilder As New System.Text.StringBuilder("", outlen)
        CopyByteToString(strbuilder, OutBuf, outlen)
        OutString = strbuilder.ToString

        Return ReturnValue
    End Function

#End Region

#Region "读生成日期"
    ''' <summary>
    ''' Sends command &amp;HF and returns the 8 reply bytes as 16 hex digits, the format
    ''' SnToProduceDate parses.
    ''' </summary>
    Private Function NT_GetProduceDate(ByRef OutDate As String, ByVal Path As String) As Integer
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer
        Dim i As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If


        out_buf(1) = &HF

        If Not (SetFeature(mydevice, out_buf, 1)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not (GetFeature(mydevice, in_buf, 8)) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)

        OutDate = ""

        For i = 0 To 7
            OutDate = OutDate + in_buf(i).ToString("X2")
        Next

        Return 0
    End Function

    Public Function GetProduceDate(ByRef PDate As String, ByVal Path As String) As Integer
        Dim mysem As Integer
        Dim ret_t As Integer

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        ret_t = NT_GetProduceDate(PDate, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ret_t
    End Function

    ''' <summary>
    ''' Formats a 16-digit serial from GetProduceDate. Digit pairs 1-6 give the year (added to
    ''' 2000), month, day, hour, minute and second, each followed by its Chinese unit character. The
    ''' last 4 digits give a sequence number, so a tail of "0101" gives 257.
    ''' </summary>
    Public Function SnToProduceDate(ByVal InSn As String) As String
        Dim returnvalue As String
        ' Str puts a leading space before positive numbers, which Trim removes.
        returnvalue = Trim(Str(2000 + HexToInt(Mid(InSn, 1, 2)))) + "年"
        returnvalue = returnvalue + Trim(Str(HexToInt(Mid(InSn, 3, 2)))) + "月"
        returnvalue = returnvalue + Trim(Str(HexToInt(Mid(InSn, 5, 2)))) + "日"
        returnvalue = returnvalue + Trim(Str(HexToInt(Mid(InSn, 7, 2)))) + "时"
        returnvalue = returnvalue + Trim(Str(HexToInt(Mid(InSn, 9, 2)))) + "分"
        returnvalue = returnvalue + Trim(Str(HexToInt(Mid(InSn, 11, 2)))) + "秒--"
        returnvalue = returnvalue + "序号：" + Trim(Str(HexToInt(Mid(InSn, 13, 4))))
        Return returnvalue
    End Function
#End Region

#Region "设置密码，设置ID"
    ''' <summary>
    ''' Loads up to 8 bytes with command 6 (written as 3 * 2), using the current password at indexes
    ''' 5-12 and data from 13. Reply byte 0 nonzero gives -82; more than 8 bytes gives -87.
    ''' </summary>
    Private Function y_setcal(ByRef indata As Byte(), ByVal address As Short, ByVal nlen As Short, ByRef password As Byte(), ByVal Path As String) As Integer
        Dim i As Short
        Dim ret As Boolean
        Dim in_buf(25) As Byte
        Dim out_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        If (nlen > 8) Then
            Return -87
        End If

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If

        in_buf(1) = 3 * 2
        in_buf(2) = 0
        in_buf(3) = 0
        in_buf(4) = CType(nlen, Byte)

        For i = 0 To 7
            in_buf(5 + i) = password(i)
        Next

        For i = 0 To (nlen - 1)
            in_buf(13 + i) = indata(i)
        Next

        ret = SetFeature(mydevice, in_buf, 13 + nlen)
        If Not ret Then
            CloseHandle(mydevice)
            Return -93
        End If

        ret = GetFeature(mydevice, out_buf, 2)
        If Not ret Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)

        If out_buf(0) Then
            Return -82
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Replaces the 8-byte value loaded by command 6 with the new HKey/LKey pair, authenticated by
    ''' W_HKey/W_LKey.
    ''' </summary>
    Public Function SetCal(ByVal W_HKey As String, ByVal W_LKey As String, ByVal new_HKey As String, ByVal new_LKey As String, ByVal Path As String) As Integer
        Dim newpwd(8) As Byte
        Dim write_newpwd(8) As Byte
        Dim mysem As Integer, tmpret As Integer
        Dim tmpaddress As Short

        myconvert(W_HKey, W_LKey, newpwd)
        myconvert(new_HKey, new_LKey, write_newpwd)

        tmpaddress = &H0

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)
        tmpret = y_setcal(write_newpwd, tmpaddress, 8, newpwd, Path)
        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return tmpret
    End Function

    ''' <summary>
    ''' Sends command 7 with 8 bytes from InBuf(0..7); reply byte 0 nonzero gives -82.
    ''' </summary>
    Private Function NT_SetID(ByRef InBuf As Byte(), ByVal Path As String) As Integer
        Dim i As Short
        Dim out_buf(25) As Byte
        Dim in_buf(25) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If ret_t <> 0 Then
            Return -92
        End If
        out_buf(1) = &H7

        For i = 2 To 9
            out_buf(i) = InBuf(i - 2)
        Next

        If Not SetFeature(mydevice, out_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If

        If Not GetFeature(mydevice, in_buf, 9) Then
            CloseHandle(mydevice)
            Return -93
        End If


        CloseHandle(mydevice)
        If in_buf(0) Then
            Return -82
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' Converts a hex seed (16 digits for 8 bytes) and sends it with command 7 under the lock.
    ''' </summary>
    Public Function SetID(ByVal Seed As String, ByVal Path As String) As Integer
        Dim id_byte() As Byte
        Dim mysem As Integer
        Dim ReturnValue As Integer

        HexStringToByteArray(Seed, id_byte)

        mysem = CType(CreateSemaphore(0, 1, 1, "ex_sim"), Integer)
        WaitForSingleObject(CType(mysem, IntPtr), INFINITE)

        ReturnValue = NT_SetID(id_byte, Path)

        ReleaseSemaphore(CType(mysem, IntPtr), 1, 0)
        CloseHandle(CType(mysem, IntPtr))
        Return ReturnValue
    End Function


#End Region

    ''' <summary>
    ''' Sets or clears the disable flag. &amp;HE5 means disabled and 0 enabled, and
    ''' NT_GetDisableFlag reads it back by the same value.
    ''' </summary>
    Public Function SetDisableFlag(ByVal isDisableFlag As Boolean, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim Flag As Byte = 0
        Dim Pwd8Buff(7) As Byte

        myconvert(HKey, LKey, Pwd8Buff)
        If (isDisableFlag) Then
            Flag = &HE5
        End If

        Dim tmpsem As IntPtr = CreateSemaphore(0, 1, 1, "ex_sim")
        Dim returnvalue As Integer

        ' Waits at most 65535 ms for the lock instead of indefinitely.
        WaitForSingleObject(tmpsem, 65535)
        returnvalue = NT_SetDisableFlag(Flag, Pwd8Buff, Path)
        ReleaseSemaphore(tmpsem, 1, 0)
        CloseHandle(tmpsem)

        Return returnvalue
    End Function

    ''' <summary>
    ''' Command &amp;H40 with the fixed bytes 0, 0, 1 at indexes 2-4, the password at 5-12 and the
    ''' flag at 13; 14 covers indexes 1-14. Reply byte 0 nonzero gives -82.
    ''' </summary>
    Private Function NT_SetDisableFlag(ByVal Flag As Byte, ByVal password() As Byte, ByVal Path As String) As Integer
        Dim out_buf(24) As Byte
        Dim in_buf(24) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        ret_t = OpenMydivece(mydevice, Path)
        If (ret_t <> 0) Then
            Return -92
        End If

        out_buf(1) = &H40
        out_buf(2) = 0
        out_buf(3) = 0
        out_buf(4) = 1

        For i As Integer = 0 To 7
            out_buf(5 + i) = password(i)
        Next

        out_buf(13) = Flag


        If Not SetFeature(mydevice, out_buf, 14) Then
            CloseHandle(mydevice)
            Return -93
        End If


        If Not GetFeature(mydevice, in_buf, 2) Then
            CloseHandle(mydevice)
            Return -93
        End If


        CloseHandle(mydevice)
        If in_buf(0) Then
            Return -82
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Command &amp;H41. Reply byte 0 is a status, and byte 1 equals &amp;HE5 when the flag is set.
    ''' isDisableFlag is False on any failure.
    ''' </summary>
    Private Function NT_GetDisableFlag(ByRef isDisableFlag As Boolean, ByVal Path As String) As Integer
        Dim out_buf(24) As Byte
        Dim in_buf(24) As Byte
        Dim mydevice As Integer
        Dim ret_t As Integer

        isDisableFlag = False
        ret_t = OpenMydivece(mydevice, Path)
        If (ret_t <> 0) Then
            Return -92
        End If

        out_buf(1) = &H41

        If Not SetFeature(mydevice, out_buf, 1) Then
            CloseHandle(mydevice)
            Return -93
        End If


        If Not GetFeature(mydevice, in_buf, 2) Then
            CloseHandle(mydevice)
            Return -93
        End If

        CloseHandle(mydevice)
        If in_buf(0) Then
            Return -82
        End If

        If in_buf(1) = &HE5 Then
            isDisableFlag = True
        Else
            isDisableFlag = False
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Serialized reader of the disable flag, with the same 65535 ms wait as SetDisableFlag.
    ''' </summary>
    Public Function GetDisableFlag(ByRef isDisableFlag As Boolean, ByVal Path As String) As Integer
        Dim tmpsem As IntPtr = CreateSemaphore(0, 1, 1, "ex_sim")
        Dim returnvalue As Integer

        WaitForSingleObject(tmpsem, 65535)
        returnvalue = NT_GetDisableFlag(isDisableFlag, Path)
        ReleaseSemaphore(tmpsem, 1, 0)
        CloseHandle(tmpsem)

        Return returnvalue
    End Function

    Private Function ByteArrayToHexString(ByVal in_data() As Byte, ByVal nlen As Integer) As String
        Return ByteArrayToHexStringEx(in_data, nlen, 0)
    End Function

    ''' <summary>
    ''' Formats nlen bytes from in_data(pos) as uppercase hex, two digits each.
    ''' </summary>
    Private Function ByteArrayToHexStringEx(ByVal in_data() As Byte, ByVal nlen As Integer, ByVal pos As Integer) As String
        Dim outstring As String = ""
        Dim i As Integer

        For i = 0 To nlen - 1
            outstring = outstring + in_data(i + pos).ToString("X2")
        Next

        Return outstring
    End Function

    ''' <summary>
    ''' Same left-padding to 8 characters as AddZero, returned through Pwd8 for the newer commands
    ''' that take keys as text.
    ''' </summary>
    Private Sub CovertPwd8(ByVal Pwd As String, ByRef Pwd8 As String)
        Pwd8 = Pwd
        For i As Integer = Pwd.Length To 7
            Pwd8 = "0" + Pwd8
        Next
    End Sub

    ''' <summary>
    ''' Fills buf(pos) through buf(size - 1), so size is an end index, not a count. Example:
    ''' memset(in_buf, 2, 255, 34) sets indexes 2-33.
    ''' </summary>
    Public Sub memset(ByVal buf() As Byte, ByVal pos As Integer, ByVal val As Byte, ByVal size As Integer)
        Dim i As Integer

        For i = pos To size - 1
            buf(i) = val
        Next
    End Sub

    ''' <summary>
    ''' Common transfer for the newer command set. InBuf follows SetFeature's layout with the
    ''' command at index 1, InBufLen counts bytes from index 1, and 0 skips the send. The read of
    ''' OutBufLen bytes is retried while Win32 error 121 (ERROR_SEM_TIMEOUT) is reported; other
    ''' failures give -93 or -94. On success the first two reply bytes are returned as a
    ''' little-endian Int16 status, with 0 meaning success.
    ''' </summary>
    Private Function HanldetransferEx(ByVal InBuf() As Byte, ByVal InBufLen As Integer, ByVal OutBuf() As Byte, ByVal OutBufLen As Integer, ByVal Path As String) As Integer
        Dim hUsbDevice As Integer
        Dim LastErr As Integer = 0

        If OpenMydivece(hUsbDevice, Path) <> 0 Then
            Return -92
        End If

        If InBufLen > 0 Then
            If Not SetFeature(hUsbDevice, InBuf, CShort(InBufLen)) Then
                LastErr = GetLastError()
                If LastErr <> 121 Then
                    CloseHandle(hUsbDevice)
                    Return -93
                End If
            End If
        End If

        If OutBufLen > 0 Then
            While Not GetFeature(hUsbDevice, OutBuf, CShort(OutBufLen))
                LastErr = GetLastError()
                If LastErr <> 121 Then
                    CloseHandle(hUsbDevice)
                    Return -94
                End If
            End While
        End If

        CloseHandle(hUsbDevice)
        If LastErr <> 0 Then
            Return LastErr
        Else
            ' Example: reply bytes FE FF give -2.
            Return BitConverter.ToInt16(OutBuf, 0)
        End If
    End Function

    ''' <summary>
    ''' Reads the whole file and hands it to DownLoadData. An open failure gives
    ''' CANNOT_OPEN_BIN_FILE and a read failure CAN_NOT_READ_FILE; the file length must fit in an
    ''' Integer.
    ''' </summary>
    Public Function DownLoadBinFile(ByVal bIsEnc As Boolean, ByVal BinFile As String, ByVal InPath As String) As Integer
        Dim reader As System.IO.BinaryReader
        Dim fileinfo As New System.IO.FileInfo(BinFile)
        Dim buf(CInt(fileinfo.Length - 1)) As Byte

        Try
            reader = New System.IO.BinaryReader(New System.IO.FileStream(BinFile, System.IO.FileMode.Open))
        Catch ex As System.IO.IOException
            Return CANNOT_OPEN_BIN_FILE
        End Try

        Try
            buf = reader.ReadBytes(Convert.ToInt32(fileinfo.Length))
        Catch ex As System.IO.IOException
            Return CAN_NOT_READ_FILE
        End Try

        reader.Close()
        Return DownLoadData(bIsEnc, buf, CInt(fileinfo.Length), InPath)
    End Function

    ''' <summary>
    ''' Starts a download session, then sends Buf in chunks under one lock, stopping at the first
    ''' error. Encrypted data uses 248-byte chunks (252 rounded down to a multiple of 8), so each
    ''' chunk holds whole 8-byte blocks. Example: 600 encrypted bytes go as 248, 248 and 104.
    ''' </summary>
    Public Function DownLoadData(ByVal bIsEnc As Boolean, ByVal Buf() As Byte, ByVal BufLen As Integer, ByVal InPath As String) As Integer
        Dim DownSize As Integer
        Dim mysem As IntPtr
        Dim ret As Integer
        Dim pos As Integer
        Dim len As Integer

        If bIsEnc Then
            DownSize = DOWNLOAD_SIZE \ 8
            DownSize = DownSize * 8
        Else
            DownSize = DOWNLOAD_SIZE
        End If

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        ret = NT_StartDownLoad(bIsEnc, InPath)
        If ret = 0 Then
            pos = 0
            While pos < BufLen
                len = BufLen - pos
                If len > DownSize Then
                    len = DownSize
                End If
                ret = NT_DownLoadData(Buf, pos, CByte(len), InPath)
                If ret <> 0 Then
                    Exit While
                End If
                pos = pos + DownSize
            End While
        End If

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H80 with the chunk length at index 2 and data from 3; 2 + BufLen covers indexes
    ''' 1 through 2 + BufLen. Three header bytes plus 252 fill the 255-byte buffer exactly.
    ''' </summary>
    Private Function NT_DownLoadData(ByVal Buf() As Byte, ByVal pos As Integer, ByVal BufLen As Byte, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = YTDOWNLOAD
        in_buf(2) = BufLen
        Array.Copy(Buf, pos, in_buf, 3, BufLen)
        Return HanldetransferEx(in_buf, 2 + BufLen, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Command &amp;H81, with 1 at index 2 for encrypted data and 0 for plain.
    ''' </summary>
    Private Function NT_StartDownLoad(ByVal bIsEnc As Boolean, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = START_DOWNLOAD
        If bIsEnc Then
            in_buf(2) = 1
        Else
            in_buf(2) = 0
        End If
        Return HanldetransferEx(in_buf, 2, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Changes the download key. Both keys are measured in bytes of the default ANSI code page and
    ''' may be at most 16. The device's 8-byte verification code comes back as 16 hex digits.
    ''' </summary>
    Public Function SetDownLodKey(ByVal OldKey As String, ByVal NewKey As String, ByRef OutVerfCode As String, ByVal InPath As String) As Integer
        Dim OldKeyBuf() As Byte = System.Text.Encoding.Default.GetBytes(OldKey)
        Dim NewKeyBuf() As Byte = System.Text.Encoding.Default.GetBytes(NewKey)
        Dim mysem As IntPtr
        Dim ret As Integer

        If OldKeyBuf.Length > MAX_KEY_LEN OrElse NewKeyBuf.Length > MAX_KEY_LEN Then
            Return OVER_KEY_LEN
        End If

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, 65535)
        ret = NT_SetDownLodKey(OldKeyBuf, OldKeyBuf.Length, NewKeyBuf, NewKeyBuf.Length, OutVerfCode, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    Private Function NT_SetDownLodKey(ByVal OldKey() As Byte, ByVal OldKeyLen As Integer, ByVal NewKey() As Byte, ByVal NewKeyLen As Integer, ByRef OutVerfCode As String, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte
        Dim ret As Integer

        in_buf(1) = SET_DOWNLOAD_KEY
        ' Indexes 2-33 are set to &HFF first, so keys shorter than 16 bytes are padded with &HFF:
        ' the old key at 2-17, the new key at 18-33.
        memset(in_buf, 2, 255, 34)
        Array.Copy(OldKey, 0, in_buf, 2, OldKeyLen)
        Array.Copy(NewKey, 0, in_buf, 18, NewKeyLen)
        ' The reply's status is in bytes 0-1 and the verification code in bytes 2-9.
        ret = HanldetransferEx(in_buf, 33, out_buf, 10, Path)
        OutVerfCode = ByteArrayToHexStringEx(out_buf, 8, 2)
        Return ret
    End Function

    ''' <summary>
    ''' Copies the low size bytes of InData in BitConverter's byte order, which is little-endian on
    ''' Windows x86 and x64. NT_SetVar and NT_GetVar use it for 2-byte addresses.
    ''' </summary>
    Private Sub Dword2Buf(ByVal Buf() As Byte, ByVal pos As Integer, ByVal InData As Integer, ByVal size As Integer)
        Array.Copy(BitConverter.GetBytes(InData), 0, Buf, pos, size)
    End Sub

    ''' <summary>
    ''' Sends CLOSE_KEY under the lock.
    ''' </summary>
    Public Function CloseKey(ByVal InPath As String) As Integer
        Dim mysem As IntPtr
        Dim ret As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)
        ret = NT_CloseKey(InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    Private Function NT_CloseKey(ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = CLOSE_KEY
        Return HanldetransferEx(in_buf, 1, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Finds the pos-th device, in enumeration order, that accepts OpenKey with VerfCode. Each
    ''' candidate is closed again with CloseKey right after the attempt. The loop ends only through
    ''' a return: success, or FindPort's error once the devices run out.
    ''' </summary>
    Public Function FindD8(ByVal pos As Integer, ByVal VerfCode As String, ByRef KeyPath As String) As Integer
        Dim i As Integer = 0
        Dim count As Integer = 0
        Dim ret As Integer

        While True
            ret = FindPort(CShort(i), KeyPath)
            If ret <> 0 Then
                Return ret
            End If
            ret = OpenKey(VerfCode, KeyPath)
            CloseKey(KeyPath)
            If ret = 0 Then
                If pos = count Then
                    Return 0
                End If
                count = count + 1
            End If
            i = i + 1
        End While
    End Function

    ''' <summary>
    ''' Runs a named function on the device. The name plus a zero terminator must fit in 25, counted
    ''' in .NET characters. Waits at most 65535 ms for the lock.
    ''' </summary>
    Public Function RunFuntion(ByVal FunctionName As String, ByVal InPath As String) As Integer
        Dim FunNameLen As Integer = FunctionName.Length + 1
        Dim mysem As IntPtr
        Dim ret As Integer

        If FunNameLen > MAX_FUNNAME Then
            Return FUNCTION_LENGTH_NAME_MORE_THEN_25
        End If

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, 65535)
        ret = NT_RunFun(FunctionName, FunNameLen, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H82 with the name's ANSI bytes from index 2. 1 + FunNameLen covers indexes 1
    ''' through the terminator, which stays 0 from the array's initialization.
    ''' </summary>
    Private Function NT_RunFun(ByVal FunctionName As String, ByVal FunNameLen As Integer, ByVal Path As String) As Integer
        Dim NameBuf() As Byte = System.Text.Encoding.Default.GetBytes(FunctionName)
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = RUN_FUNCTION
        Array.Copy(NameBuf, 0, in_buf, 2, NameBuf.Length)
        Return HanldetransferEx(in_buf, 1 + FunNameLen, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Opens the key with a verification code of up to 16 hex digits (8 bytes), the form
    ''' SetDownLodKey returns.
    ''' </summary>
    Public Function OpenKey(ByVal VerfCode As String, ByVal InPath As String) As Integer
        Dim mysem As IntPtr
        Dim ret As Integer

        If VerfCode.Length > MAX_KEY_LEN Then
            Return OVER_KEY_LEN
        End If

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, 65535)
        ret = NT_OpenKey(VerfCode, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Parses the hex code into indexes 2 onward. 17 covers indexes 1-17, the command plus 16
    ''' bytes, with unused bytes left 0.
    ''' </summary>
    Private Function NT_OpenKey(ByVal VerfCode As String, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = OPEN_KEY
        HexStringToByteArrayEx(VerfCode, in_buf, 2)
        Return HanldetransferEx(in_buf, 17, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Writes BufLen bytes into device memory starting at MemBeginPos, in chunks of 249 under one
    ''' lock. The device address advances with the buffer position, and the loop stops at the first
    ''' error.
    ''' </summary>
    Public Function SetVar(ByVal Buf() As Byte, ByVal MemBeginPos As Integer, ByVal BufLen As Integer, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim mysem As IntPtr
        Dim pos As Integer
        Dim len As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        pos = 0
        While pos < BufLen
            len = BufLen - pos
            If len > TRANSFER_VAR_SIZE Then
                len = TRANSFER_VAR_SIZE
            End If
            ret = NT_SetVar(Buf, pos, MemBeginPos, CByte(len), InPath)
            If ret <> 0 Then
                Exit While
            End If
            pos = pos + TRANSFER_VAR_SIZE
            MemBeginPos = MemBeginPos + TRANSFER_VAR_SIZE
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H84, a 2-byte little-endian address at 2-3, the length at 4, a zero at 5 and
    ''' data from 6. Six header bytes plus 249 fill the 255-byte buffer.
    ''' </summary>
    Private Function NT_SetVar(ByVal Buf() As Byte, ByVal pos As Integer, ByVal MemBeginPos As Integer, ByVal BufLen As Byte, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = SET_VAR
        Dword2Buf(in_buf, 2, MemBeginPos, 2)
        in_buf(4) = BufLen
        in_buf(5) = 0
        Array.Copy(Buf, pos, in_buf, 6, BufLen)
        Return HanldetransferEx(in_buf, 5 + BufLen, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Reads OutBufLen bytes of device memory from MemBeginPos into OutBuf, 249 bytes per request,
    ''' stopping at the first error.
    ''' </summary>
    Public Function GetVar(ByVal OutBuf() As Byte, ByVal MemBeginPos As Integer, ByVal OutBufLen As Integer, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim mysem As IntPtr
        Dim pos As Integer
        Dim len As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        pos = 0
        While pos < OutBufLen
            len = OutBufLen - pos
            If len > TRANSFER_VAR_SIZE Then
                len = TRANSFER_VAR_SIZE
            End If
            ret = NT_GetVar(OutBuf, pos, MemBeginPos, CByte(len), InPath)
            If ret <> 0 Then
                Exit While
            End If
            pos = pos + TRANSFER_VAR_SIZE
            MemBeginPos = MemBeginPos + TRANSFER_VAR_SIZE
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Requests OutBufLen bytes with the same header as NT_SetVar. The reply carries the status at
    ''' 0-1 and data from index 2, which is copied to OutBuf(pos) even if the transfer failed.
    ''' </summary>
    Private Function NT_GetVar(ByVal OutBuf() As Byte, ByVal pos As Integer, ByVal MemBeginPos As Integer, ByVal OutBufLen As Byte, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte
        Dim ret As Integer

        in_buf(1) = GET_VAR
        Dword2Buf(in_buf, 2, MemBeginPos, 2)
        in_buf(4) = OutBufLen
        in_buf(5) = 0
        ret = HanldetransferEx(in_buf, 5, out_buf, 2 + OutBufLen, Path)
        Array.Copy(out_buf, 2, OutBuf, pos, OutBufLen)
        Return ret
    End Function

    ''' <summary>
    ''' Sends InLen parameter bytes in chunks of 251 under one lock.
    ''' </summary>
    Public Function SetApiParam(ByVal Buf() As Byte, ByVal InLen As Integer, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim mysem As IntPtr
        Dim pos As Integer
        Dim len As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        pos = 0
        While pos < InLen
            len = InLen - pos
            If len > GETDATA_BUF_SIZE Then
                len = GETDATA_BUF_SIZE
            End If
            ret = NT_SetApiParam(Buf, pos, CByte(len), InPath)
            If ret <> 0 Then
                Exit While
            End If
            pos = pos + GETDATA_BUF_SIZE
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H8B, the length at index 2 and data from 3; 3 + 251 ends at index 253.
    ''' </summary>
    Private Function NT_SetApiParam(ByVal Buf() As Byte, ByVal pos As Integer, ByVal BufLen As Byte, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = SET_API_PARAM
        in_buf(2) = BufLen
        Array.Copy(Buf, pos, in_buf, 3, BufLen)
        Return HanldetransferEx(in_buf, 2 + BufLen, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Calls NT_GetApiParam until the device reports a nonzero length or an error occurs. Waits at
    ''' most 65535 ms for the lock.
    ''' </summary>
    Public Function GetApiParam(ByVal OutBuf() As Byte, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim OutLen As Byte = 0
        Dim pos As Integer = 0
        Dim mysem As IntPtr

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, 65535)

        While OutLen = 0
            ret = NT_GetApiParam(OutBuf, pos, OutLen, InPath)
            pos = pos + GETDATA_BUF_SIZE
            If ret <> 0 Then
                Exit While
            End If
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Reads a full 255-byte reply, with the length at index 2 and data from 3. When the length is
    ''' 0, 251 bytes are copied instead, so OutBuf needs at least 251 elements.
    ''' </summary>
    Private Function NT_GetApiParam(ByVal OutBuf() As Byte, ByVal pos As Integer, ByRef OutLen As Byte, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte
        Dim ret As Integer

        in_buf(1) = GET_API_PARAM
        ret = HanldetransferEx(in_buf, 1, out_buf, 255, Path)
        OutLen = out_buf(2)
        If OutLen > 0 Then
            Array.Copy(out_buf, 3, OutBuf, 0, OutLen)
        Else
            Array.Copy(out_buf, 3, OutBuf, 0, GETDATA_BUF_SIZE)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H8D: a 2-byte address at 2, the length at 4, the 8-character HKey and LKey at 5
    ''' and 14 (9 bytes apart), then data from 23. 22 + len covers indexes 1 through the last data
    ''' byte.
    ''' </summary>
    Private Function NT_WriteEprom(ByVal InBuf() As Byte, ByVal pos As UInteger, ByVal Addr As UInteger, ByVal len As Byte, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = WRITE_NEW_EPROM
        Covert.var2Buf(in_buf, 2, Addr, 2)
        in_buf(4) = len
        Covert.var2Buf(in_buf, 5, HKey, Covert.INFINITE)
        Covert.var2Buf(in_buf, 14, LKey, Covert.INFINITE)
        Array.Copy(InBuf, CLng(pos), in_buf, 23L, CLng(len))
        Return HanldetransferEx(in_buf, 22 + len, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Writes len bytes of device memory at Addr in chunks of 232. Both keys are padded to 8
    ''' characters first, and the lock is held across all chunks.
    ''' </summary>
    Public Function WriteEprom(ByVal InBuf() As Byte, ByVal Addr As UInteger, ByVal len As UInteger, ByVal HKey As String, ByVal LKey As String, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim HKey8 As String = ""
        Dim LKey8 As String = ""
        Dim mysem As IntPtr
        Dim pos As UInteger
        Dim tmplen As UInteger

        CovertPwd8(HKey, HKey8)
        CovertPwd8(LKey, LKey8)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        pos = 0
        While pos < len
            tmplen = len - pos
            If tmplen > NEW_EPROM_TRANSFER_SIZE Then
                tmplen = NEW_EPROM_TRANSFER_SIZE
            End If
            ret = NT_WriteEprom(InBuf, pos, Addr + pos, CByte(tmplen), HKey8, LKey8, InPath)
            If ret <> 0 Then
                Exit While
            End If
            pos = pos + NEW_EPROM_TRANSFER_SIZE
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Same header as NT_WriteEprom, with command &amp;H8E and no data. The reply's data start at
    ''' index 2 and are copied to OutBuf(pos) even on error.
    ''' </summary>
    Private Function NT_ReadEprom(ByVal OutBuf() As Byte, ByVal pos As UInteger, ByVal Addr As UInteger, ByVal len As Byte, ByVal HKey As String, ByVal LKey As String, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte
        Dim ret As Integer

        in_buf(1) = READ_NEW_EPROM
        Covert.var2Buf(in_buf, 2, Addr, 2)
        in_buf(4) = len
        Covert.var2Buf(in_buf, 5, HKey, Covert.INFINITE)
        Covert.var2Buf(in_buf, 14, LKey, Covert.INFINITE)
        ret = HanldetransferEx(in_buf, 22, out_buf, 2 + len, Path)
        Array.Copy(out_buf, 2L, OutBuf, CLng(pos), CLng(len))
        Return ret
    End Function

    ''' <summary>
    ''' Reads len bytes from Addr into OutBuf in chunks of 232, with the same key padding and
    ''' locking as WriteEprom.
    ''' </summary>
    Public Function ReadEprom(ByVal OutBuf() As Byte, ByVal Addr As UInteger, ByVal len As UInteger, ByVal HKey As String, ByVal LKey As String, ByVal InPath As String) As Integer
        Dim ret As Integer = 0
        Dim HKey8 As String = ""
        Dim LKey8 As String = ""
        Dim mysem As IntPtr
        Dim pos As UInteger
        Dim tmplen As UInteger

        CovertPwd8(HKey, HKey8)
        CovertPwd8(LKey, LKey8)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)

        pos = 0
        While pos < len
            tmplen = len - pos
            If tmplen > NEW_EPROM_TRANSFER_SIZE Then
                tmplen = NEW_EPROM_TRANSFER_SIZE
            End If
            ret = NT_ReadEprom(OutBuf, pos, Addr + pos, CByte(tmplen), HKey8, LKey8, InPath)
            If ret <> 0 Then
                Exit While
            End If
            pos = pos + NEW_EPROM_TRANSFER_SIZE
        End While

        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Sets the read password through command &amp;H8F with flag 0; the old write password
    ''' authenticates it.
    ''' </summary>
    Public Function NewSetReadPassword(ByVal OldWriteHKey As String, ByVal OldWriteLKey As String, ByVal NewHKey As String, ByVal NewLKey As String, ByVal InPath As String) As Integer
        Return Sub_SetPwd_28K(False, OldWriteHKey, OldWriteLKey, NewHKey, NewLKey, InPath)
    End Function

    ''' <summary>
    ''' Same as NewSetReadPassword but with flag 1, which sets the write password.
    ''' </summary>
    Public Function NewSetWritePassword(ByVal OldWriteHKey As String, ByVal OldWriteLKey As String, ByVal NewHKey As String, ByVal NewLKey As String, ByVal InPath As String) As Integer
        Return Sub_SetPwd_28K(True, OldWriteHKey, OldWriteLKey, NewHKey, NewLKey, InPath)
    End Function

    ''' <summary>
    ''' Pads all four keys to 8 characters, then runs NT_SetPwd_28K under the lock.
    ''' </summary>
    Private Function Sub_SetPwd_28K(ByVal IsSetWritePwd As Boolean, ByVal OldWriteHKey As String, ByVal OldWriteLKey As String, ByVal NewHKey As String, ByVal NewLKey As String, ByVal InPath As String) As Integer
        Dim OldHKey8 As String = ""
        Dim OldLKey8 As String = ""
        Dim NewHKey8 As String = ""
        Dim NewLKey8 As String = ""
        Dim mysem As IntPtr
        Dim ret As Integer

        CovertPwd8(OldWriteHKey, OldHKey8)
        CovertPwd8(OldWriteLKey, OldLKey8)
        CovertPwd8(NewHKey, NewHKey8)
        CovertPwd8(NewLKey, NewLKey8)

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)
        ret = NT_SetPwd_28K(IsSetWritePwd, OldHKey8, OldLKey8, NewHKey8, NewLKey8, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Command &amp;H8F, the write/read flag at index 2, and four 8-character keys at 3, 12, 21 and
    ''' 30, 9 bytes apart. 38 covers indexes 1-38, ending with the eighth character of NewLKey.
    ''' </summary>
    Private Function NT_SetPwd_28K(ByVal IsSetWritePwd As Boolean, ByVal OldWriteHKey As String, ByVal OldWriteLKey As String, ByVal NewHKey As String, ByVal NewLKey As String, ByVal Path As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = SET_PWD
        in_buf(2) = 0
        If IsSetWritePwd Then
            in_buf(2) = 1
        End If
        Covert.var2Buf(in_buf, 3, OldWriteHKey, Covert.INFINITE)
        Covert.var2Buf(in_buf, 12, OldWriteLKey, Covert.INFINITE)
        Covert.var2Buf(in_buf, 21, NewHKey, Covert.INFINITE)
        Covert.var2Buf(in_buf, 30, NewLKey, Covert.INFINITE)
        Return HanldetransferEx(in_buf, 38, out_buf, 2, Path)
    End Function

    ''' <summary>
    ''' Serialized read of the function version.
    ''' </summary>
    Public Function GetFuncVer(ByRef Version As Integer, ByVal InPath As String) As Integer
        Dim mysem As IntPtr
        Dim ret As Integer

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)
        ret = NT_GetFunctionVersion(Version, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        Return ret
    End Function

    ''' <summary>
    ''' Sends Cmd_GETFUNCVER and takes the version from reply byte 1. A nonzero byte 0 is returned
    ''' as a negative code by subtracting 256, so &amp;HFE gives -2; HanldetransferEx's own result
    ''' is not used.
    ''' </summary>
    Private Function NT_GetFunctionVersion(ByRef FunctionVersion As Integer, ByVal InPath As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte

        in_buf(1) = Cmd_GETFUNCVER
        HanldetransferEx(in_buf, 1, out_buf, 2, InPath)
        FunctionVersion = out_buf(1)
        If out_buf(0) <> 0 Then
            Return out_buf(0) - 256
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Shared path for the license commands. It checks that the device opens, builds the command at
    ''' index 1 with Inlen bytes of Inbuf from index 2, and runs HanldetransferEx under the lock,
    ''' asking for Outlen data bytes after the 2 status bytes. Inbuf and OutData may be Nothing when
    ''' their length is 0. Returns the device status.
    ''' </summary>
    Private Function GetBufCarryData(ByVal Cmd As Byte, ByVal Inbuf() As Byte, ByVal Inlen As Integer, ByVal OutData() As Byte, ByVal Outlen As Integer, ByVal InPath As String) As Integer
        Dim in_buf(254) As Byte
        Dim out_buf(254) As Byte
        Dim hUsbDevice As Integer
        Dim mysem As IntPtr
        Dim ret As Integer

        If OpenMydivece(hUsbDevice, InPath) <> 0 Then
            Return -92
        End If
        ' This existence check runs before the lock is taken; HanldetransferEx opens the device
        ' again for the transfer.
        CloseHandle(hUsbDevice)

        in_buf(1) = Cmd
        If Inlen > 0 Then
            Array.Copy(Inbuf, 0, in_buf, 2, Inlen)
        End If

        mysem = CreateSemaphore(0, 1, 1, "ex_sim")
        WaitForSingleObject(mysem, INFINITE)
        ret = HanldetransferEx(in_buf, Inlen + 1, out_buf, Outlen + 2, InPath)
        ReleaseSemaphore(mysem, 1, 0)
        CloseHandle(mysem)

        If Outlen > 0 Then
            Array.Copy(out_buf, 2, OutData, 0, Outlen)
        End If

        Return ret
    End Function

    Private Function GetBufNoCarry(ByVal Cmd As Byte, ByVal OutData() As Byte, ByVal len As Integer, ByVal InPath As String) As Integer
        Return GetBufCarryData(Cmd, Nothing, 0, OutData, len, InPath)
    End Function

    ''' <summary>
    ''' Reads 6 bytes: the year is 2000 plus byte 0, the month is byte 1 and the day byte 2.
    ''' </summary>
    Public Function GetLimitDate(ByRef Year As Integer, ByRef Month As Byte, ByRef Day As Byte, ByVal InPath As String) As Integer
        Dim buf(5) As Byte
        Dim ret As Integer

        ret = GetBufNoCarry(GET_LIMIT_DATE, buf, 6, InPath)
        Year = 2000 + buf(0)
        Month = buf(1)
        Day = buf(2)
        Return ret
    End Function

    ''' <summary>
    ''' Reads a 2-byte user ID and converts it with Covert.buf2Var.
    ''' </summary>
    Public Function GetUserID(ByRef UserID As UShort, ByVal InPath As String) As Integer
        Dim buf(1) As Byte
        Dim ret As Integer

        ret = GetBufNoCarry(GET_USER_ID, buf, 2, InPath)
        Covert.buf2Var(UserID, buf, 0)
        Return ret
    End Function

    Public Function GetLeaveNumber(ByRef LeaveNumber As UShort, ByVal InPath As String) As Integer
        Dim buf(1) As Byte
        Dim ret As Integer

        ret = GetBufNoCarry(GET_LEAVE_NUMBER, buf, 2, InPath)
        Covert.buf2Var(LeaveNumber, buf, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Sends CurDate's bytes in the default ANSI code page, with CurDate.Length as the count, and
    ''' reads a 4-byte day count.
    ''' </summary>
    Public Function GetLeaveDays(ByRef LeaveDay As Integer, ByVal CurDate As String, ByVal InPath As String) As Integer
        Dim buf(3) As Byte
        Dim ret As Integer

        ret = GetBufCarryData(GET_LEAVE_DAYS, System.Text.Encoding.Default.GetBytes(CurDate), CurDate.Length, buf, 4, InPath)
        Covert.buf2Var(LeaveDay, buf, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Sends a flag byte (1 to add) followed by MacAddr from index 1; the length sent is 1 +
    ''' MacAddr.Length + 1. Returns the first data byte of the reply, not the transfer status.
    ''' Addresses of 199 or more characters give OVER_BIND_SIZE.
    ''' </summary>
    Public Function CheckBind(ByVal bIsAdd As Boolean, ByVal MacAddr As String, ByVal InPath As String) As Integer
        Dim in_buf(MAX_BIND_MAC_SIZE - 1) As Byte
        Dim out_buf(1) As Byte

        in_buf(0) = 0
        If bIsAdd Then
            in_buf(0) = 1
        End If

        If MacAddr.Length + 1 >= MAX_BIND_MAC_SIZE Then
            Return OVER_BIND_SIZE
        End If

        Covert.var2Buf(in_buf, 1, MacAddr, Covert.INFINITE)
        GetBufCarryData(CHECK_BIND, in_buf, 1 + MacAddr.Length + 1, out_buf, 1, InPath)
        Return out_buf(0)
    End Function

    ''' <summary>
    ''' Sends CHECK_NUMBER with no data and returns the device status.
    ''' </summary>
    Public Function CheckNumber(ByVal InPath As String) As Integer
        Return GetBufNoCarry(CHECK_NUMBER, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Sends CHECK_DATE with the date's ANSI bytes and returns the device status.
    ''' </summary>
    Public Function CheckDate(ByVal InDate As String, ByVal InPath As String) As Integer
        Return GetBufCarryData(CHECK_DATE, System.Text.Encoding.Default.GetBytes(InDate), InDate.Length, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Builds the 16-byte cipher key from a text key: every byte starts as &amp;HFF, then up to 16
    ''' ANSI bytes of Key are copied over them.
    ''' </summary>
    Private Sub CopyKeyToBuf(ByVal KeyBuf() As Byte, ByVal Key As String)
        Dim i As Integer

        For i = 0 To 15
            KeyBuf(i) = &HFF
        Next

        If Key.Length > MAX_KEY_LEN Then
            CopyStringToByte(KeyBuf, Key, MAX_KEY_LEN)
        Else
            CopyStringToByte(KeyBuf, Key, Key.Length)
        End If
    End Sub

    ''' <summary>
    ''' Encrypts one 8-byte block with a 16-byte binary key. Bytes 0-7 become k(0)-k(1) and bytes
    ''' 8-15 become k(2)-k(3), then the same rounds as Encode run. b and outb may be the same array.
    ''' </summary>
    Public Sub EncBySoft(ByVal b() As Byte, ByVal outb() As Byte, ByVal KeyBuf() As Byte)
        Dim v(2) As Long
        Dim k(4) As Long

        ByteToLong(k, KeyBuf)
        ByteToLongEx(k, 2, KeyBuf, 8)
        ByteToLong(v, b)
        sub_Encode(v, k)
        LongToByte(v, outb)
    End Sub

    ''' <summary>
    ''' Encrypts the 8-byte authorization block in place with the text key and sends it as Cmd's
    ''' 8-byte payload.
    ''' </summary>
    Private Function SubAuth(ByVal Cmd As Byte, ByVal Buf() As Byte, ByVal Key As String, ByVal InPath As String) As Integer
        Dim KeyBuf(MAX_KEY_LEN - 1) As Byte

        CopyKeyToBuf(KeyBuf, Key)
        EncBySoft(Buf, Buf, KeyBuf)
        Return GetBufCarryData(Cmd, Buf, 8, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Fills an 8-byte date authorization: the user ID at 0-1, the current year, month and day at
    ''' 2-4, and the limit year, month and day at 5-7. Years above 2000 are stored as offsets from
    ''' 2000.
    ''' </summary>
    Private Sub SubMakeDateAuth(ByVal CurYear As Integer, ByVal CurMonth As Byte, ByVal CurDay As Byte, ByVal LimitYear As Integer, ByVal LimitMonth As Byte, ByVal LimitDay As Byte, ByVal UserID As UShort, ByVal OutBuf() As Byte)
        If CurYear > 2000 Then
            CurYear = CurYear - 2000
        End If
        If LimitYear > 2000 Then
            LimitYear = LimitYear - 2000
        End If

        Covert.var2Buf(OutBuf, 0, UserID, 2)
        OutBuf(2) = CByte(CurYear)
        OutBuf(3) = CurMonth
        OutBuf(4) = CurDay
        OutBuf(5) = CByte(LimitYear)
        OutBuf(6) = LimitMonth
        OutBuf(7) = LimitDay
    End Sub

    ''' <summary>
    ''' Builds a date authorization and sends it encrypted with SET_DATE_AUTH.
    ''' </summary>
    Public Function DateAuth(ByVal CurYear As UShort, ByVal CurMonth As Byte, ByVal CurDay As Byte, ByVal LimitYear As UShort, ByVal LimitMonth As Byte, ByVal LimitDay As Byte, ByVal UserID As UShort, ByVal Key As String, ByVal InPath As String) As Integer
        Dim buf(7) As Byte

        SubMakeDateAuth(CurYear, CurMonth, CurDay, LimitYear, LimitMonth, LimitDay, UserID, buf)
        Return SubAuth(SET_DATE_AUTH, buf, Key, InPath)
    End Function

    ''' <summary>
    ''' Fills a number authorization: the user ID at 0-1 with its two bytes swapped after
    ''' Covert.var2Buf, byte 2 left 0, and Number at 3-4.
    ''' </summary>
    Private Sub SubMakeNumberAuth(ByVal Number As UShort, ByVal UserID As UShort, ByVal OutBuf() As Byte)
        Dim tmp As Byte

        Covert.var2Buf(OutBuf, 0, UserID, 2)
        tmp = OutBuf(0)
        OutBuf(0) = OutBuf(1)
        OutBuf(1) = tmp
        Covert.var2Buf(OutBuf, 3, Number, 2)
    End Sub

    ''' <summary>
    ''' Builds a number authorization and sends it encrypted with SET_NUMBER_AUTH.
    ''' </summary>
    Public Function NumberAuth(ByVal Number As UShort, ByVal UserID As UShort, ByVal Key As String, ByVal InPath As String) As Integer
        Dim buf(7) As Byte

        SubMakeNumberAuth(Number, UserID, buf)
        Return SubAuth(SET_NUMBER_AUTH, buf, Key, InPath)
    End Function

    ''' <summary>
    ''' Builds a bind authorization and sends it encrypted with SET_BIND_AUTH.
    ''' </summary>
    Public Function BindAuth(ByVal bReBind As Boolean, ByVal BindCount As Byte, ByVal UserID As UShort, ByVal Key As String, ByVal InPath As String) As Integer
        Dim buf(7) As Byte

        SubMakeBindAuth(bReBind, BindCount, UserID, buf)
        Return SubAuth(SET_BIND_AUTH, buf, Key, InPath)
    End Function

    ''' <summary>
    ''' Reads 2 bytes: the bind limit and the number already bound.
    ''' </summary>
    Public Function GetBindInfo(ByRef LimitBindCount As Byte, ByRef AlreadyBindCount As Byte, ByVal InPath As String) As Integer
        Dim buf(1) As Byte
        Dim ret As Integer

        ret = GetBufNoCarry(GET_BIND_INFO, buf, 2, InPath)
        LimitBindCount = buf(0)
        AlreadyBindCount = buf(1)
        Return ret
    End Function

    ''' <summary>
    ''' Encrypts an authorization block in place with the text key and returns it as 16 hex digits,
    ''' the form UpdateAuth accepts.
    ''' </summary>
    Private Sub SubMakeAuth(ByVal Buf() As Byte, ByVal Key As String, ByRef OutAuth As String)
        Dim KeyBuf(MAX_KEY_LEN - 1) As Byte

        CopyKeyToBuf(KeyBuf, Key)
        EncBySoft(Buf, Buf, KeyBuf)
        OutAuth = ByteArrayToHexString(Buf, 8)
    End Sub

    ''' <summary>
    ''' Fills a bind authorization: the swapped user ID at 0-1, 1 at index 2, BindCount at 3 and the
    ''' rebind flag at 4.
    ''' </summary>
    Private Sub SubMakeBindAuth(ByVal bReBind As Boolean, ByVal BindCount As Byte, ByVal UserID As UShort, ByVal OutBuf() As Byte)
        Dim tmp As Byte

        Covert.var2Buf(OutBuf, 0, UserID, 2)
        tmp = OutBuf(0)
        OutBuf(0) = OutBuf(1)
        OutBuf(1) = tmp
        OutBuf(2) = 1
        OutBuf(3) = BindCount
        OutBuf(4) = 0
        If bReBind Then
            OutBuf(4) = 1
        End If
    End Sub

    ''' <summary>
    ''' Builds a bind authorization and encrypts it through SubMakeAuth.
    ''' </summary>
    Public Sub MakeBindAuth(ByVal bReBind As Boolean, ByVal BindCount As Byte, ByVal UserID As UShort, ByVal Key As String, ByVal OutAuth As String)
        Dim buf(7) As Byte

        SubMakeBindAuth(bReBind, BindCount, UserID, buf)
        SubMakeAuth(buf, Key, OutAuth)
    End Sub

    ''' <summary>
    ''' Builds a number authorization and encrypts it through SubMakeAuth.
    ''' </summary>
    Public Sub MakeNumberAuth(ByVal Number As UShort, ByVal UserID As UShort, ByVal Key As String, ByVal OutAuth As String)
        Dim buf(7) As Byte

        SubMakeNumberAuth(Number, UserID, buf)
        SubMakeAuth(buf, Key, OutAuth)
    End Sub

    ''' <summary>
    ''' Builds a date authorization, encrypts it, and returns it as hex in OutAuth.
    ''' </summary>
    Public Sub MakeDateAuth(ByVal CurYear As UShort, ByVal CurMonth As Byte, ByVal CurDay As Byte, ByVal LimitYear As UShort, ByVal LimitMonth As Byte, ByVal LimitDay As Byte, ByVal UserID As UShort, ByVal Key As String, ByRef OutAuth As String)
        Dim buf(7) As Byte

        SubMakeDateAuth(CurYear, CurMonth, CurDay, LimitYear, LimitMonth, LimitDay, UserID, buf)
        SubMakeAuth(buf, Key, OutAuth)
    End Sub

    ''' <summary>
    ''' Applies an authorization made by the Make functions. Flag 0, 1 or 2 selects SET_NUMBER_AUTH,
    ''' SET_BIND_AUTH or SET_DATE_AUTH (&amp;H76 + Flag), and the 16 hex digits become the 8-byte
    ''' payload.
    ''' </summary>
    Public Function UpdateAuth(ByVal Flag As Byte, ByVal Auth As String, ByVal InPath As String) As Integer
        Dim buf(7) As Byte

        HexStringToByteArray(Auth, buf)
        Flag = CByte(Flag + SET_NUMBER_AUTH)
        Return GetBufCarryData(Flag, buf, 8, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Asks for the byte size of a dynamic item. It sends a 4-byte memory address and a 2-byte
    ''' index (-1 for the whole item, n for the n-th string), and a 2-byte size comes back.
    ''' </summary>
    Private Function GetDyDataSize(ByVal MemAddr As UInteger, ByVal index As Short, ByRef OutSize As UShort, ByVal InPath As String) As Integer
        Dim in_buf(GETDYDATASIZE_LEN) As Byte
        Dim out_buf(D8_USHORT_SIZE) As Byte
        Dim ret As Integer

        Covert.var2Buf(in_buf, 0, MemAddr, UINT32_SIZE)
        Covert.var2Buf(in_buf, UINT32_SIZE, index, D8_SHORT_SIZE)
        ret = GetBufCarryData(GET_DY_DATA_SIZE, in_buf, GETDYDATASIZE_LEN, out_buf, D8_USHORT_SIZE, InPath)
        Covert.buf2Var(OutSize, out_buf, 0)
        Return ret
    End Function

    ''' <summary>
    ''' Reads DataSize bytes of a dynamic item starting at byte pos by sending the address, index
    ''' and pos (8 bytes), then copies them to OutBuf(pos).
    ''' </summary>
    Private Function SubGetDyDataValueByMemAddr(ByVal MemAddr As UInteger, ByVal index As Short, ByVal pos As UShort, ByVal OutBuf() As Byte, ByVal DataSize As UShort, ByVal InPath As String) As Integer
        Dim in_buf(GETDYDATA_LEN) As Byte
        Dim out_buf(255) As Byte
        Dim ret As Integer

        Covert.var2Buf(in_buf, 0, MemAddr, UINT32_SIZE)
        Covert.var2Buf(in_buf, 4, index, D8_SHORT_SIZE)
        Covert.var2Buf(in_buf, 6, pos, D8_USHORT_SIZE)
        ret = GetBufCarryData(GET_DY_DATA_VALUE, in_buf, GETDYDATA_LEN, out_buf, DataSize, InPath)
        Array.Copy(out_buf, 0, OutBuf, CInt(pos), CInt(DataSize))
        Return ret
    End Function

    ''' <summary>
    ''' Reads a dynamic item in pieces of up to 128 bytes, advancing pos by 128 each time. Example:
    ''' 300 bytes are read as 128 at 0, 128 at 128 and 44 at 256.
    ''' </summary>
    Private Function GetDyValue(ByVal MemAddr As UInteger, ByVal index As Short, ByVal OutBuf() As Byte, ByVal InDataSize As UShort, ByVal InPath As String) As Integer
        Dim LeaveSize As Integer = InDataSize
        Dim pos As UShort = 0
        Dim ret As Integer

        While LeaveSize > 0
            Dim size As UShort = MAX_ENCLEN
            If LeaveSize < MAX_ENCLEN Then
                size = CUShort(LeaveSize)
            End If
            ret = SubGetDyDataValueByMemAddr(MemAddr, index, pos, OutBuf, size, InPath)
            If ret <> 0 Then
                Return ret
            End If
            pos = CUShort(pos + MAX_ENCLEN)
            LeaveSize = LeaveSize - MAX_ENCLEN
        End While

        Return 0
    End Function

    ''' <summary>
    ''' Reads a whole byte array: its size first, then a new array of exactly that size filled by
    ''' GetDyValue. A size of 0 gives an empty array.
    ''' </summary>
    Public Function GetDyArr(ByVal MemAddr As UInteger, ByRef OutBuf() As Byte, ByVal InPath As String) As Integer
        Dim size As UShort = 0
        Dim ret As Integer

        ret = GetDyDataSize(MemAddr, -1, size, InPath)
        If ret <> 0 Then
            Return ret
        End If

        OutBuf = New Byte(size - 1) {}
        Return GetDyValue(MemAddr, -1, OutBuf, size, InPath)
    End Function

    ''' <summary>
    ''' Turns bytes into a string through the ANSI copy, ending at the first zero byte.
    ''' </summary>
    Private Function Buf2String(ByVal buf() As Byte) As String
        Dim i As Integer
        Dim strbuilder As New System.Text.StringBuilder("", buf.Length)

        For i = 1 To buf.Length
            strbuilder.Append(0)
        Next
        CopyByteToString(strbuilder, buf, buf.Length)
        Return strbuilder.ToString()
    End Function

    ''' <summary>
    ''' Reads a string stored by SetDyString; the stored terminator ends it.
    ''' </summary>
    Public Function GetDyString(ByVal MemAddr As UInteger, ByRef OutString As String, ByVal InPath As String) As Integer
        Dim buf() As Byte = Nothing
        Dim ret As Integer

        ret = GetDyArr(MemAddr, buf, InPath)
        If ret <> 0 Then
            Return ret
        End If

        OutString = Buf2String(buf)
        Return 0
    End Function

    ''' <summary>
    ''' Reads a string array stored by SetDyArrString. Index -1 holds 2 bytes per string, so its
    ''' size halved is the count. Each string's size and bytes are then read by index.
    ''' </summary>
    Public Function GetDyArrString(ByVal MemAddr As UInteger, ByRef OutString() As String, ByVal InPath As String) As Integer
        Dim count As UShort = 0
        Dim i As Integer
        Dim ret As Integer

        ret = GetDyDataSize(MemAddr, -1, count, InPath)
        If ret <> 0 Then
            Return ret
        End If

        count = CUShort(count / 2)
        OutString = New String(count - 1) {}
        For i = 0 To count - 1
            Dim size As UShort = 0
            Dim buf() As Byte

            ret = GetDyDataSize(MemAddr, CShort(i), size, InPath)
            If ret <> 0 Then
                Return ret
            End If
            ' One element more than size, so a zero always follows the bytes read and Buf2String
            ' finds a terminator.
            buf = New Byte(size) {}
            ret = GetDyValue(MemAddr, CShort(i), buf, size, InPath)
            If ret <> 0 Then
                Return ret
            End If
            OutString(i) = Buf2String(buf)
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Writes DataSize bytes after an 8-byte header of address, index and size; 8 + 128 fits the
    ''' 256-byte buffer.
    ''' </summary>
    Private Function SubSetDyDataValueByMemAddr(ByVal MemAddr As UInteger, ByVal index As Short, ByVal InBuf() As Byte, ByVal DataSize As UShort, ByVal InPath As String) As Integer
        Dim in_buf(255) As Byte

        Covert.var2Buf(in_buf, 0, MemAddr, UINT32_SIZE)
        Covert.var2Buf(in_buf, 4, index, D8_SHORT_SIZE)
        Covert.var2Buf(in_buf, 6, DataSize, D8_USHORT_SIZE)
        Array.Copy(InBuf, 0, in_buf, 8, CInt(DataSize))
        Return GetBufCarryData(SET_DY_DATA_VALUE, in_buf, 8 + DataSize, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Writes a dynamic item in pieces of up to 128 bytes, stopping at the first error.
    ''' </summary>
    Private Function SetDyValue(ByVal MemAddr As UInteger, ByVal index As Short, ByVal InBuf() As Byte, ByVal InDataSize As UShort, ByVal InPath As String) As Integer
        Dim LeaveSize As Integer = InDataSize
        Dim ret As Integer

        While LeaveSize > 0
            Dim size As UShort = MAX_ENCLEN
            If LeaveSize < MAX_ENCLEN Then
                size = CUShort(LeaveSize)
            End If
            ret = SubSetDyDataValueByMemAddr(MemAddr, index, InBuf, size, InPath)
            If ret <> 0 Then
                Return ret
            End If
            LeaveSize = LeaveSize - MAX_ENCLEN
        End While

        Return 0
    End Function

    ''' <summary>
    ''' Sends CLEAR_DY with the start address placed as 4 bytes in the buffer and a payload length
    ''' of 2.
    ''' </summary>
    Public Function ClearDyData(ByVal DyMemBeginPos As UInteger, ByVal InPath As String) As Integer
        Dim in_buf(255) As Byte

        Covert.var2Buf(in_buf, 0, DyMemBeginPos, UINT32_SIZE)
        Return GetBufCarryData(CLEAR_DY, in_buf, 2, Nothing, 0, InPath)
    End Function

    ''' <summary>
    ''' Stores the ANSI bytes of InString plus a terminator, Length + 1 bytes in all, as the whole
    ''' item (index -1).
    ''' </summary>
    Public Function SetDyString(ByVal MemAddr As UInteger, ByVal InString As String, ByVal InPath As String) As Integer
        Dim size As UShort = CUShort(InString.Length + 1)
        Dim buf(size) As Byte

        CopyStringToByte(buf, InString, size)
        Return SetDyValue(MemAddr, -1, buf, size, InPath)
    End Function

    ''' <summary>
    ''' Stores InLen elements of TypeSize bytes each; the byte count must fit in a UShort.
    ''' </summary>
    Public Function SetDyArr(ByVal MemAddr As UInteger, ByVal InBuf() As Byte, ByVal InLen As UShort, ByVal TypeSize As UShort, ByVal InPath As String) As Integer
        Return SetDyValue(MemAddr, -1, InBuf, CUShort(InLen * TypeSize), InPath)
    End Function

    ''' <summary>
    ''' Stores a string array. First a zero-filled index of 2 bytes per string goes at index -1,
    ''' whose size GetDyArrString halves to get the count. Then each string is stored with its
    ''' terminator at its own index.
    ''' </summary>
    Public Function SetDyArrString(ByVal MemAddr As UInteger, ByVal ArrStr() As String, ByVal ArrLen As UShort, ByVal InPath As String) As Integer
        Dim IndexSize As UShort = CUShort(2 * ArrLen)
        Dim i As Integer
        Dim IndexBuf(ArrLen * 2) As Byte
        Dim ret As Integer

        ret = SetDyValue(MemAddr, -1, IndexBuf, IndexSize, InPath)
        If ret <> 0 Then
            Return ret
        End If

        For i = 0 To ArrLen - 1
            Dim size As UShort = CUShort(ArrStr(i).Length + 1)
            Dim buf(size) As Byte

            CopyStringToByte(buf, ArrStr(i), size)
            ret = SetDyValue(MemAddr, CShort(i), buf, size, InPath)
            If ret <> 0 Then
                Return ret
            End If
        Next

        Return 0
    End Function

End Class
End Namespace
