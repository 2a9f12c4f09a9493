Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the USBTMC message framing over MPUSBAPI pipes for a single device. Handles, the transfer
''' buffer and the message tag are shared module state, so only one transfer may be in progress at a
''' time.
''' </summary>
Module ARUSBTMC
    ' ****************************************************************************
    ' This module includes functions to handle the USBTMC protocol
    ' The subfunctions are:
    '          -Check_Connection 
    '          -Get_Handles
    '          -Release_Handles
    '          -USBTMC_Write
    '          -USBTMC_Read
    '          -Send
    '          -Receive
    '          -ID_Query
    '          -IO_Query
    '          -DP_Query
    ' ****************************************************************************

    ' ******************************************************************
    '   USBTMC USB Driver Support for USBTMC ALCs
    '   Features
    '   -Successful Write to ALC can be verified by USB Status I/O
    '   -Any Integer Response Transfer from ALC can be verified by USB
    '    Status I/O
    ' ******************************************************************

    '************************************************************************
    '*  This module provides an easy-to-use interface to
    '*  the MPUSBAPI.DLL, while making calls to the library, a User does not
    '*  need to be aware of wether the calls are synchronous or asynchronous.
    '*  The MPUSBAPI.DLL will handle all the asynchronous calls internally,
    '*  and the library functions will appear as synchronous calls to the User.
    '************************************************************************

    '************* Function 1 : _MPUSBGetDLLVersion *************
    ' Purpose:  to obtain the current version of the library DLL.
    ' Input : none.
    ' Return: DLL version.

    '************* Function 2 : _MPUSBGetDeviceCount *************
    ' Purpose : this function will to return the number of devices
    '           connected to the host.
    ' Input : pointer to the Vendor ID and Product ID string.
    ' Return: Number of devices connected.

    '************* Function 3 : _MPUSBOpen *************
    ' Purpose:  to obtain the usage of the an endpoint and open the pipe
    '           for communication.
    ' Input : instance number, pointer to the Vendor ID and Product
    '         ID string, pointer to the end point:
    '               "\\MCHP_EP1".."\\MCHP_EP4"
    '         and the direction:
    '               MP_WRITE = 0  ( OUT from Host point of view )
    '               MP_READ  = 1  ( IN  to   Host point of view )
    ' Return:   handle to the endpoint.

    '************* Function 4 : _MPUSBClose *************
    ' Purpose:  to close the pipe for communication
    ' Input : handle of the device
    ' Return:   success status:
    '               TRUE  success
    '               FALSE failure

    '************* Function 5 : _MPUSBRead *************
    ' Purpose:  to read a packet of data from the device.
    ' Input : handle of the read pipe, pointer to the data buffer, the
    '         expected length of data, pointer to the location to hold the
    '         real packet size, and a timeout vale in unit of milliseconds.
    ' Return:   success status
    '               TRUE  success, FALSE failure

    '************* Function 6 : _MPUSBWrite *************
    ' Purpose:  to send a USBTMC data to the device.
    ' Input : handle of the write pipe, pointer to the data buffer, the
    '         length of data, pointer to the location to hold the real packet
    '         size, and a timeout vale in unit of milliseconds.
    ' Return:   success status
    '               TRUE  success, FALSE failure

    '************* Function 7 : _MPUSBReadInt *************
    ' Purpose:  to read a packet of data from the Interrupt pipe.
    ' Input : handle of the read pipe, pointer to the data buffer, the
    '         expected length of data, pointer to the location to hold the
    '         real packet size, and a timeout vale in unit of milliseconds.
    ' Return:   success status
    '               TRUE  success

    ' local definition
    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBGetDLLVersion", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBGetDLLVersion() As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBGetDeviceCount", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBGetDeviceCount(ByVal pVID_PID As String) As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBOpen", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBOpen(ByVal instance As Integer, ByVal pVID_PID As String, ByVal pEP As String, ByVal dwDir As Integer, ByVal dwReserved As Integer) As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBClose", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBClose(ByVal handle As Integer) As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBRead", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBRead(ByVal handle As Integer, ByVal pData As IntPtr, ByVal dwLen As Integer, ByVal pLength As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBWrite", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBWrite(ByVal handle As Integer, ByVal pData As IntPtr, ByVal dwLen As Integer, ByVal pLength As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function

    <DllImport("mpusbapi.dll", EntryPoint:="_MPUSBReadInt", CallingConvention:=CallingConvention.Cdecl)>
    Public Function _MPUSBReadInt(ByVal handle As Integer, ByVal pData As IntPtr, ByVal dwLen As Integer, ByVal pLength As IntPtr, ByVal dwMilliseconds As Integer) As Integer
    End Function

    ' ***************************************************************
    ' *** Search for user, vendor, library defined product ID string
    ' *** in the .inf driver information file under [Strings] heading
    ' ***************************************************************
    Public Const VID_PID As String = "vid_0547&pid_07bc"

    ' *** Search for user, vendor, library defined Endpoint string
    ' *** in the .inf driver information file under [Endpoints.HW] 
    ' *** or [Endpoints.User] heading
    Public Const EP As String = "\MCHP_EP2"
    Public Const TRANSFER_TIMEOUT As Integer = 3000
    ''' <summary>
    ''' Size of the read buffer in bytes. The first 12 bytes of every reply are the USBTMC header.
    ''' </summary>
    Public Const MAXTRANSFER As Integer = 128

    ' *** Recommended:(not limited to) 1 sec
    'Define _MPUSBWrite parameter
    Public Const MP_WRITE As Integer = 0                    ' misc write 
    ''' <summary>
    ''' Check_Connection treats -1 in both handles as no pipes being open.
    ''' </summary>
    Public handle_write As Integer                          ' write handle

    'Define _MPUSBRead parameter
    Public Const MP_READ As Integer = 1                     ' misc read  
    Public handle_read As Integer                           ' read handle

    ''' <summary>
    ''' USBTMC bTag of the next message. It is kept in 1..255 and never 0.
    ''' </summary>
    Dim mytag As Integer
    Public pBuffer() As Byte                                ' buffer pointer
    Public dwSize As Integer                                ' buffer size
    Public pLength As Integer
    Dim pinned As New List(Of GCHandle)                     ' pins held by VarPtr
    Public dwReserved As Integer                            ' reserved

    ''' <summary>
    ''' Converts seconds to milliseconds, so 0.005 sleeps for 5 ms and 0.05 for 50 ms.
    ''' </summary>
    Public Sub Delay(ByVal Seconds As Single)
        Threading.Thread.Sleep(CInt(Seconds * 1000))
    End Sub

    ''' <summary>
    ''' Parses a hex string, case-insensitive. Each character weighs 16^(its distance from the right
    ''' end), for example "1A" = 1*16 + 10 = 26. Other characters add 0 but still take a digit
    ''' position. An empty string gives 0. Results above 7FFF do not fit a Short and raise an error.
    ''' Here it only receives two-digit strings, so the result stays in 0..255.
    ''' </summary>
    Public Function hex2dec(ByRef number As String) As Short
        Dim x As Short
        Dim temp As Integer
        Dim temp_str As String

        temp = 0

        For x = Len(number) To 1 Step -1

            temp_str = Mid(number, x, 1)

            Select Case temp_str
                Case "0"
                    temp = temp + CInt(0 * 2 ^ (4 * (Len(number) - x)))
                Case "1"
                    temp = temp + CInt(1 * 2 ^ (4 * (Len(number) - x)))
                Case "2"
                    temp = temp + CInt(2 * 2 ^ (4 * (Len(number) - x)))
                Case "3"
                    temp = temp + CInt(3 * 2 ^ (4 * (Len(number) - x)))
                Case "4"
                    temp = temp + CInt(4 * 2 ^ (4 * (Len(number) - x)))
                Case "5"
                    temp = temp + CInt(5 * 2 ^ (4 * (Len(number) - x)))
                Case "6"
                    temp = temp + CInt(6 * 2 ^ (4 * (Len(number) - x)))
                Case "7"
                    temp = temp + CInt(7 * 2 ^ (4 * (Len(number) - x)))
                Case "8"
                    temp = temp + CInt(8 * 2 ^ (4 * (Len(number) - x)))
                Case "9"
                    temp = temp + CInt(9 * 2 ^ (4 * (Len(number) - x)))
                Case "A", "a"
                    temp = temp + CInt(10 * 2 ^ (4 * (Len(number) - x)))
                Case "B", "b"
                    temp = temp + CInt(11 * 2 ^ (4 * (Len(number) - x)))
                Case "C", "c"
                    temp = temp + CInt(12 * 2 ^ (4 * (Len(number) - x)))
                Case "D", "d"
                    temp = temp + CInt(13 * 2 ^ (4 * (Len(number) - x)))
                Case "E", "e"
                    temp = temp + CInt(14 * 2 ^ (4 * (Len(number) - x)))
                Case "F", "f"
                    temp = temp + CInt(15 * 2 ^ (4 * (Len(number) - x)))
            End Select


        Next x
        hex2dec = CShort(temp)
    End Function

    ''' <summary>
    ''' Waits until exactly one matching device is present, then reopens both pipes. Returns False
    ''' if the user cancels or a runtime error occurs.
    ''' </summary>
    Public Function Check_Connection() As Boolean

        On Error GoTo local_error
        Dim temp As Boolean
        Dim device_count As Integer

        temp = False
        Do
            device_count = _MPUSBGetDeviceCount(VID_PID)

            ' Get_Handles always opens instance 0, so with two devices attached the device
            ' actually reached would be ambiguous.
            If (device_count > 1) Then
                If MsgBox("Too Many Devices Connected. Only One Device May Be Connected At A Time.", vbRetryCancel) = vbRetry Then
                Else
                    Return False
                End If
            ElseIf (device_count < 1) Then
                If MsgBox("Device Not Found.", vbRetryCancel) = vbRetry Then
                Else
                    Return False
                End If
            Else
                Exit Do
            End If
        Loop

        ' Closes any pipes left from an earlier connection before opening new ones.
        If handle_read = -1 And handle_write = -1 Then
        Else
            Release_Handles()
        End If

        If (Get_Handles()) Then
            temp = True
            ' Each new connection starts the tag sequence again at 1.
            mytag = 1
        End If

        Return temp

local_error:
        MsgBox("Check Connection Error!", MsgBoxStyle.Critical, "Error")
        temp = False
        Return temp

    End Function

    ''' <summary>
    ''' Opens the same endpoint string once per direction on the first device. Returns True only when
    ''' neither open returns -1 and no runtime error occurs.
    ''' </summary>
    Public Function Get_Handles() As Boolean

        On Error GoTo local_error
        Dim temp As Boolean
        temp = False

        handle_write = _MPUSBOpen(instance:=0, pVID_PID:=VID_PID, pEP:=EP, dwDir:=MP_WRITE, dwReserved:=dwReserved)
        handle_read = _MPUSBOpen(instance:=0, pVID_PID:=VID_PID, pEP:=EP, dwDir:=MP_READ, dwReserved:=dwReserved)

        Return handle_write <> -1 And handle_read <> -1

local_error:
        MsgBox("Get Handles Error!", MsgBoxStyle.Critical, "Error")
        temp = False
        Return temp
    End Function

    Public Function Release_Handles() As Boolean

        On Error GoTo local_error
        Dim temp As Boolean
        temp = False

        Dim status1, status2 As Boolean
        status1 = CBool(_MPUSBClose(handle_write))
        status2 = CBool(_MPUSBClose(handle_read))

        ' True only when both closes report success.
        If (status1 And status2) Then
            Return True
        End If

        Return temp

local_error:
        MsgBox("Release Handles Error!", MsgBoxStyle.Critical, "Error")
        temp = False
        Return temp
    End Function

    ''' <summary>
    ''' Sends one USBTMC bulk-out message with a 12-byte header. request=True sends MsgID 2, which
    ''' asks the device for up to 1024 bytes and carries no data. Otherwise MsgID 1 carries data
    ''' with its length.
    ''' </summary>
    Public Function USBTMC_Write(ByVal data As String, ByVal request As Boolean) As Integer

        On Error GoTo local_error
        Dim preamble As String
        Dim i_counter As Integer
        Dim length_str As String
        Dim padding As Integer

        If request Then
            preamble = Chr(&H2)
            length_str = Hex(1024)
        Else
            preamble = Chr(&H1)
            length_str = Hex(Len(data))
        End If

        ' Left-pads the hex length to 8 digits. Six characters give "00000006" and a request gives
        ' "00000400".
        While Len(length_str) < 8
            length_str = "0" & length_str
        End While

        'Add remaining header information
        preamble = preamble & ChrW(mytag) & ChrW(255 - mytag) & Chr(0)
        ' Header bytes are MsgID, tag, 255 - tag (the tag's one's complement), 0, then the 32-bit
        ' size taken in digit pairs from the right, so little-endian. "00000400" becomes bytes 00
        ' 04 00 00. The last four header bytes are sent as zero.
        For i_counter = Len(length_str) - 1 To 1 Step -2
            preamble = preamble & ChrW(hex2dec(Mid(length_str, i_counter, 2)))
        Next i_counter
        preamble = preamble & Chr(0) & Chr(0) & Chr(0) & Chr(0)

        ' Increment transfer ID
        If mytag < 255 Then
            ' The tag wraps from 255 back to 1, so 0 is never used.
            mytag = mytag + 1
        Else
            mytag = 1
        End If

        ' Find out if we need padding at the end and add it, up to a multiple of 4 bytes
        padding = (4 - Len(data) Mod 4) Mod 4
        data = preamble & data
        For i_counter = 1 To padding
            data = data & Chr(0)
        Next

        ' Each character becomes one byte, so only character codes 0..255 are allowed. A larger
        ' code raises an error, which returns -1.
        ReDim pBuffer(Len(data) - 1)
        dwSize = Len(data)
        For i_counter = 0 To Len(data) - 1
            pBuffer(i_counter) = AscW(Mid(data, i_counter + 1, 1))
        Next i_counter

        USBTMC_Write = _MPUSBWrite(handle_write, VarPtr(pBuffer), dwSize, VarPtr(pLength), TRANSFER_TIMEOUT)
        Unpin()
        Return USBTMC_Write

local_error:
        MsgBox("USB Write Error!", MsgBoxStyle.Critical, "Error")
        Return -1
    End Function

    ''' <summary>
    ''' Reads one bulk-in packet and returns only its payload. data is cleared first.
    ''' </summary>
    Public Function USBTMC_Read(ByRef data As String) As Integer
        On Error GoTo local_error
        Dim return_val As Integer
        data = ""
        ReDim pBuffer(MAXTRANSFER - 1)
        dwSize = MAXTRANSFER
        return_val = _MPUSBRead(handle_read, VarPtr(pBuffer), dwSize, VarPtr(pLength), TRANSFER_TIMEOUT)
        Unpin()
        Dim ii As Integer
        ' pBuffer(4) is the low byte of the reply's transfer size. With a size of 5 this copies
        ' bytes 12..16 and skips the header.
        For ii = 0 To 11 + pBuffer(4)
            If (ii >= 12) Then
                data = data & ChrW(pBuffer(ii))
            End If
        Next ii

        Return return_val

local_error:
        MsgBox("USB Read Error!", MsgBoxStyle.Critical, "Error")
        Return -1
    End Function

    Public Function Send(ByVal tx_data As String) As Boolean
        Dim temp As Boolean
        temp = False
        If USBTMC_Write(tx_data, False) > 0 Then
            temp = True
        Else
            Return temp
        End If
        Return temp
    End Function

    ''' <summary>
    ''' A USBTMC reply takes two steps: a request message (MsgID 2) and then a bulk-in read. Either
    ''' step failing, with 0 from the driver or -1 from an error, gives False.
    ''' </summary>
    Public Function Receive(ByRef rx_data As String) As Boolean
        Dim temp As Boolean
        temp = False
        If USBTMC_Write("", True) > 0 Then
            Delay(0.005)
            If USBTMC_Read(rx_data) > 0 Then
                temp = True
            Else
                Return temp
            End If
            Return temp
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Sends *IDN? and splits the comma-separated reply. The second field goes to modl, and the
    ''' third field, ending at a comma or line feed, is returned. A leading "REV" is dropped and the
    ''' next 3 characters are kept, so "REV123" gives "123". Empty results, including when Send
    ''' fails, become "Unknown".
    ''' </summary>
    Public Function ID_Query(ByRef modl As String) As String
        Dim rx_data As String
        Dim manfId As String
        Dim firmId As String
        Dim i As Integer
        Dim tx_data As String

        rx_data = ""
        tx_data = "*IDN?" & Chr(&HA)
        If Send(tx_data) Then
            Delay(0.05)
            Receive(rx_data)
        End If


        manfId = ""
        modl = ""
        firmId = ""
        i = 1
        Do While i <= Len(rx_data) And Mid(rx_data, i, 1) <> ","
            manfId = manfId & Mid(rx_data, i, 1)
            i += 1
        Loop
        i += 1

        Do While i <= Len(rx_data) And Mid(rx_data, i, 1) <> ","
            modl = modl & Mid(rx_data, i, 1)
            i += 1
        Loop
        i += 1

        Do While i <= Len(rx_data) And (Mid(rx_data, i, 1) <> "," And Mid(rx_data, i, 1) <> Chr(&HA))
            firmId = firmId & Mid(rx_data, i, 1)
            i += 1
        Loop

        If Left(firmId, 3) = "REV" Then
            firmId = Mid(firmId, 4, 3)
        End If

        If modl = "" Then
            modl = "Unknown"
        End If

        Delay(0.05)
        ID_Query = firmId
        If ID_Query = "" Then
            ID_Query = "Unknown"
        End If
        Return ID_Query

    End Function
    Public Function IO_Query() As String
        Dim rx_data As String
        Dim tx_data As String
        Dim PNQuery As String

        rx_data = ""
        tx_data = "*IOB?" & Chr(&HA)
        If Send(tx_data) Then
            Delay(0.05)
            Receive(rx_data)
        End If

        Delay(0.05)
        ' Takes the 3 characters starting at position 23 of the *IOB? reply. A shorter reply
        ' yields "" and so "Unknown".
        PNQuery = Mid(rx_data, 23, 3)
        If PNQuery = "" Then
            PNQuery = "Unknown"

        End If
        Return PNQuery

    End Function
    ''' <summary>
    ''' Queries *DIS? and returns the 3 characters starting at position 15.
    ''' </summary>
    Public Function DP_Query() As String
        Dim rx_data As String
        Dim tx_data As String
        Dim PNQuery As String

        PNQuery = ""
        rx_data = ""
        tx_data = "*DIS?" & Chr(&HA)
        If Send(tx_data) Then
            Delay(0.05)
            Receive(rx_data)
        End If

        Delay(0.05)
        PNQuery = Mid(rx_data, 15, 3)

        ' Checked after the extraction so that an error reply overrides any characters taken from
        ' it, and before the empty test so a bare "SYNTAX_ERROR" reports "Not Supported" rather
        ' than "Unknown".
        If Left(rx_data, 12) = "SYNTAX_ERROR" Then
            PNQuery = "Not Supported"
        End If

        If PNQuery = "" Then
            PNQuery = "Unknown"

        End If

        Return PNQuery

    End Function

    ''' <summary>
    ''' Pins the object so the garbage collector cannot move it during the native call, and returns
    ''' its address as an IntPtr, which holds a 64-bit address whole. The pin is kept in pinned until
    ''' Unpin frees it once the call has returned.
    ''' </summary>
    Public Function VarPtr(ByVal o As Object) As IntPtr
        Dim h As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
        pinned.Add(h)
        Return h.AddrOfPinnedObject
    End Function

    Private Sub Unpin()
        For Each h As GCHandle In pinned
            h.Free()
        Next
        pinned.Clear()
    End Sub
End Module
