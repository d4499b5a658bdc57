' Finds an RFID reader and flashes firmware embedded in the application's resources onto it. A
' one-second timer first searches the USB device list for either of two device IDs, then probes
' the serial ports captured at load. It connects the first reader found through the shared
' M5eControl in mRdrMgr. That control reports back through events that may arrive off the UI
' thread, so each handler re-posts itself with BeginInvoke before touching controls. When reader
' information arrives, the firmware version is compared with the model's minimum, labels are
' highlighted, the flash button is enabled and the model is stored in rdrModel. The flash click
' later uses rdrModel to pick the image to send.
Imports RenleTro.Logger
Imports System.IO
Imports System.IO.Ports
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.FTDI

Public Class frmFlashFirmware

    Private WithEvents mRdrMgr As New M5eControl
    ''' <summary>
    ''' Set to True whenever a connection is reported or an already connected reader answers;
    ''' nothing shown sets it back to False.
    ''' </summary>
    Private mIsRG950ConnectedToSlot As Boolean = False

    ''' <summary>
    ''' Serial port names are captured only once, at load, so a port that appears later is never
    ''' probed by the timer.
    ''' </summary>
    Dim mReadersArray() As String

    ''' <summary>
    ''' These values are compared with each attached USB device's ID; a device matching either one
    ''' is opened by its serial number rather than by a COM port.
    ''' </summary>
    Public Const GEMINI_UHF_PID As UInteger = &H403A629UI
    Public Const M6e_DevKit_PID As UInteger = &H403A62AUI

    ''' <summary>
    ''' G500 and G500M readers both compare against RG900FirmwareMinVersion; SB07 and SB07M have
    ''' their own minimums.
    ''' </summary>
    Private ReadOnly RG900FirmwareMinVersion As New Version(1, 1, 34, 0)
    Private ReadOnly RG900MFirmwareMinVersion As New Version(1, 0, 6, 0)
    Private ReadOnly RG950FirmwareMinVersion As New Version(1, 1, 5, 0)
    Private ReadOnly RG950MFirmwareMinVersion As New Version(1, 1, 5, 0)
    ''' <summary>
    ''' Written by the reader-information handler and read by the flash click; until reader
    ''' information arrives it holds the enum's default value.
    ''' </summary>
    Dim rdrModel As HardwareVersions

    ''' <summary>
    ''' Returns the serial number of the last matching device in the list, so if several match, the
    ''' later one wins; returns Nothing if counting fails or no devices are attached. Every device
    ''' is also dumped to the console.
    ''' </summary>
    Private Function GetRG900ComPortName() As String
        'If we found an RG900 or RG900M, FTDI serial number will be returned
        Dim retval As String = Nothing
        Dim ftdiStatus As FTDI.StatusCode = FTDI.StatusCode.OK
        Dim deviceCnt As UInteger = 0
        Dim deviceList As List(Of FTDI.DeviceInfo)

        If FTDIUSBPort.GetNumberAttachedDevices(deviceCnt, ftdiStatus) Then
            Console.WriteLine("FTDI DeviceCount: " & deviceCnt.ToString)
            Console.WriteLine("")
        Else
            Console.WriteLine("FTDI Status: " & ftdiStatus.ToString & vbNewLine)
            Return Nothing
        End If
        If deviceCnt = 0 Then
            Console.WriteLine("FTDI Status: " & ftdiStatus.ToString & vbNewLine)
            Return Nothing
        Else
            deviceList = Nothing
            ' AndAlso keeps Count from being read when GetDeviceList fails and deviceList stays
            ' Nothing.
            If FTDIUSBPort.GetDeviceList(deviceList, ftdiStatus) AndAlso deviceList.Count > 0 Then
                For Each device As FTDI.DeviceInfo In deviceList
                    If CInt(device.ID) = GEMINI_UHF_PID OrElse CInt(device.ID) = M6e_DevKit_PID Then
                        retval = device.SerialNumber
                    End If
                    Console.WriteLine("Device Flags: " & String.Format("0x{0:X8}", device.Flags))
                    Console.WriteLine("Device Type: " & device.Type.ToString)
                    Console.WriteLine("Device ID: " & String.Format("0x{0:X8}", device.ID))
                    Console.WriteLine("Device LocId: " & String.Format("0x{0:X8}", device.LocId))
                    Console.WriteLine("Device SerialNum: " & device.SerialNumber)
                    Console.WriteLine("Device Desc: " & device.Description)
                    Console.WriteLine("")
                Next
            End If
            Return retval
        End If
    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        lblStatus.Text = "Status: Searching for reader..."
        tsslFW.Text = "Firmware"

        ' The log must be opened before the first Log call below.
        OpenLog()
        SetLogLevel(GetLogLevelMask(LogLevel.Warning))
        Log(LogLevel.Error, "Application Version: " & My.Application.Info.Version.ToString)

        ' The RG900 row stands for both G500 models, since they share one minimum.
        lblRG900FwValue.Text = String.Format("{0}.{1}.{2}.{3}", RG900FirmwareMinVersion.Major, RG900FirmwareMinVersion.Minor, RG900FirmwareMinVersion.Build, RG900FirmwareMinVersion.Revision)
        lblRG950UFwValue.Text = String.Format("{0}.{1}.{2}.{3}", RG950FirmwareMinVersion.Major, RG950FirmwareMinVersion.Minor, RG950FirmwareMinVersion.Build, RG950FirmwareMinVersion.Revision)
        lblRG950UMFwValue.Text = String.Format("{0}.{1}.{2}.{3}", RG950MFirmwareMinVersion.Major, RG950MFirmwareMinVersion.Minor, RG950MFirmwareMinVersion.Build, RG950MFirmwareMinVersion.Revision)

        ' Sorting is case-insensitive, so "com3" and "COM3" order together, and the timer probes
        ' ports in that order.
        mReadersArray = SerialPort.GetPortNames()
        Array.Sort(mReadersArray, StringComparer.OrdinalIgnoreCase)
        tmrFindReader.Interval = 1000
        tmrFindReader.Enabled = True
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If mRdrMgr IsNot Nothing Then
            ReleaseReader(mRdrMgr)
        End If
    End Sub

    ''' <summary>Stops the reader's worker, which disconnects the reader.</summary>
    Private Sub ReleaseReader(manager As M5eControl)
        ' The value 3000 is passed straight to Stop; its meaning is defined by M5eControl.
        manager.Stop(3000)
    End Sub

    Private Sub tmrFindReader_Tick(sender As Object, e As EventArgs) Handles tmrFindReader.Tick
        ' The timer is disabled for the whole search so a slow probe cannot overlap the next tick;
        ' it is re-enabled at the end only when nothing was found, so polling stops once a reader
        ' is found.
        tmrFindReader.Enabled = False
        Log(LogLevel.Warning, "Searching for reader...")
        Dim readerFound As Boolean = False
        Dim deviceList As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftdiStatus As FTDI.StatusCode = FTDI.StatusCode.OK
        Dim device As FTDI.DeviceInfo
        If FTDIUSBPort.GetDeviceList(deviceList, ftdiStatus) Then
            ' There is no Exit For here, so every matching USB device gets a connect call, whereas
            ' the serial loop below stops at the first hit.
            For Each device In deviceList
                If CInt(device.ID) = GEMINI_UHF_PID OrElse CInt(device.ID) = M6e_DevKit_PID Then
                    ConnectUsbReader(device.SerialNumber)
                    readerFound = True
                End If
            Next
        End If
        Dim baudRate As Integer
        ' Serial ports are probed only when no USB reader matched.
        If Not readerFound Then
            For Each portName As String In mReadersArray
                If M5eControl.DetectReader(portName, baudRate) Then
                    ConnectSerialReader(portName)
                    readerFound = True
                    Exit For
                End If
            Next
        End If
        Log(LogLevel.Warning, "Reader found = {0}", readerFound.ToString)
        If Not readerFound Then
            tmrFindReader.Enabled = True
        End If
    End Sub

    Private Sub ConnectUsbReader(ByVal serialNumber As String)
        Log(LogLevel.Warning, "Connecting to reader {0}", serialNumber)
        ' Only an already connected manager is probed (1000 is passed to IsReaderResponding) and
        ' enables flashing directly; otherwise Start begins the connection, and the result comes
        ' back through the events below.
        If mRdrMgr.IsConnected Then
            If mRdrMgr.IsReaderResponding(1000) Then
                mIsRG950ConnectedToSlot = True
                EnableFlashButton(True)
            Else
                ReaderStatus.Text = "Reader is not responding"
            End If
        Else
            ' The serial number is set before Start so the manager opens the USB device instead of
            ' a COM port.
            mRdrMgr.SerialNumber = serialNumber
            mRdrMgr.Antenna = Antennas.Antenna1
            mRdrMgr.Start()
        End If
    End Sub

    Private Sub ConnectSerialReader(ByVal portName As String)
        Log(LogLevel.Warning, "Connecting to reader {0}", portName)
        If mRdrMgr.IsConnected Then
            If mRdrMgr.IsReaderResponding(1000) Then
                mIsRG950ConnectedToSlot = True
                EnableFlashButton(True)
            Else
                ReaderStatus.Text = "Reader is not responding"
            End If
        Else
            ' ComPort is set here, and its being non-empty later makes the status strip show the
            ' port instead of the serial number.
            mRdrMgr.ComPort = portName
            mRdrMgr.Antenna = Antennas.Antenna1
            mRdrMgr.Start()
        End If
    End Sub

    Private Sub EnableFlashButton(ByVal enabled As Boolean)
        ' Disabling also replaces the firmware text with "N/A"; enabling leaves that text alone.
        If Not enabled Then
            tsslFW.Text = "N/A"
        End If
        btnFlashFirmware.Enabled = enabled
    End Sub

    Private Sub Manager_ConnectionStatusChanged(ByVal IsConnected As Boolean) Handles mRdrMgr.ConnectionStatusChanged
        Try
            ' Called from a non-UI thread, the handler re-posts itself with the same argument, and
            ' the UI update then runs on the second pass.
            If InvokeRequired() Then
                BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf Manager_ConnectionStatusChanged), IsConnected)
            ElseIf IsConnected Then
                ReaderStatus.Text = "Connected"
                mIsRG950ConnectedToSlot = True
                Log(LogLevel.Error, "Connected reader = {0}, {1}", mRdrMgr.ComPort, mRdrMgr.BaudRate)
            Else
                Log(LogLevel.Error, "RG950 is connected to USB and disconnected from serial port and readerManger durring init")
                ReaderStatus.Text = "Disconnected"
            End If
        Catch ex As Exception
            Log(LogLevel.Error, "Manager_ConnectionStatusChanged: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Example: 42 and "Writing" show as "Status: Writing [42%]", because the format puts the
    ''' message first and the percent in brackets.
    ''' </summary>
    Private Sub Manager_FlashingFirmwareStatus(ByVal statusPercent As Integer, ByVal statusMsg As String) Handles mRdrMgr.FlashingFWStatus
        If InvokeRequired() Then
            BeginInvoke(New M5eControl.FlashingFWStatuseDelegate(AddressOf Manager_FlashingFirmwareStatus), statusPercent, statusMsg)
            Return
        End If
        lblStatus.Text = String.Format("Status: {1} [{0}%]", statusPercent, statusMsg)
    End Sub

    Private Sub Manager_ReaderChipIdChange(ByVal readerObj As M5eControl, ByVal chipId As UInt32) Handles mRdrMgr.ReaderChipIdChange

    End Sub

    ''' <summary>
    ''' Handles the reader's reported information: it first clears all highlighting, so only the
    ''' current model's row ends up colored.
    ''' </summary>
    Private Sub Manager_ReaderInformationChange(ByVal readerObj As M5eControl, ByVal readerInfo As ReaderInformation, ByVal portName As String) Handles mRdrMgr.ReaderInformationChange
        Try
            If InvokeRequired Then
                BeginInvoke(New M5eControl.ReaderInformationChangeDelegate(AddressOf Manager_ReaderInformationChange), readerObj, readerInfo, portName)
            Else
                Log(LogLevel.Error, "readerObj.ComPort = {0} readerInfo.ReaderSerialNumber = {1}", readerObj.ComPort, readerInfo.ReaderSerialNumber)

                lblRG900.BackColor = Color.Transparent
                lblRG900FwValue.BackColor = Color.Transparent
                lblRG950U.BackColor = Color.Transparent
                lblRG950UFwValue.BackColor = Color.Transparent
                lblRG950UM.BackColor = Color.Transparent
                lblRG950UMFwValue.BackColor = Color.Transparent

                Dim tempLabel, tempFwLabel As Label
                Dim rdrFwVersion As Version = readerInfo.FirmwareVersion
                ' The serial number is shown only when ComPort is empty, as it is after a USB
                ' connection.
                tsslFW.Text = String.Format("Connected to: {0}-[{1}]", If(String.IsNullOrEmpty(readerObj.ComPort), readerObj.SerialNumber, readerObj.ComPort), rdrFwVersion.ToString)
                rdrModel = CType(readerInfo.HardwareVersion, HardwareVersions)

                Dim minFwVersion As Version = New Version(0, 0, 0, 0)
                Select Case rdrModel
                    Case HardwareVersions.G500, HardwareVersions.G500M
                        tempLabel = lblRG900
                        tempFwLabel = lblRG900FwValue
                        minFwVersion = RG900FirmwareMinVersion
                    Case HardwareVersions.SB07
                        tempLabel = lblRG950U
                        tempFwLabel = lblRG950UFwValue
                        minFwVersion = RG950FirmwareMinVersion
                    Case HardwareVersions.SB07M
                        tempLabel = lblRG950UM
                        tempFwLabel = lblRG950UMFwValue
                        minFwVersion = RG950MFirmwareMinVersion
                    Case Else
                        tempLabel = lblRG900
                        tempFwLabel = lblRG900FwValue
                End Select

                Dim versionResult As Integer = 0
                Dim tempText As String = ""
                versionResult = rdrFwVersion.CompareTo(minFwVersion)

                '1.6.0.0 > 1.7.2.1 = -1
                '1.7.2.0 > 1.7.2.1 = -1
                '1.7.2.1 > 1.7.2.1 = 0
                '1.7.2.2 > 1.7.2.1 = 1
                Select Case versionResult
                    Case 0 ' current firmware and FlashFirmware are the same
                        tempText = "SB07 Firmware Version: Current"
                        ' A match or an older firmware enables flashing. Newer leaves the button as
                        ' it was.
                        btnFlashFirmware.Enabled = True
                        tempLabel.BackColor = Color.LightGreen
                        tempFwLabel.BackColor = Color.LightGreen
                    Case 1 ' current firmware is newer version than FlashFirmware version
                        tempText = "SB07 Firmware Version: Newer"
                        tempLabel.BackColor = Color.Yellow
                        tempFwLabel.BackColor = Color.Yellow
                    Case -1 ' current firmware is older version than FlashFirmware version
                        tempText = "SB07 Firmware Version: Older"
                        btnFlashFirmware.Enabled = True
                        tempLabel.BackColor = Color.Yellow
                        tempFwLabel.BackColor = Color.Yellow
                End Select

                ' tempText stays "" only if the result falls outside the three cases above.
                lblStatus.Text = tempText
                Log(LogLevel.Warning, tempText)

            End If

        Catch ex As Exception
            Log(LogLevel.Error, "Manager_ReaderInformationChange: {0}", ex.Message)
        End Try
    End Sub

    Private Sub Manager_StatusChanged(ByVal readerObj As M5eControl, ByVal state As M5eControl.CtrlState) Handles mRdrMgr.StatusChange
        Try
            If InvokeRequired Then
                BeginInvoke(New M5eControl.StatusChangeDelegate(AddressOf Manager_StatusChanged), readerObj, state)
            Else
                ' Only Faulted changes the flash button; other states just update the text, and
                ' states not listed are ignored.
                Select Case state
                    Case M5eControl.CtrlState.Initializing
                        ReaderStatus.Text = "Connecting to RG950..."
                    Case M5eControl.CtrlState.Idle
                        ReaderStatus.Text = "Connected to RG950..."
                    Case M5eControl.CtrlState.Faulted
                        ReaderStatus.Text = "Connection Error to RG950..."
                        EnableFlashButton(False)
                End Select
            End If
        Catch ex As Exception
            Log(LogLevel.Error, "Manager_StatusChanged: {0}", ex.Message)
        End Try
    End Sub

    Private Sub btnFlashFirmware_Click(sender As Object, e As EventArgs) Handles btnFlashFirmware.Click
        Dim FirmwareFilePath As MemoryStream

        ' The image is chosen by the last reported model; with no recognized model the click
        ' returns quietly and leaves the button enabled.
        Select Case rdrModel
            Case HardwareVersions.G500, HardwareVersions.G500M
                FirmwareFilePath = New MemoryStream(My.Resources.RG900)
            Case HardwareVersions.SB07
                FirmwareFilePath = New MemoryStream(My.Resources.SB07)
            Case HardwareVersions.SB07M
                FirmwareFilePath = New MemoryStream(My.Resources.SB07M)
            Case Else
                Return
        End Select

        Log(LogLevel.Error, "Invoking FlashinFirmware()")
        lblStatus.Text = "Status: Flashing firmware..."
        ' The button is disabled before flashing starts, so a second click cannot start another
        ' flash; progress arrives through FlashingFWStatus.
        btnFlashFirmware.Enabled = False
        mRdrMgr.FlashFirmware(FirmwareFilePath)
    End Sub

End Class
