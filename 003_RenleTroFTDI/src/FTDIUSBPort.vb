' Wraps a handle from the FTDI driver library as a serial-style port: shared functions enumerate
' and look up attached devices, and instance members open one device, configure it, move bytes and
' query its state. Connect opens the handle, asks the driver to signal an AutoResetEvent, and
' starts a background thread that checks the receive queue and raises DataReceived. Disconnect
' stops that thread before closing the handle, and Dispose calls Disconnect. Most instance calls
' store the driver's result in ftStatus, which LastStatusCode exposes, and return True only when
' that result is OK.
Imports System.Threading
Imports RenleTro
Imports RenleTro.Utility

Public Class FTDIUSBPort
    Implements IDisposable

    Public Const VIDPID_DP120 As UInt32 = 67348008
    Public Const VIDPID_GEMINI200 As UInt32 = 67348009
    Public Const DEFAULT_VIDPID_FTDI As UInt32 = 67330049
    ''' <summary>
    ''' Timeout in milliseconds for each wait in ThreadLoop, so a stop request is noticed within
    ''' about this long even when the driver never signals.
    ''' </summary>
    Private Const POLL_INTERVAL_MS = 5

    ''' <summary>
    ''' Status code from the last call to an FTDI function.
    ''' </summary>
    Private ftStatus As FTDI.StatusCode
    ''' <summary>
    ''' Handle to the FTDI Device.
    ''' </summary>
    Private ftHandle As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Thread used to monitor for events.
    ''' </summary>
    Private loopThread As Thread
    ''' <summary>
    ''' Set by either Connect overload and cleared by Disconnect; IsConnected tests the handle
    ''' instead of this flag.
    ''' </summary>
    Private IsOpen As Boolean = False
    ''' <summary>
    ''' Flag to stop the thread.
    ''' </summary>
    Private StopNow As Boolean = False
    ''' <summary>
    ''' Created on each successful Connect, handed to the driver for signalling, waited on by
    ''' ThreadLoop and disposed by Disconnect once the thread has ended.
    ''' </summary>
    Private classSyncronization As AutoResetEvent
    ''' <summary>
    ''' Set when the driver refused event notification: ThreadLoop then checks the queue on every
    ''' poll interval instead of waiting for the signal.
    ''' </summary>
    Private PollQueue As Boolean
    ''' <summary>
    ''' Read threshold.
    ''' </summary>
    Private readThreshold% = 1

    ''' <summary>
    ''' Raised on the background loop thread, not the caller's thread, so handlers that touch UI or
    ''' shared state must marshal or lock themselves.
    ''' </summary>
    Public Event DataReceived As DataRecievedDelegate

    Public ReadOnly Property IsConnected As Boolean
        Get
            ' Disconnect resets the handle to zero, so this turns False after Disconnect even if
            ' the driver's close call failed.
            Return ftHandle <> IntPtr.Zero
        End Get
    End Property

    Public ReadOnly Property LastStatusCode As FTDI.StatusCode
        Get
            Return ftStatus
        End Get
    End Property

    ''' <summary>
    ''' Asks the driver for the receive queue length on each read; the driver's result is kept in
    ''' LastStatusCode, and the count is still returned when that call fails.
    ''' </summary>
    Public ReadOnly Property BytesToRead As Integer
        Get
            If Not IsConnected Then
                Throw New IO.IOException("FTDI Device is not connected.")
            End If

            Dim RxBytes As UInt32 = 0

            ftStatus = FT_GetQueueStatus(ftHandle, RxBytes)

            Return CInt(RxBytes)
        End Get
    End Property

    Public Shared Function Rescan(Optional ByRef StatusCode As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR) As Boolean
        ' StatusCode is only an output; the value passed in is overwritten before anything reads
        ' it.
        StatusCode = FT_Rescan()
        Return StatusCode = FTDI.StatusCode.OK
    End Function

    ''' <summary>
    ''' Splits a packed value into its high 16 bits as the vendor ID and its low 16 bits as the
    ''' product ID; for example &amp;H12345678 gives VID &amp;H1234 and PID &amp;H5678.
    ''' </summary>
    Public Shared Function Reload(VIDPID As UInt32, Optional ByRef StatusCode As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR) As Boolean
        Dim VID As UInt16 = VIDPID >> 16
        Dim PID As UInt16 = VIDPID And 65535
        Return Reload(VID, PID, StatusCode)
    End Function

    Public Shared Function Reload(VID As UInt16, PID As UInt16, Optional ByRef StatusCode As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR) As Boolean
        StatusCode = FT_Reload(VID, PID)
        Return StatusCode = FTDI.StatusCode.OK
    End Function


    ''' <summary>
    ''' AttachedCount is left unchanged when the driver call fails, so callers should check the
    ''' return value before using it.
    ''' </summary>
    Public Shared Function GetNumberAttachedDevices(ByRef AttachedCount As UInteger, Optional ByRef StatusCode As FTDI.StatusCode = FTDI.StatusCode.OK) As Boolean
        Dim Result As Boolean = False
        Dim Count As UInteger
        StatusCode = FTDI.GetNumberAttachedDevices(Count)
        If StatusCode = FTDI.StatusCode.OK Then
            AttachedCount = Count
            Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' DeviceList is always replaced with a new list; the result is False with an empty list both
    ''' when the count fails and when no devices are attached, and in the latter case StatusCode
    ''' still reads OK.
    ''' </summary>
    Public Shared Function GetDeviceList(ByRef DeviceList As List(Of DeviceInfo), Optional ByRef StatusCode As FTDI.StatusCode = FTDI.StatusCode.OK) As Boolean
        Dim Result As Boolean = False
        DeviceList = New List(Of DeviceInfo)
        Dim CountOfDevices As UInt32
        If GetNumberAttachedDevices(CountOfDevices, StatusCode) Then
            If (CountOfDevices > 0) Then
                ' The array is sized to the count just read, so a device plugged in between the
                ' two driver calls may not fit.
                Dim devices(CInt(CountOfDevices) - 1) As DeviceInfo
                StatusCode = FTDI.GetDeviceList(devices)
                If StatusCode = FTDI.StatusCode.OK Then
                    DeviceList.AddRange(devices)
                    Result = True
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Scans a fresh device list on every call and keeps the first entry whose ID equals the packed
    ''' VID/PID; Device is Nothing and the result False when there is no match or enumeration fails.
    ''' </summary>
    Public Shared Function FindByID(USB_VID_PID As UInt32, ByRef Device As DeviceInfo) As Boolean
        Dim devices As List(Of DeviceInfo) = New List(Of DeviceInfo)
        Device = Nothing
        If GetDeviceList(devices) Then
            If (devices.Count > 0) Then
                For Each searchDevice As DeviceInfo In devices
                    If searchDevice.ID = USB_VID_PID Then
                        Device = searchDevice
                        Exit For
                    End If
                Next
            End If
        End If
        Return (Device IsNot Nothing)
    End Function

    Public Shared Function FindByDescription(USB_Description As String, ByRef Device As DeviceInfo) As Boolean
        Dim devices As List(Of DeviceInfo) = New List(Of DeviceInfo)
        Device = Nothing
        If GetDeviceList(devices) Then
            If (devices.Count > 0) Then
                For Each searchDevice As DeviceInfo In devices
                    ' The comparison ignores case, so "ABC" and "abc" count as the same
                    ' description.
                    If String.Compare(searchDevice.Description, USB_Description, True) = 0 Then
                        Device = searchDevice
                        Exit For
                    End If
                Next
            End If
        End If
        Return (Device IsNot Nothing)
    End Function

    ''' <summary>
    ''' Like FindByID, but matches the serial number without regard to case and returns the first
    ''' match.
    ''' </summary>
    Public Shared Function FindBySerialNumber(SerialNumber As String, ByRef Device As DeviceInfo) As Boolean
        Dim devices As List(Of DeviceInfo) = New List(Of DeviceInfo)
        Device = Nothing
        If GetDeviceList(devices) Then
            If (devices.Count > 0) Then
                For Each searchDevice As DeviceInfo In devices
                    If String.Compare(searchDevice.SerialNumber, SerialNumber, True) = 0 Then
                        Device = searchDevice
                        Exit For
                    End If
                Next
            End If
        End If
        Return (Device IsNot Nothing)
    End Function

    Public Shared Function IsDeviceConnectedBySerialNumber(SerialNumber As String) As Boolean
        ' Nothing is passed to the ByRef parameter, so the found device is thrown away and only
        ' the boolean is kept.
        Return FindBySerialNumber(SerialNumber, Nothing)
    End Function


    ''' <summary>
    ''' Opens the device at the given location and starts monitoring for received data.
    ''' </summary>
    ''' <param name="Location">Location of the device to open.</param>
    Public Sub Connect(Location As UInt32)
        ' Opening by location sets IsOpen from whether a nonzero handle came back, while the
        ' serial-number overload uses the status code instead.
        ftStatus = FT_OpenEx(Location, FTDI.EnumOpenEx.BY_LOCATION, ftHandle)

        IsOpen = ftHandle <> IntPtr.Zero

        If IsOpen Then
            classSyncronization = New AutoResetEvent(False)
            ' If the driver will not signal the event, PollQueue makes ThreadLoop check the queue
            ' after every timeout instead of only when signalled.
            ftStatus = FT_SetEventNotification(ftHandle, 1, classSyncronization)
            PollQueue = ftStatus <> FTDI.StatusCode.OK
            ' Cleared before the thread starts, so a Disconnect that follows at once still stops it.
            StopNow = False
            loopThread = New Thread(AddressOf ThreadLoop)
            loopThread.Name = "Threaded Loop"
            loopThread.Start()
        End If
    End Sub

    Public Sub Connect(SerialNumber As String)
        ftStatus = FT_OpenEx(SerialNumber, FTDI.EnumOpenEx.BY_SERIAL_NUMBER, ftHandle)

        ' Success here depends on the status code; ftHandle is still whatever the driver wrote,
        ' and IsConnected reads that.
        IsOpen = ftStatus = FTDI.StatusCode.OK

        If IsOpen Then
            classSyncronization = New AutoResetEvent(False)
            ftStatus = FT_SetEventNotification(ftHandle, 1, classSyncronization)
            PollQueue = ftStatus <> FTDI.StatusCode.OK
            StopNow = False
            loopThread = New Thread(AddressOf ThreadLoop)
            loopThread.Name = "Threaded Loop"
            loopThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the loop is stopped and joined before the handle is closed, so it never
    ''' queries a closed handle, and the event is disposed only after nothing waits on it.
    ''' </summary>
    Public Sub Disconnect()
        StopNow = True
        If loopThread IsNot Nothing Then
            If loopThread.IsAlive Then
                ' Blocks until the loop sees StopNow, which takes at most about one poll interval
                ' plus any DataReceived handler still running, so calling this from inside a
                ' handler would wait on itself.
                loopThread.Join()
            End If
            loopThread = Nothing
        End If
        ' Runs even when no connection was made, passing whatever handle is held, and the result
        ' is kept in LastStatusCode.
        ftStatus = FT_Close(ftHandle)
        ftHandle = IntPtr.Zero
        IsOpen = False
        If classSyncronization IsNot Nothing Then classSyncronization.Dispose()
    End Sub

    Public Sub DiscardOutBuffer()
        ftStatus = FT_Purge(ftHandle, 2)
    End Sub

    Public Sub DiscardInBuffer()
        ftStatus = FT_Purge(ftHandle, 1)
    End Sub

    ''' <summary>
    ''' Unlike most members below, these configuration calls do not check IsConnected and report
    ''' failure only through the return value and LastStatusCode.
    ''' </summary>
    Public Function SetBaudRate(BaudRate As Integer) As Boolean
        ftStatus = FT_SetBaudRate(ftHandle, BaudRate)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetDataCharacteristics(dataBits As Data_Bits, stopBits As Stop_Bits, parity As Parity) As Boolean
        ' Each enum is narrowed to a byte for the driver, so enum values must fit in 0 to 255.
        ftStatus = FT_SetDataCharacteristics(ftHandle, CByte(dataBits), CByte(stopBits), CByte(parity))
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetFlowControl(flowControl As Flow_Control, Xon As Byte, Xoff As Byte) As Boolean
        ftStatus = FT_SetFlowControl(ftHandle, CUShort(flowControl), Xon, Xoff)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    ''' <summary>
    ''' Encodes with ASCII, so characters outside that range are sent as '?'; an empty string sends
    ''' nothing, and the bytes-written count is dropped, leaving LastStatusCode as the only sign of
    ''' a short or failed write.
    ''' </summary>
    Public Sub Write(text As String)
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        ElseIf text Is Nothing Then
            Throw New ArgumentNullException("text")
        End If
        If text.Length Then
            Dim Buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(text)

            Dim byteswritten As UInt32

            ftStatus = FT_Write(ftHandle, Buffer, Buffer.Length, byteswritten)
        End If
    End Sub


    Public Sub Write(buffer As Byte(), offset As Int32, count As Int32)
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        ElseIf buffer Is Nothing Then
            Throw New ArgumentNullException("buffer", "Writing data cannot be null.")
        ElseIf offset < 0 Then
            Throw New ArgumentOutOfRangeException("offest", "Offset cannot be less than 0.")
        ElseIf count < 0 Then
            Throw New ArgumentOutOfRangeException("count", "Offset cannot be less than 0.")
        ElseIf buffer.Length - offset < count Then
            Throw New ArgumentException("Invalid offset or count value.")
        End If

        Dim byteswritten As UInt32
        If buffer.Length Then
            ' Copies out just the requested range so the driver can be given an array that starts
            ' at index 0.
            buffer = ArrayEx.GetSubset(buffer, offset, count)
            ftStatus = FT_Write(ftHandle, buffer, count, byteswritten)
        End If
    End Sub

    ''' <summary>
    ''' Non-blocking: reads only what is already queued, up to count; with 10 bytes queued and count
    ''' 4, four bytes are read and copied to buffer starting at offset.
    ''' </summary>
    Public Function Read(buffer As Byte(), offset As Int32, count As Int32) As Integer
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        ElseIf buffer Is Nothing Then
            Throw New ArgumentNullException("buffer", "Writing data cannot be null.")
        ElseIf offset < 0 Then
            Throw New ArgumentOutOfRangeException("offest", "Offset cannot be less than 0.")
        ElseIf count < 0 Then
            Throw New ArgumentOutOfRangeException("count", "Offset cannot be less than 0.")
        ElseIf buffer.Length - offset < count Then
            Throw New ArgumentException("Invalid offset or count value.")
        End If
        Dim NumberOfBytesToRead As UInt32 = 0
        Dim NumberOfBytesFromHardware As UInt32

        ftStatus = FT_GetQueueStatus(ftHandle, NumberOfBytesFromHardware)

        Dim BytesRead As UInt32 = 0

        If NumberOfBytesFromHardware >= 0 Then

            NumberOfBytesToRead = Math.Min(NumberOfBytesFromHardware, CUInt(count))

            ' When nothing is queued this makes an empty array, and the read asks for zero bytes.
            Dim hardwareBuffer(CInt(NumberOfBytesToRead) - 1) As Byte

            ftStatus = FT_Read(ftHandle, hardwareBuffer, NumberOfBytesToRead, BytesRead)

            If ftStatus = FTDI.StatusCode.OK Then

                System.Array.Copy(hardwareBuffer, 0, buffer, offset, BytesRead)

            Else
                ' On a failed driver read nothing is copied into buffer, and 0 is returned even if
                ' the driver reported some bytes.
                BytesRead = 0
            End If


        End If
        ' The count is what the driver copied, which can be fewer than were queued.
        Return CInt(BytesRead)

    End Function

    ''' <summary>
    ''' This and the instance calls that follow share one pattern: throw IOException when no handle
    ''' is held, make one driver call, keep its status in LastStatusCode, and return whether it was
    ''' OK.
    ''' </summary>
    Public Function CyclePort() As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_CyclePort(ftHandle)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    ''' <summary>
    ''' COMPort is filled by the driver; it should not be relied on when the result is False.
    ''' </summary>
    Public Function GetCOMPort(ByRef COMPort As String) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetComPortNumber(ftHandle, COMPort)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetDescription(ByRef Description As String) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetDescription(ftHandle, Description)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function


    Public Function GetDeviceID(ByRef DeviceID As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetDeviceID(ftHandle, DeviceID)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetChipID(ByRef ChipID As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetChipID(ftHandle, ChipID)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetDeviceType(ByRef DeviceType As ChipType) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetDeviceType(ftHandle, DeviceType)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetDriverVersion(ByRef DriverVersion As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetDriverVersion(ftHandle, DriverVersion)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetEventType(ByRef EventType As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetEventStatus(ftHandle, EventType)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetLatency(ByRef Latency As Byte) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetLatencyTimer(ftHandle, Latency)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetLineStatus(ByRef LineStatus As Byte) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetLineStatus(ftHandle, LineStatus)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetModemStatus(ByRef ModemStatus As Byte) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetModemStatus(ftHandle, ModemStatus)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetPinStates(ByRef BitMode As Byte) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetBitMode(ftHandle, BitMode)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function GetSerialNumber(ByRef SerialNumber As String) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetSerialNumber(ftHandle, SerialNumber)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    ''' <summary>
    ''' Reports the transmit queue count into TxQueue through the driver's extended queue status
    ''' call.
    ''' </summary>
    Public Function GetTxBytesWaiting(ByRef TxQueue As UInt32) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetQueueStatusEx(ftHandle, TxQueue)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function ResetDevice() As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_ResetDevice(ftHandle)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function ResetPort() As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_ResetPort(ftHandle)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function RestartInTask() As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_RestartInTask(ftHandle)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetDeadmanTimeout(DeadmanTimeout As UInt32) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetDeadmanTimeout(ftHandle, DeadmanTimeout)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetDTR(Enable As Boolean) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetDtr(ftHandle, Enable)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    ''' <summary>
    ''' Only the transfer size is passed to the driver call.
    ''' </summary>
    Public Function SetInTransferSize(TransferSize As UInt32) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetUSBParameters(ftHandle, TransferSize)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetLatency(Latency As Byte) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetLatencyTimer(ftHandle, Latency)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetResetPipeRetryCount(ResetPipeRetryCount As UInt32) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetResetPipeRetryCount(ftHandle, ResetPipeRetryCount)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetRTS(Enable As Boolean) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetRts(ftHandle, Enable)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function SetTimeouts(ReadTimeout As UInt32, WriteTimeout As UInt32) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_SetTimeouts(ftHandle, ReadTimeout, WriteTimeout)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function
    Public Function StopInTask() As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_StopInTask(ftHandle)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function


#Region "EEPROM Functions"

    ''' <summary>
    ''' Query this size before reading or writing the user area, since the buffers passed below must
    ''' fit it.
    ''' </summary>
    Public Function GetEEPROMUserAreaSize(ByRef UASize As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_GetEepromUserAreaSize(ftHandle, UASize)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function


    ''' <summary>
    ''' The buffer is passed ByRef, and numBytesRead reports how many bytes the driver filled.
    ''' </summary>
    Public Function ReadEEPROMUserArea(ByRef UserAreaDataBuffer As Byte(), ByRef numBytesRead As UInteger) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_ReadEepromUserArea(ftHandle, UserAreaDataBuffer, numBytesRead)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

    Public Function WriteEEPROMUserArea(ByRef UserAreaDataBuffer As Byte()) As Boolean
        If Not IsConnected Then
            Throw New IO.IOException("FTDI Device is not connected.")
        End If
        ftStatus = FT_WriteEepromUserArea(ftHandle, UserAreaDataBuffer)
        Return (ftStatus = FTDI.StatusCode.OK)
    End Function

#End Region

    ''' <summary>
    ''' Runs until Disconnect sets StopNow. Each pass waits up to POLL_INTERVAL_MS for the driver's
    ''' signal and checks the queue when signalled, or on every pass when PollQueue is set. In
    ''' polling mode the event repeats about every interval for as long as unread bytes stay queued.
    ''' </summary>
    Private Sub ThreadLoop()
        Dim RxBytes As UInt32 = 0
        ' A local that shadows the field, so status from the loop's queue checks never replaces
        ' the value LastStatusCode reports to callers.
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR

        While Not StopNow
            If classSyncronization.WaitOne(POLL_INTERVAL_MS, False) OrElse PollQueue Then
                ftStatus = FT_GetQueueStatus(ftHandle, RxBytes)

                ' Queue errors are ignored here, and the loop simply tries again on the next pass.
                If ftStatus = FTDI.StatusCode.OK AndAlso RxBytes >= readThreshold Then
                    RaiseDataReceivedEvent(RxBytes)
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Handlers run synchronously on the loop thread, so a slow handler delays the next queue check
    ''' and the end of Disconnect.
    ''' </summary>
    Private Sub RaiseDataReceivedEvent(RxBytes As UInteger)
        RaiseEvent DataReceived(Me, RxBytes)
    End Sub

#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean = False
    'IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The disposedValue flag makes a second Dispose call do nothing, so Disconnect runs at
        ' most once this way.
        If Not Me.disposedValue Then
            If disposing Then
                ' Only disconnects when called through Dispose(), not from a finalizer, because
                ' the loop thread and event are managed objects.
                Disconnect()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' RxBytes is the queue length when the loop checked it; a handler may find more or fewer bytes
    ''' by the time it reads.
    ''' </summary>
    Public Delegate Sub DataRecievedDelegate(sender As FTDIUSBPort, RxBytes As UInteger)

End Class
