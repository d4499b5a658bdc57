Imports System.Runtime.InteropServices
Imports System.Threading
Imports Microsoft.Win32.SafeHandles

''' <summary>The FTDI D2XX driver (ftd2xx.dll): its codes, the device list and the entry points FTDIUSBPort uses.</summary>
Public Module FTDI
    ''' <summary>
    ''' The DLL is loaded on the first call to any import below; if it is missing, that call throws
    ''' DllNotFoundException.
    ''' </summary>
    Private Const D2XX As String = "ftd2xx.dll"
    ''' <summary>
    ''' A separate library, used only through FTID_GetChipIDFromHandle; its calls return a plain
    ''' UInt32 status, not StatusCode.
    ''' </summary>
    Private Const CHIPID As String = "FTChipID.dll"

    ''' <summary>
    ''' The driver's own numbering for every D2XX call's result; OK (0) is the only success value.
    ''' </summary>
    Public Enum StatusCode As UInt32
        OK = 0
        INVALID_HANDLE = 1
        DEVICE_NOT_FOUND = 2
        DEVICE_NOT_OPENED = 3
        IO_ERROR = 4
        INSUFFICIENT_RESOURCES = 5
        INVALID_PARAMETER = 6
        INVALID_BAUD_RATE = 7
        DEVICE_NOT_OPENED_FOR_ERASE = 8
        DEVICE_NOT_OPENED_FOR_WRITE = 9
        FAILED_TO_WRITE_DEVICE = 10
        EEPROM_READ_FAILED = 11
        EEPROM_WRITE_FAILED = 12
        EEPROM_ERASE_FAILED = 13
        EEPROM_NOT_PRESENT = 14
        EEPROM_NOT_PROGRAMMED = 15
        INVALID_ARGS = 16
        NOT_SUPPORTED = 17
        OTHER_ERROR = 18
        DEVICE_LIST_NOT_READY = 19
    End Enum

    ''' <summary>
    ''' Tells FT_OpenEx how to read its first argument: BY_LOCATION takes a number, the other two a
    ''' text, which is why two FT_OpenEx wrappers exist.
    ''' </summary>
    Public Enum EnumOpenEx As UInt32
        BY_SERIAL_NUMBER = 1
        BY_DESCRIPTION = 2
        BY_LOCATION = 4
    End Enum

    Public Enum Data_Bits As Byte
        BITS_7 = 7
        BITS_8 = 8
    End Enum

    ''' <summary>
    ''' These are driver codes, not counts: one stop bit is sent as 0.
    ''' </summary>
    Public Enum Stop_Bits As Byte
        STOP_BITS_1 = 0
        STOP_BITS_2 = 2
    End Enum

    Public Enum Parity As Byte
        NONE = 0
        ODD = 1
        EVEN = 2
        MARK = 3
        SPACE = 4
    End Enum

    ''' <summary>
    ''' Bit flags in the UInt16 that FT_SetFlowControl takes.
    ''' </summary>
    Public Enum Flow_Control As UInt16
        NONE = &H0
        RTS_CTS = &H100
        DTR_DSR = &H200
        XON_XOFF = &H400
    End Enum

    ''' <summary>
    ''' UInt32-based so it marshals as the 4-byte value the ByRef Type parameters of the device-info
    ''' calls fill.
    ''' </summary>
    Public Enum ChipType As UInt32
        FT_DEVICE_BM = 0
        FT_DEVICE_AM = 1
        FT_DEVICE_100AX = 2
        FT_DEVICE_UNKNOWN = 3
        FT_DEVICE_2232C = 4
        FT_DEVICE_232R = 5
        FT_DEVICE_2232H = 6
        FT_DEVICE_4232H = 7
        FT_DEVICE_232H = 8
        FT_DEVICE_X_SERIES = 9
    End Enum

    ''' <summary>One entry of the driver's device list.</summary>
    Public Class DeviceInfo
        Public Flags As UInt32
        Public Type As ChipType
        ''' <summary>VID &lt;&lt; 16 | PID</summary>
        Public ID As UInt32
        Public LocId As UInt32
        Public SerialNumber As String
        Public Description As String
        ''' <summary>
        ''' Copied from the list entry as the driver reports it; GetDeviceList opens nothing.
        ''' </summary>
        Public ftHandle As IntPtr
    End Class

    ''' <summary>
    ''' FT_CreateDeviceInfoList builds the driver's device list and returns its length in Count;
    ''' GetDeviceList reads that list, so call this first and size the array from Count. A missing
    ''' DLL gives OTHER_ERROR instead of an exception, with Count untouched.
    ''' </summary>
    Public Function GetNumberAttachedDevices(ByRef Count As UInt32) As StatusCode
        Try
            Return FT_CreateDeviceInfoList(Count)
        Catch ex As DllNotFoundException
            Return StatusCode.OTHER_ERROR
        End Try
    End Function

    ''' <summary>Fills every slot of Devices from the list the last count built.</summary>
    Public Function GetDeviceList(Devices As DeviceInfo()) As StatusCode
        ' Slot i asks for list entry i, so an array longer than the list makes the driver fail at
        ' the first index beyond it.
        For i As Integer = 0 To Devices.Length - 1
            ' Upper bounds 15 and 63 give 16- and 64-byte buffers for the driver to fill with
            ' zero-terminated text.
            Dim serial(15) As Byte, description(63) As Byte
            Dim d As New DeviceInfo
            Dim status = FT_GetDeviceInfoDetail(CUInt(i), d.Flags, d.Type, d.ID, d.LocId, serial, description, d.ftHandle)
            ' Returns at the first failing entry: earlier slots are already filled, later ones
            ' keep what they held.
            If status <> StatusCode.OK Then Return status
            d.SerialNumber = AnsiText(serial)
            d.Description = AnsiText(description)
            Devices(i) = d
        Next
        Return StatusCode.OK
    End Function

    ''' <summary>The serial ports of this machine (COMn, or /dev/tty* under Linux); empty when there are none.</summary>
    Public Function GetPorts() As String()
        ' Asks the system for all serial port names; the list is not limited to FTDI devices and
        ' does not use the D2XX driver.
        Return IO.Ports.SerialPort.GetPortNames()
    End Function

    Private Function AnsiText(bytes As Byte()) As String
        ' The text ends at the first zero byte, or at the buffer's end if there is none: bytes 41
        ' 42 00 58 give "AB".
        Dim length = Array.IndexOf(bytes, CByte(0))
        ' ASCII decoding turns any byte above 127 into "?".
        Return Text.Encoding.ASCII.GetString(bytes, 0, If(length < 0, bytes.Length, length))
    End Function

#Region " D2XX entry points "
    <DllImport(D2XX)> Private Function FT_CreateDeviceInfoList(ByRef NumDevs As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_GetDeviceInfoDetail(Index As UInt32, ByRef Flags As UInt32, ByRef Type As ChipType, ByRef ID As UInt32, ByRef LocId As UInt32, SerialNumber As Byte(), Description As Byte(), ByRef Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Public Function FT_GetQueueStatus(Handle As IntPtr, ByRef RxBytes As UInt32) As StatusCode
    End Function
    ''' <summary>
    ''' BytesReturned can be less than BytesToRead when the read times out, so callers must use it
    ''' rather than the requested count.
    ''' </summary>
    <DllImport(D2XX)> Public Function FT_Read(Handle As IntPtr, Buffer As Byte(), BytesToRead As UInt32, ByRef BytesReturned As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_Write(Handle As IntPtr, Buffer As Byte(), BytesToWrite As UInt32, ByRef BytesWritten As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_Rescan() As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_Reload(VID As UInt16, PID As UInt16) As StatusCode
    End Function
    ''' <summary>
    ''' The native FT_OpenEx is declared twice because its first argument is a number for a location
    ''' but a zero-terminated ANSI string for a serial number or description; the wrappers below
    ''' choose one.
    ''' </summary>
    <DllImport(D2XX, EntryPoint:="FT_OpenEx")> Private Function FT_OpenExByValue(Arg As IntPtr, Flags As EnumOpenEx, ByRef Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX, EntryPoint:="FT_OpenEx", CharSet:=CharSet.Ansi)> Private Function FT_OpenExByText(Arg As String, Flags As EnumOpenEx, ByRef Handle As IntPtr) As StatusCode
    End Function
    ''' <summary>
    ''' Taking SafeWaitHandle keeps the event's handle from being closed while the call runs.
    ''' </summary>
    <DllImport(D2XX, EntryPoint:="FT_SetEventNotification")> Private Function FT_SetEventNotificationNative(Handle As IntPtr, Mask As UInt32, EventHandle As SafeWaitHandle) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_Close(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_Purge(Handle As IntPtr, Mask As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetBaudRate(Handle As IntPtr, BaudRate As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetDataCharacteristics(Handle As IntPtr, WordLength As Byte, StopBits As Byte, Parity As Byte) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetFlowControl(Handle As IntPtr, FlowControl As UInt16, Xon As Byte, Xoff As Byte) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_CyclePort(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_ResetPort(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_ResetDevice(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX, EntryPoint:="FT_GetComPortNumber")> Private Function FT_GetComPortNumberNative(Handle As IntPtr, ByRef PortNumber As Int32) As StatusCode
    End Function
    <DllImport(D2XX, EntryPoint:="FT_GetDeviceInfo")> Private Function FT_GetDeviceInfoNative(Handle As IntPtr, ByRef Type As ChipType, ByRef ID As UInt32, SerialNumber As Byte(), Description As Byte(), Dummy As IntPtr) As StatusCode
    End Function
    ''' <summary>
    ''' Non-zero means failure; FT_GetChipID turns that into OTHER_ERROR.
    ''' </summary>
    <DllImport(CHIPID, EntryPoint:="FTID_GetChipIDFromHandle")> Private Function FTID_GetChipIDFromHandle(Handle As IntPtr, ByRef ChipID As UIntPtr) As UInt32
    End Function
    <DllImport(D2XX)> Friend Function FT_GetDriverVersion(Handle As IntPtr, ByRef Version As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_GetEventStatus(Handle As IntPtr, ByRef EventStatus As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_GetLatencyTimer(Handle As IntPtr, ByRef Latency As Byte) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetLatencyTimer(Handle As IntPtr, Latency As Byte) As StatusCode
    End Function
    <DllImport(D2XX, EntryPoint:="FT_GetModemStatus")> Private Function FT_GetModemStatusNative(Handle As IntPtr, ByRef Status As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_GetBitMode(Handle As IntPtr, ByRef Mode As Byte) As StatusCode
    End Function
    ''' <summary>
    ''' Reports receive, transmit and event counts together; FT_GetQueueStatusEx keeps only the
    ''' transmit count.
    ''' </summary>
    <DllImport(D2XX)> Private Function FT_GetStatus(Handle As IntPtr, ByRef RxBytes As UInt32, ByRef TxBytes As UInt32, ByRef EventStatus As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_RestartInTask(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_StopInTask(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetDeadmanTimeout(Handle As IntPtr, Timeout As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_SetDtr(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_ClrDtr(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_SetRts(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_ClrRts(Handle As IntPtr) As StatusCode
    End Function
    <DllImport(D2XX, EntryPoint:="FT_SetUSBParameters")> Private Function FT_SetUSBParametersNative(Handle As IntPtr, InSize As UInt32, OutSize As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetResetPipeRetryCount(Handle As IntPtr, Count As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Friend Function FT_SetTimeouts(Handle As IntPtr, ReadTimeout As UInt32, WriteTimeout As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_EE_UASize(Handle As IntPtr, ByRef Size As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_EE_UARead(Handle As IntPtr, Buffer As Byte(), Length As UInt32, ByRef BytesRead As UInt32) As StatusCode
    End Function
    <DllImport(D2XX)> Private Function FT_EE_UAWrite(Handle As IntPtr, Buffer As Byte(), Length As UInt32) As StatusCode
    End Function
#End Region

#Region " Wrappers in the forms FTDIUSBPort calls "
    Friend Function FT_OpenEx(Location As UInt32, Flags As EnumOpenEx, ByRef Handle As IntPtr) As StatusCode
        ' CLng widens the location before making the IntPtr, so a UInt32 above Int32.MaxValue,
        ' such as &H80000001, becomes 2147483649 instead of overflowing a CInt.
        Return FT_OpenExByValue(New IntPtr(CLng(Location)), Flags, Handle)
    End Function

    Friend Function FT_OpenEx(SerialNumber As String, Flags As EnumOpenEx, ByRef Handle As IntPtr) As StatusCode
        ' Marshalled as a zero-terminated ANSI string, as the DllImport states.
        Return FT_OpenExByText(SerialNumber, Flags, Handle)
    End Function

    Friend Function FT_SetEventNotification(Handle As IntPtr, Mask As UInt32, EventHandle As EventWaitHandle) As StatusCode
        ' The driver keeps the raw event handle after this call, so the EventWaitHandle must stay
        ' undisposed for as long as notifications are on.
        Return FT_SetEventNotificationNative(Handle, Mask, EventHandle.SafeWaitHandle)
    End Function

    Friend Function FT_GetComPortNumber(Handle As IntPtr, ByRef COMPort As String) As StatusCode
        ' Starts at -1 so that a number the driver never sets, or a negative one, gives an empty
        ' COMPort; 5 gives "COM5". The status is returned either way.
        Dim number As Int32 = -1
        Dim status = FT_GetComPortNumberNative(Handle, number)
        COMPort = If(number < 0, "", "COM" & number)
        Return status
    End Function

    Private Function GetDeviceInfo(Handle As IntPtr, ByRef Type As ChipType, ByRef ID As UInt32, ByRef SerialNumber As String, ByRef Description As String) As StatusCode
        ' Same 16- and 64-byte buffers as GetDeviceList.
        Dim serial(15) As Byte, text(63) As Byte
        ' IntPtr.Zero leaves the last output of the native call unrequested.
        Dim status = FT_GetDeviceInfoNative(Handle, Type, ID, serial, text, IntPtr.Zero)
        ' The strings are set even when the call failed; untouched zero buffers then give "".
        SerialNumber = AnsiText(serial)
        Description = AnsiText(text)
        Return status
    End Function

    Friend Function FT_GetDescription(Handle As IntPtr, ByRef Description As String) As StatusCode
        ' Passing Nothing to the ByRef outputs makes VB pass throwaway temporaries, so each of
        ' these four wrappers keeps only the one value it names.
        Return GetDeviceInfo(Handle, Nothing, Nothing, Nothing, Description)
    End Function

    Friend Function FT_GetSerialNumber(Handle As IntPtr, ByRef SerialNumber As String) As StatusCode
        Return GetDeviceInfo(Handle, Nothing, Nothing, SerialNumber, Nothing)
    End Function

    Friend Function FT_GetDeviceID(Handle As IntPtr, ByRef ID As UInt32) As StatusCode
        Return GetDeviceInfo(Handle, Nothing, ID, Nothing, Nothing)
    End Function

    Friend Function FT_GetDeviceType(Handle As IntPtr, ByRef Type As ChipType) As StatusCode
        Return GetDeviceInfo(Handle, Type, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>The chip id comes from the FTChipID library, whose status 0 means success.</summary>
    Friend Function FT_GetChipID(Handle As IntPtr, ByRef ChipID As UInt32) As StatusCode
        Dim value As UIntPtr
        ' On failure ChipID is left as it was.
        If FTID_GetChipIDFromHandle(Handle, value) <> 0 Then Return StatusCode.OTHER_ERROR
        ' UIntPtr is 64 bits in a 64-bit process; only the low 32 bits are kept, so &H123456789
        ' becomes &H23456789.
        ChipID = CUInt(value.ToUInt64() And &HFFFFFFFFUL)
        Return StatusCode.OK
    End Function

    Friend Function FT_GetModemStatus(Handle As IntPtr, ByRef ModemStatus As Byte) As StatusCode
        Dim status As UInt32
        Dim result = FT_GetModemStatusNative(Handle, status)
        ' Only the low byte is kept: a status of &H6130 gives modem status &H30 (and line status
        ' &H61 in FT_GetLineStatus).
        ModemStatus = CByte(status And &HFF)
        Return result
    End Function

    ''' <summary>The line status is the second byte of the modem status.</summary>
    Friend Function FT_GetLineStatus(Handle As IntPtr, ByRef LineStatus As Byte) As StatusCode
        Dim status As UInt32
        Dim result = FT_GetModemStatusNative(Handle, status)
        LineStatus = CByte((status >> 8) And &HFF)
        Return result
    End Function

    ''' <summary>Bytes waiting to be sent (the native FT_GetQueueStatusEx reports the receive side).</summary>
    Friend Function FT_GetQueueStatusEx(Handle As IntPtr, ByRef TxQueue As UInt32) As StatusCode
        Dim rx, events As UInt32
        Return FT_GetStatus(Handle, rx, TxQueue, events)
    End Function

    Friend Function FT_SetDtr(Handle As IntPtr, Enable As Boolean) As StatusCode
        ' The driver has separate set and clear calls; Enable picks one, and overload resolution
        ' sends the one-argument calls to the private imports.
        Return If(Enable, FT_SetDtr(Handle), FT_ClrDtr(Handle))
    End Function

    Friend Function FT_SetRts(Handle As IntPtr, Enable As Boolean) As StatusCode
        Return If(Enable, FT_SetRts(Handle), FT_ClrRts(Handle))
    End Function

    Friend Function FT_SetUSBParameters(Handle As IntPtr, TransferSize As UInt32) As StatusCode
        ' One size is used for both the IN and OUT transfer.
        Return FT_SetUSBParametersNative(Handle, TransferSize, TransferSize)
    End Function

    Friend Function FT_GetEepromUserAreaSize(Handle As IntPtr, ByRef Size As UInt32) As StatusCode
        Return FT_EE_UASize(Handle, Size)
    End Function

    Friend Function FT_ReadEepromUserArea(Handle As IntPtr, ByRef Buffer As Byte(), ByRef BytesRead As UInt32) As StatusCode
        ' The read asks for Buffer.Length bytes, so the caller allocates the buffer; BytesRead
        ' says how many of them were filled.
        Return FT_EE_UARead(Handle, Buffer, CUInt(Buffer.Length), BytesRead)
    End Function

    Friend Function FT_WriteEepromUserArea(Handle As IntPtr, ByRef Buffer As Byte()) As StatusCode
        ' The length sent is Buffer.Length, so the whole array is written in one call.
        Return FT_EE_UAWrite(Handle, Buffer, CUInt(Buffer.Length))
    End Function
#End Region
End Module
