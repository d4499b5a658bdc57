' A Windows Forms front end for an RFID reader controller (mRdrMgr, an M5eControl). It lists
' serial ports and matching USB devices, then connects with the chosen port or device serial
' number, TX power and operating region. It shows each batch of tags read and writes EPC values
' built from the text boxes. The controller's events can arrive off the UI thread, so each handler
' re-posts itself to the form before touching controls. Port, power, region and last tag ID are
' restored on load and saved on close, and a successful write with auto-increment checked steps
' the tag ID down by one hex count.
Imports System.IO.Ports
Imports RenleTro
Imports RenleTro.FTDI
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.EPCglobal.TDS

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmInitialize
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	'Windows Form Designer requires the following procedure
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Private _components As System.ComponentModel.IContainer
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblFWVersion As System.Windows.Forms.Label
    Public WithEvents btnRescanCOMPorts As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents nudTXPower As System.Windows.Forms.NumericUpDown
    Public WithEvents btnIncrement As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblChipId As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblReaderSN As System.Windows.Forms.Label
    Public WithEvents gbOperatingRegion As System.Windows.Forms.GroupBox
    Public WithEvents rbVN As System.Windows.Forms.RadioButton
    Public WithEvents rbPRC As System.Windows.Forms.RadioButton
    Public WithEvents rbFCC As System.Windows.Forms.RadioButton
    Friend WithEvents rbTH As System.Windows.Forms.RadioButton
    Public WithEvents rbEU3Region As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Created with the form. Its RFIDTagsRead, StatusChange, WriteDataResponse and
    ''' ConnectionStatusChanged events are handled below.
    ''' </summary>
    Public WithEvents mRdrMgr As New M5eControl
    ''' <summary>
    ''' Last EPC text composed by OnWriteEpcClick; OnWriteEnabledCheck reuses it for a new write
    ''' without recomposing it.
    ''' </summary>
    Private _epcText As String = ""
    ''' <summary>
    ''' Read once when the form is instantiated. A nonzero value lets OnWriteDataResponse re-enable
    ''' the write button after each write result.
    ''' </summary>
    Private _hasFeature As Boolean = App.Holders.ResourceReader.ReadInt32(6760) <> 0
    ''' <summary>
    ''' Compared with dev.ID in ReadDeviceSerialNumber and LoadDeviceList; a device with either ID
    ''' is taken as a reader.
    ''' </summary>
    Public Const GEMINI_UHF_PID As UInteger = 67348009
    Public Const M6e_DevKit_PID As UInteger = 67348010

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region


#Region "Class Variables"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Returns the serial number of the last listed device whose ID matches, or Nothing when
    ''' counting fails, no device is attached or none matches. For every listed device it also logs
    ''' its details and reads out and hex-dumps any bytes waiting in its receive queue.
    ''' </summary>
    Private Function ReadDeviceSerialNumber() As String
        Dim m5eSerialNumber As String = Nothing
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.OK
        Dim numDevices As UInt32 = 0
        Dim devList As List(Of FTDI.DeviceInfo) = Nothing

        ' The count call fills numDevices and ftStatus by reference; a False result ends the
        ' search with Nothing.
        If FTDIUSBPort.GetNumberAttachedDevices(numDevices, ftStatus) Then
            Debug.Print(String.Format("FTDI numDevices:{0}", numDevices))
        Else
            Console.WriteLine(String.Format("Active FTDI device communication error: {0}", ftStatus.ToString))
            Return Nothing
        End If

        If numDevices = 0 Then
            Console.WriteLine(String.Format("Active FTDI device communication error: {0}", ftStatus.ToString))
            Return Nothing
        End If

        If FTDIUSBPort.GetDeviceList(devList, ftStatus) AndAlso Not IsNothing(devList) AndAlso devList.Count > 0 Then
            For Each dev As FTDI.DeviceInfo In devList
                ' There is no Exit For, so with two matching devices the later one's serial number
                ' is returned.
                If (dev.ID = GEMINI_UHF_PID) OrElse (dev.ID = M6e_DevKit_PID) Then
                    m5eSerialNumber = dev.SerialNumber
                End If
                Console.WriteLine(String.Format("FTDI deviceinfo: flags:{0} type:{1} ID:{2} LocId:{3} SerialNumber:{4} Description: {5}", dev.Flags, dev.Type.ToString, dev.ID, dev.LocId, dev.SerialNumber, dev.Description))
                Dim bytesInQueue As UInt32 = 0
                FT_GetQueueStatus(dev.ftHandle, bytesInQueue)
                Debug.Print(String.Format("FT_STATUS_GetQueueStatus with inputHandle: {0}", bytesInQueue))

                If bytesInQueue > 0 Then
                    ' A VB array bound is the top index, so the buffer holds bytesInQueue + 10
                    ' bytes: 5 queued bytes give 15. Only bytesInQueue are requested, so unread
                    ' trailing bytes stay zero in the hex dump.
                    Dim rxData(bytesInQueue - 1 + 10) As Byte
                    Dim bytesRxed As UInt32 = 0
                    Dim fts As FTDI.StatusCode = FT_Read(dev.ftHandle, rxData, bytesInQueue, bytesRxed)
                    Debug.Print(String.Format("FT_STATUS_GetQueueStatus with {0}, rtnCode:{1}, bytes:{2}", bytesRxed, fts.ToString, BitConverter.ToString(rxData).Replace("-", "")))
                End If

                Console.WriteLine("")
            Next
        End If
        Return m5eSerialNumber
    End Function

    ''' <summary>
    ''' The port list must be filled before the saved port is looked up. A saved port overrides the
    ''' device LoadDeviceList selected, and a port no longer present gives index -1, which clears
    ''' the selection.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        LoadDeviceList()

        ' The last tag ID goes into Label1, and HandleFormClosing saves it back from there.
        Label1.Text = My.Settings.LastTagID
        cboPort.SelectedIndex = cboPort.FindStringExact(My.Settings.COMPort)
        ' Power is stored in hundredths, so a stored 2500 shows 25. Setting Value raises
        ' nudTXPower_ValueChanged, which also passes the power to the controller.
        nudTXPower.Value = My.Settings.TXPower / 100
        ' Only TH and EU3 are restored here. Checking one raises OnRegionChecked, which sets the
        ' controller's region and saves the setting again.
        rbTH.Checked = (My.Settings.OperatingRegion = "TH")
        rbEU3Region.Checked = (My.Settings.OperatingRegion = "EU3")
    End Sub

#End Region

#Region "frmMain Event Handlers"

    ''' <summary>
    ''' This event handler stores the settings when the form closes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any value btnIncrement saved from txtTagID is replaced here by Label1's text.
        My.Settings.LastTagID = Label1.Text
        ' Stored as hundredths: 25.5 becomes 2550.
        My.Settings.TXPower = CUShort(nudTXPower.Value * 100)
        My.Settings.COMPort = cboPort.Text
        If Not IsNothing(mRdrMgr) Then
            ' Stops the reader while the form's controls still exist.
            mRdrMgr.Stop(2000)
        End If
    End Sub

    ''' <summary>
    ''' Fills the port box with the OS serial port names in sorted order, then appends the serial
    ''' number of each matching USB device. btnConnect_Click later tells the two kinds apart by
    ''' their prefix.
    ''' </summary>
    Private Sub LoadDeviceList()
        Dim ports As String() = SerialPort.GetPortNames()
        cboPort.Items.Clear()
        ' String sorting compares character by character, so "COM10" lands before "COM2".
        Array.Sort(ports)

        For Each port As String In ports
            cboPort.Items.Add(port)
        Next

        Dim devList As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.OK
        If FTDIUSBPort.GetDeviceList(devList, ftStatus) Then
            For Each dev As FTDI.DeviceInfo In devList
                If (dev.ID = GEMINI_UHF_PID) OrElse (dev.ID = M6e_DevKit_PID) Then
                    ' Items.Add returns the new index, so each matching device is selected in turn
                    ' and the last one added stays selected.
                    cboPort.SelectedIndex = cboPort.Items.Add(dev.SerialNumber)
                End If
            Next
        End If
    End Sub

#End Region



#Region "Form Delegates"
#Region "Inventory Data Delegates"
    ''' <summary>
    ''' Replaces the tag list with one line per tag in the batch, numbered from 1, and shows the
    ''' batch size.
    ''' </summary>
    Private Sub OnTagsRead(ByVal M5eCtrl As M5eControl, _
                           ByVal rfidTags As List(Of RenleTro.RFID.ThingMagic.C1G2.RFIDTag)) Handles mRdrMgr.RFIDTagsRead
        Try
            'Must cross thread boundary when calling from M5eControl 
            If Me.InvokeRequired Then
                ' BeginInvoke queues the same call with the same arguments on the UI thread and
                ' returns at once, so the reader's thread is not held up.
                Me.BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf OnTagsRead), New Object() {M5eCtrl, rfidTags})
                Exit Sub
            End If

            With Me.lstTagList
                .Items.Clear()
                Dim i As Integer = 1

                Me.lblTags.Text = "Tags Read: " & rfidTags.Count.ToString()

                For Each tag As RenleTro.RFID.ThingMagic.C1G2.RFIDTag In rfidTags
                    ' The two formats differ only by a space before the comma. Each uses
                    ' placeholders 0 to 2, so RSSI, antenna and frequency are passed but not
                    ' shown.
                    If tag.TagDataLength > 7 Then
                        'No room in display for entire UII
                        .Items.Add(String.Format("{0}: TAG: {1} , {2} ", _
                                                 i, tag.ToString(), tag.EmbeddedData.ToString(), _
                                                 tag.RSSI.ToString(), tag.Antenna, tag.Frequency))
                    Else
                        .Items.Add(String.Format("{0}: TAG: {1}, {2} ", _
                                                 i, tag.ToString(), tag.EmbeddedData.ToString(), _
                                                 tag.RSSI.ToString(), tag.Frequency))
                    End If
                    i += 1
                Next
            End With

        Catch ex As Exception
            ' Exceptions are logged rather than rethrown, so a bad batch does not break the event
            ' source. OnStatusChanged logs the same message.
            Logging(Logger.LogLevel.ERR, "cannot refresh Settings Chkstat", ex.Message)
        End Try
    End Sub

#End Region

#Region "State Callback"
    ''' <summary>
    ''' Maps each controller state to a localized status text. Idle re-enables Close and Reset and
    ''' sets auto-read from the settings, Gen2AutoInventory disables both buttons, and Stopped
    ''' refreshes the connect button.
    ''' </summary>
    Private Sub OnStatusChanged(ByVal M5eCtrl As M5eControl, _
                                ByVal state As M5eControl.CtrlState) Handles mRdrMgr.StatusChange
        Try
            If Me.InvokeRequired Then
                ' Invoke, unlike the other handlers' BeginInvoke, waits until the UI has taken the
                ' new state before the reader's thread goes on.
                Me.Invoke(New M5eControl.StatusChangeDelegate(AddressOf OnStatusChanged), M5eCtrl, state)
                Exit Sub
            End If

            Select Case state
                Case M5eControl.CtrlState.Idle
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_ready")
                    Me.btnClose.Enabled = True
                    Me.cmdResetControl.Enabled = True
                    Me.chkAutoRead.Checked = My.Settings.AutoReadByDefault
                Case M5eControl.CtrlState.Faulted
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_faulted")
                Case M5eControl.CtrlState.Stopped
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_stopped")
                    Call SetConnectedState(False)
                Case M5eControl.CtrlState.ReadingTag
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_read")
                Case M5eControl.CtrlState.WritingTag
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_write")
                Case M5eControl.CtrlState.Gen2AutoInventory
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_auto_inventory")
                    Me.btnClose.Enabled = False
                    Me.cmdResetControl.Enabled = False
                Case M5eControl.CtrlState.Gen2WriteEPC
                    Me.lblStatus.Text = My.Resources.ResourceManager.GetString("device_status_write_epc")
            End Select
        Catch ex As Exception
            Logging(Logger.LogLevel.ERR, "cannot refresh Settings Chkstat", ex.Message)
        End Try
    End Sub
#End Region

#Region "Read / Write Enable Callbacks"

    ''' <summary>
    ''' Acts as a toggle: a running read is stopped, otherwise reading starts with no timeout and
    ''' runs until stopped.
    ''' </summary>
    Private Sub btnInventory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnInventory.Click
        If Me.mRdrMgr.IsReading Then
            Me.mRdrMgr.StopReadTag()
            Exit Sub
        End If
        Me.mRdrMgr.StartReadTag(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Toggles writing like btnInventory_Click, but a new write sends the EPC text saved by the
    ''' last OnWriteEpcClick.
    ''' </summary>
    Private Sub OnWriteEnabledCheck(ByVal sender As Object, ByVal e As EventArgs)
        If Me.mRdrMgr.IsWriting Then
            Me.mRdrMgr.StopWriteTag()
            Exit Sub
        End If
        Me.mRdrMgr.StartWriteTag(WRITE_TIMEOUT_ms, New EPCMemory(_epcText))
    End Sub

#End Region

#Region "Write Data Callback"

    ''' <summary>
    ''' The value is space-stripped and left-padded with zeros to hBoxCount*4 characters (8, or 16
    ''' when cb128bit is checked), then placed after the command words. For example, "AB CD"
    ''' becomes "0000ABCD", and command "3000" gives "30000000ABCD". Longer input is not cut.
    ''' </summary>
    Private Sub OnWriteEpcClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnWriteID.Click
        Dim hBoxCount As Integer = 2
        Dim CALVENEX_Command_String As String
        CALVENEX_Command_String = Replace(Me.txtPC.Text, " ", "")
        If cb128bit.Checked Then
            hBoxCount = 4
        End If
        _epcText = Replace(Me.txtTagID.Text, " ", "").PadLeft(hBoxCount * 4, "0"c)
        _epcText = CALVENEX_Command_String & _epcText
        Dim epcData As EPCMemory = New EPCMemory(_epcText)
        ' The result arrives later through OnWriteDataResponse.
        If Me.mRdrMgr IsNot Nothing Then
            Me.mRdrMgr.StartWriteTag(WRITE_TIMEOUT_ms, epcData)
        End If
    End Sub

    ''' <summary>
    ''' Reports the write result through the tag ID's text color and a localized message in lblTags.
    ''' Setting BackColor to White raises txtTagID_BackColorChanged only if the color was different
    ''' before.
    ''' </summary>
    Private Sub OnWriteDataResponse(ByVal M5eCtrl As M5eControl, ByVal success As Boolean, _
                                    ByVal WrittenValue As EPCMemory, ByVal note As String) Handles mRdrMgr.WriteDataResponse
        If Me.InvokeRequired Then
            Me.BeginInvoke(New M5eControl.WriteDataResponseDelegate(AddressOf OnWriteDataResponse), New Object() {M5eCtrl, success, WrittenValue, note})
            Return
        End If
        If _hasFeature Then
            Me.btnWriteID.Enabled = True
        End If
        If success Then
            Me.txtTagID.ForeColor = Color.Green
            Me.txtTagID.BackColor = Color.White
            Me.lblTags.Text = My.Resources.ResourceManager.GetString("success_write")
            ' With auto-increment, the tag ID moves on at once to the next value, ready for the
            ' next write.
            If Me.cbAutoIncrement.Checked Then
                btnIncrement_Click(Me, Nothing)
                Return
            End If
        Else
            Me.txtTagID.ForeColor = Color.Red
            Me.txtTagID.BackColor = Color.White
            Me.lblTags.Text = My.Resources.ResourceManager.GetString("error_write")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the tag ID with the value one lower in hex, the same width, with spaces removed and
    ''' letters in upper case. "0000ABCD" gives "0000ABCC" and "00000100" gives "000000FF". Empty
    ''' text starts from a resource string, and the result is also saved as LastTagID.
    ''' </summary>
    Private Sub btnIncrement_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnIncrement.Click
        Dim uriline As String = Replace(Me.txtTagID.Text, " ", "")
        If Len(uriline) = 0 Then
            uriline = My.Resources.ResourceManager.GetString("webapi_default_uri")
        End If
        Me.txtTagID.Text = DecrementString(uriline, 1)
        My.Settings.LastTagID = Me.txtTagID.Text
    End Sub

#End Region

#Region "AUTO TAG READ CALLBACKS"

    Private Sub OnAutoReadToggled(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutoRead.Click
        ' Clicking always leaves the box checked; only OnStopClick clears it.
        Me.chkAutoRead.Checked = True
    End Sub

    Private Sub OnStopClick(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResetControl.Click
        Me.chkAutoRead.Checked = False
        Me.lblTags.Text = Nothing
        Me.lblTags.BackColor = SystemColors.Control
    End Sub

    ''' <summary>
    ''' A write result repaints the box white, which checks chkManualData.
    ''' </summary>
    Private Sub txtTagID_BackColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTagID.BackColorChanged
        If Me.txtTagID.BackColor = Color.White Then
            Me.chkManualData.Checked = True
        End If
    End Sub
#End Region


#End Region

#Region "Reader connection, region and power"

    ''' <summary>How long a write may look for its tag.</summary>
    Private Const WRITE_TIMEOUT_ms As Integer = 5000

    ''' <summary>Gives the reader the chosen device and connects, or disconnects when connected.</summary>
    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        ' Acts as a toggle: when connected, the same button stops the reader and resets the
        ' display.
        If mRdrMgr.IsConnected Then
            mRdrMgr.Stop(2000)
            SetConnectedState(False)
            Return
        End If
        ' Names starting with "COM" or "/dev/tty" are serial ports, e.g. "COM3". Anything else is
        ' one of the device serial numbers LoadDeviceList added.
        If cboPort.Text.StartsWith("COM") OrElse cboPort.Text.StartsWith("/dev/tty") Then
            mRdrMgr.ComPort = cboPort.Text
        Else
            mRdrMgr.SerialNumber = cboPort.Text
        End If
        ' Power is set before Start. The region was already set by OnRegionChecked.
        mRdrMgr.TxPower = nudTXPower.Value
        mRdrMgr.Start()
    End Sub

    Private Sub OnConnectionStatusChanged(connected As Boolean) Handles mRdrMgr.ConnectionStatusChanged
        If Me.InvokeRequired Then
            Me.BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf OnConnectionStatusChanged), connected)
            Return
        End If
        SetConnectedState(connected)
    End Sub

    ''' <summary>Shows whether the reader is connected (a stopped read leaves it connected).</summary>
    Private Sub SetConnectedState(connected As Boolean)
        ' A False notification still shows "Disconnect" while the controller reports it is
        ' connected.
        connected = connected OrElse mRdrMgr.IsConnected
        btnConnect.Text = If(connected, "Disconnect", "Connect")
        ' The port box is locked while connected, so the chosen device cannot change under an open
        ' connection.
        cboPort.Enabled = Not connected
    End Sub

    Private Sub nudTXPower_ValueChanged(sender As Object, e As EventArgs) Handles nudTXPower.ValueChanged
        ' This also runs when OnLoad restores the value, so the controller has the saved power
        ' before any connect.
        mRdrMgr.TxPower = nudTXPower.Value
    End Sub

    ''' <summary>The checked region is the one the reader is set to on connect, and is kept in the settings.</summary>
    Private Sub OnRegionChecked(sender As Object, e As EventArgs) Handles rbFCC.CheckedChanged, rbPRC.CheckedChanged, rbVN.CheckedChanged, rbTH.CheckedChanged, rbEU3Region.CheckedChanged
        Dim button = DirectCast(sender, RadioButton)
        ' Unchecking the previous button raises the event too; only the newly checked one acts.
        If Not button.Checked Then Return
        ' The button text must match a RegionCodes member name exactly, e.g. "EU3"; Enum.Parse
        ' throws for any other text.
        mRdrMgr.OperatingRegion = CType([Enum].Parse(GetType(RegionCodes), button.Text), RegionCodes)
        My.Settings.OperatingRegion = button.Text
    End Sub

    Private Sub Logging(level As Logger.LogLevel, text As String, detail As String)
        ' Appends ": {0}" so the detail follows the text, e.g. "cannot refresh Settings Chkstat:
        ' <message>".
        Logger.Log(level, text & ": {0}", detail)
    End Sub

    ''' <summary>The hex value less Count, as many digits wide as it was (0 steps down to all F).</summary>
    Private Function DecrementString(value As String, count As Integer) As String
        ' For each count, digits are scanned from the right. Each 0 passed over becomes F as a
        ' borrow, and the first nonzero digit drops by one. "A00" gives "9FF" and "000" gives
        ' "FFF". A count of 0 or less returns the upper-cased input.
        Dim digits = value.ToUpperInvariant().ToCharArray()
        For n As Integer = 1 To count
            For i As Integer = digits.Length - 1 To 0 Step -1
                ' A character that is not a hex digit makes Convert.ToInt32 throw a
                ' FormatException.
                Dim digit = Convert.ToInt32(digits(i).ToString(), 16)
                If digit > 0 Then
                    ' digit - 1 is in the range 0 to 14, so its "X" form is always one character.
                    digits(i) = (digit - 1).ToString("X")(0)
                    Exit For
                End If
                digits(i) = "F"c
            Next
        Next
        Return New String(digits)
    End Function

#End Region

End Class
