' Connects to a UHF RFID reader through an M5eControl, addressed either by a serial port name or
' by an FTDI USB serial number, and runs a mass tag clear, listing every tag the reader reports.
' Reader events may arrive off the UI thread, so each handler re-posts itself with BeginInvoke
' before touching controls. Tag rows are keyed by TID, so repeated events for one tag update its
' status instead of adding rows. mbConnected is set by the connect button and the connection
' event, and is read when the reader reports Stopped to decide which controls are enabled. The
' chosen port and TX power are restored from My.Settings on load and saved on closing.
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.FTDI

Public Class frmMassTagClear
#Region "Private Variables"
    ''' <summary>
    ''' Becomes True only when ConnectionStatusChanged reports True, and False only after a
    ''' successful Stop from the connect button.
    ''' </summary>
    Private mbConnected As Boolean = False
    ''' <summary>
    ''' Counts each event whose record carries Verified status, not distinct rows; it is reset when
    ''' a mass clear starts.
    ''' </summary>
    Private miTagCount As Integer = 0
#End Region

    ''' <summary>
    ''' Compared with FTDI DeviceInfo.ID to pick out reader devices; a matching device is listed and
    ''' addressed by its serial number rather than a COM port.
    ''' </summary>
    Public Const GEMINI_UHF_PID As UInt32 = &H403A629UI
    Public Const M6e_DevKit_PID As UInt32 = &H403A62AUI

#Region "mRdrMgr Methods"
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the reader's events; the instance is
    ''' created with the form.
    ''' </summary>
    Private WithEvents mRdrMgr As New M5eControl
#End Region

    ''' <summary>
    ''' Returns the serial number of a matching FTDI device, or Nothing when the device count cannot
    ''' be read or is zero, logging every device it enumerates.
    ''' </summary>
    Private Function CheckFTDIDevices() As String

        Dim sComPort As String = Nothing

        Dim stat As FTDI.StatusCode
        Dim i As UInt32
        Dim listOfDevices As List(Of FTDI.DeviceInfo)
        If FTDIUSBPort.GetNumberAttachedDevices(i, stat) Then
            Log("FT_CreateDeviceInfoList: " & i.ToString())
            Log("")
        Else
            Log("FT_CreateDeviceInfoList failed (" & stat.ToString() & ")")
            Return Nothing
        End If

        If i = 0 Then
            Log("FT_CreateDeviceInfoList failed (" & stat.ToString() & ")")
            Return Nothing
        End If
        listOfDevices = Nothing

        If (FTDIUSBPort.GetDeviceList(listOfDevices, stat)) Then
            If listOfDevices.Count > 0 Then
                For Each di As FTDI.DeviceInfo In listOfDevices
                    If (di.ID = GEMINI_UHF_PID OrElse di.ID = M6e_DevKit_PID) Then
                        ' A later match overwrites an earlier one, so with two readers attached
                        ' the last one listed wins.
                        sComPort = di.SerialNumber
                    End If
                    Log("DeviceNo: " & String.Format("{0:X}", di.Flags))
                    Log("Type: " & di.Type.ToString())
                    Log("ID: " & String.Format("{0:X}", di.ID))
                    Log("LocID: " & String.Format("{0:X}", di.LocId))
                    Log("SerialNumber: " & di.SerialNumber)
                    Log("Description: " & di.Description)
                    Log("")
                Next
            End If
        End If

        Return sComPort
    End Function

    Private Sub Log(Text As String)
        frmMain.Log(RenleTro.Logger.LogLevel.Debug, Text)
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
        ListComPorts()
        ' FindStringExact returns -1 when the saved port is no longer listed, which clears any
        ' selection ListComPorts made.
        cboPort.SelectedIndex = cboPort.FindStringExact(My.Settings.ComPort)
        ' The setting holds power times 100 as an integer, so a stored 2750 shows as 27.50.
        nudTXPower.Value = CDec(My.Settings.TXPower / 100)
    End Sub

    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        ' Multiplying by 100 before CInt keeps two decimals: 27.5 is stored as 2750.
        My.Settings.TXPower = CInt(nudTXPower.Value * 100)
        My.Settings.ComPort = cboPort.Text
        If Not mRdrMgr Is Nothing Then
            mRdrMgr.Stop(2000)
        End If
    End Sub

    ''' <summary>
    ''' Lists sorted system serial ports first, then appends each matching FTDI reader's serial
    ''' number and selects it, so the last reader found ends up selected; if the FTDI list cannot be
    ''' read, only serial ports appear.
    ''' </summary>
    Private Sub ListComPorts()
        Dim asPortNames() As String = IO.Ports.SerialPort.GetPortNames()
        cboPort.Items.Clear()
        Array.Sort(asPortNames)
        For Each sPort As String In asPortNames
            cboPort.Items.Add(sPort)
        Next
        Dim listOfDevices As List(Of FTDI.DeviceInfo) = Nothing
        Dim stat As FTDI.StatusCode
        If FTDIUSBPort.GetDeviceList(listOfDevices, stat) Then
            For Each di As FTDI.DeviceInfo In listOfDevices
                If (di.ID = GEMINI_UHF_PID OrElse di.ID = M6e_DevKit_PID) Then
                    cboPort.SelectedIndex = cboPort.Items.Add(di.SerialNumber)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Acts as a toggle. When connected, a failed Stop leaves the form in the connected state with
    ''' a status message; when disconnected, Start is called and the result arrives later through
    ''' ConnectionStatusChanged.
    ''' </summary>
    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        If mRdrMgr.isConnected Then
            If mRdrMgr.Stop(1000) Then
                mbConnected = False
                btnConnect.Text = "Connect"
                UpdateConnectionControls(False)
                Return
            End If
            lblReaderStatus.Text = "Disconnect Failed"
            Return
        End If

        If cboPort.SelectedIndex = -1 Then
            MessageBox.Show("No Response from reader.  Possible firmware age issue.", "Failure Connecting", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        ' Entries not shaped like a serial port name are the FTDI serial numbers added by
        ' ListComPorts.
        If cboPort.Text.StartsWith("COM") OrElse cboPort.Text.StartsWith("/dev/tty") Then
            mRdrMgr.ComPort = cboPort.Text
        Else
            mRdrMgr.SerialNumber = cboPort.Text
        End If
        mRdrMgr.Antenna = Antennas.NONE
        mRdrMgr.Start()
    End Sub

    ''' <summary>
    ''' Mass clear is usable only while connected, while port choice and rescanning are usable only
    ''' while disconnected; the Connect caption is reset only on disconnect.
    ''' </summary>
    Private Sub UpdateConnectionControls(bConnected As Boolean)
        If bConnected = False Then
            btnConnect.Text = "Connect"
            lblFWVersion.Text = ""
        End If
        btnMassClear.Enabled = bConnected
        cboPort.Enabled = (bConnected = False)
        btnRescanCOMPorts.Enabled = (bConnected = False)
    End Sub

    Private Sub OnConnectionStatusChanged(bStatus As Boolean) Handles mRdrMgr.ConnectionStatusChanged
        Try
            If Me.InvokeRequired Then
                ' BeginInvoke queues the same method with the same argument on the UI thread and
                ' returns at once, so the branches below run only on the UI thread.
                Me.BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf OnConnectionStatusChanged), bStatus)
            ElseIf (bStatus) Then
                lblReaderStatus.Text = "Not Reading"
                mbConnected = True
                btnConnect.Text = "Disconnect"
                UpdateConnectionControls(True)
            Else
                ' A False status only changes the label; controls are updated through the Stopped
                ' state instead.
                lblReaderStatus.Text = "Not Connected"
            End If
        Catch ex As Exception
            frmMain.Log(RenleTro.Logger.LogLevel.Error, "frmMassTagClear.OnConnectionStatusChanged: Exception: {0}", ex.Message)
            frmMain.ShowErrorLog()
        End Try
    End Sub

    ''' <summary>
    ''' Read, verified and write-result events all feed AddListItemToTagList, so each only refreshes
    ''' the tag's row; exceptions here open the error log without logging a message.
    ''' </summary>
    Private Sub OnMassTagRead(sender As Object, c As TagRecord) Handles mRdrMgr.MassTagRead
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New M5eControl.MassTagReadDelegate(AddressOf OnMassTagRead), sender, c)
            Else
                AddListItemToTagList(c)
            End If
        Catch ex As Exception
            frmMain.ShowErrorLog()
        End Try
    End Sub

    Private Sub OnMassTagVerified(sender As Object, c As TagRecord) Handles mRdrMgr.MassTagVerified
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New M5eControl.MassTagVerifiedDelegate(AddressOf OnMassTagVerified), sender, c)
            Else
                AddListItemToTagList(c)
            End If
        Catch ex As Exception
            frmMain.ShowErrorLog()
        End Try
    End Sub

    Private Sub OnMassTagWriteResult(sender As Object, c As TagRecord, success As Boolean, msg As String) Handles mRdrMgr.MassTagWriteResult
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New M5eControl.MassTagWriteResultDelegate(AddressOf OnMassTagWriteResult), sender, c, success, msg)
            Else
                ' The success flag and message are not shown; the row reflects only the record's
                ' status.
                AddListItemToTagList(c)
            End If
        Catch ex As Exception
            frmMain.ShowErrorLog()
        End Try
    End Sub

    ''' <summary>
    ''' Setting the item Name to the TID is what lets IndexOfKey find the row on later events. A new
    ''' row is numbered Count + 1, so with three rows the next is 4; Str prefixes positive numbers
    ''' with a space.
    ''' </summary>
    Private Sub AddListItemToTagList(c As TagRecord)
        Dim lvi As ListViewItem
        Dim intIndex As Integer = lsvTagList.Items.IndexOfKey(c.TID)

        Dim intUniqueIndex As Int32 = lsvTagList.Items.Count + 1
        If intIndex = -1 Then
            Dim sa(3) As String
            sa(0) = Str(intUniqueIndex)
            sa(1) = c.TID
            sa(2) = c.Tag.EpcString
            sa(3) = c.Status.ToString()
            lvi = New ListViewItem(sa)
            lvi.Name = c.TID
            lsvTagList.Items.Add(lvi)
            ' Scrolls the newest tag into view.
            lsvTagList.TopItem = lvi
        Else
            lvi = lsvTagList.Items(intIndex)
            ' Only the status column changes for a known tag; its number and EPC stay as first
            ' recorded.
            lvi.SubItems(3).Text = c.Status.ToString()
        End If

        If c.Status = TagRecord.TagStatus.Verified Then
            miTagCount += 1
        End If
        lblCount.Text = miTagCount.ToString()

    End Sub

    Private Sub OnReaderChipIdChange(sender As M5eControl, chipId As UInt32) Handles mRdrMgr.ReaderChipIdChange
        If Me.InvokeRequired Then
            Me.BeginInvoke(New M5eControl.ReaderChipIdChangeDelegate(AddressOf OnReaderChipIdChange), sender, chipId)
            Return
        End If
        ' Shown in hexadecimal; unlike the other handlers this one has no exception handling.
        lblChipId.Text = chipId.ToString("X")
    End Sub

    Private Sub OnReaderInformationChange(sender As M5eControl, ri As ReaderInformation, s As String) Handles mRdrMgr.ReaderInformationChange
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New M5eControl.ReaderInformationChangeDelegate(AddressOf OnReaderInformationChange), sender, ri, s)
            Else
                lblFWVersion.Text = ri.FirmwareVersion.ToString()
                lblReaderSN.Text = s
                ' Bounds the power control to the reader's reported range, which can clamp the
                ' current value into that range.
                nudTXPower.Minimum = CDec(sender.MinTxPower_dBm)
                nudTXPower.Maximum = CDec(sender.MaxTxPower_dBm)
            End If
        Catch ex As Exception
            frmMain.Log(RenleTro.Logger.LogLevel.Error, "frmMassTagClear.OnReaderInformationChange: Exception: {0}", ex.Message)
            frmMain.ShowErrorLog()
        End Try
    End Sub

    Private Sub OnCtrlStatusChanged(sender As M5eControl, st As M5eControl.CtrlState) Handles mRdrMgr.StatusChange
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New M5eControl.StatusChangeDelegate(AddressOf OnCtrlStatusChanged), sender, st)
            Else
                Select Case st
                    Case M5eControl.CtrlState.Idle
                        lblReaderStatus.Text = "Idle"
                        ' Idle is where the button returns to its start caption after the interim
                        ' "Starting..." or "Stopping..." text.
                        btnMassClear.Text = "Start Mass Clear"
                        btnMassClear.Enabled = True
                    Case M5eControl.CtrlState.Faulted
                        lblReaderStatus.Text = "Faulted"
                    Case M5eControl.CtrlState.Stopped
                        lblReaderStatus.Text = "Stopped"
                        ' Stopped comes from a stopped read and from the worker's end after a
                        ' Disconnect, so the controls follow the connection.
                        UpdateConnectionControls(mbConnected)
                    Case M5eControl.CtrlState.ReadingTag
                        lblReaderStatus.Text = "ReadingTag"
                    Case M5eControl.CtrlState.WritingTag
                        lblReaderStatus.Text = "WritingTag"
                    Case M5eControl.CtrlState.MassTagClear
                        lblReaderStatus.Text = "MassTagClear"
                        ' Reaching this state replaces "Starting..." with the stop caption.
                        btnMassClear.Text = "Stop Mass Clear"
                    Case M5eControl.CtrlState.Gen2WriteEPC
                        lblReaderStatus.Text = "Gen2WriteEPC"
                    Case Else
                End Select
            End If
        Catch ex As Exception
            frmMain.Log(RenleTro.Logger.LogLevel.Error, "frmMassTagClear.OnCtrlStatusChanged: Exception: {0}", ex.Message)
            frmMain.ShowErrorLog()
        End Try
    End Sub

    Private Sub btnMassClear_Click(sender As Object, e As EventArgs) Handles btnMassClear.Click
        ' When idle, the list, label and counter are cleared before starting, so counts cover one
        ' run; otherwise the click requests a stop with a 1000 ms wait.
        If mRdrMgr.IsIdle Then
            lsvTagList.Items.Clear()
            lblCount.Text = "0"
            miTagCount = 0
            mRdrMgr.StartMassTagClear(cbUniqueEPC.Checked)
            btnMassClear.Text = "Starting..."
            Return
        End If
        mRdrMgr.StopMassTagClearWithWait(1000)
        btnMassClear.Text = "Stopping..."
    End Sub

    Private Sub btnRescanCOMPorts_Click(sender As Object, e As EventArgs) Handles btnRescanCOMPorts.Click
        ListComPorts()
    End Sub

    Private Sub nudTXPower_ValueChanged(sender As Object, e As EventArgs) Handles nudTXPower.ValueChanged
        ' Every value change is forwarded to the reader, including the one made while loading
        ' settings.
        mRdrMgr.TxPower = nudTXPower.Value
    End Sub

    Private Sub cbUniqueEPC_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Clicking either label copies its text to the clipboard.
    ''' </summary>
    Private Sub lblChipId_Click(sender As Object, e As EventArgs) Handles lblChipId.Click
        Clipboard.Clear()
        Clipboard.SetText(lblChipId.Text)
    End Sub

    Private Sub lblReaderSN_Click(sender As Object, e As EventArgs) Handles lblReaderSN.Click
        Clipboard.Clear()
        Clipboard.SetText(lblReaderSN.Text)
    End Sub
End Class
