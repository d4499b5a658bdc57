Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.EPCglobal.TDS

''' <summary>
''' Tag Duplicate: finds the USB reader, reads the tag in the field and shows its EPC, then writes that EPC onto the
''' next tag presented.
''' </summary>
Public Class frmDuplicate
    ''' <summary>
    ''' Given to StartWriteTag as its first argument each time Write is pressed.
    ''' </summary>
    Private Const WRITE_TIMEOUT_ms As Integer = 5000

    ''' <summary>
    ''' Stays Nothing until tmrFindReader_Tick detects a reader, which is why OnFormClosing tests
    ''' it; its events can arrive on another thread, so each handler below re-posts itself to the UI
    ''' thread.
    ''' </summary>
    Private WithEvents mRdrMgr As M5eControl
    ''' <summary>
    ''' Set only when a read finds exactly one tag; btnWrite is enabled only after that, so the
    ''' write handlers can rely on it.
    ''' </summary>
    Private mSourceTag As C1G2.RFIDTag
    ''' <summary>
    ''' True only from a Read press until the next RFIDTagsRead event; tag reports arriving at any
    ''' other time are ignored.
    ''' </summary>
    Private mReading As Boolean

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' Polls once a second until a USB reader shows up.
        tmrFindReader.Interval = 1000
        tmrFindReader.Enabled = True
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        tmrFindReader.Enabled = False
        If mRdrMgr IsNot Nothing Then mRdrMgr.Stop(2000)
    End Sub

    Private Sub tmrFindReader_Tick(sender As Object, e As EventArgs) Handles tmrFindReader.Tick
        Dim serialNumber As String = Nothing
        If Not M5eControl.DetectUSBReader(serialNumber) Then Return
        ' Polling stops at the first reader found, so only one M5eControl is ever created.
        tmrFindReader.Enabled = False
        lblReaderStatus.Text = serialNumber & ": Connecting"
        mRdrMgr = New M5eControl() With {.SerialNumber = serialNumber}
        mRdrMgr.Start()
    End Sub

    Private Sub OnConnectionStatusChanged(connected As Boolean) Handles mRdrMgr.ConnectionStatusChanged
        If InvokeRequired Then
            ' BeginInvoke queues the call on the UI thread without blocking the reader's thread.
            BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf OnConnectionStatusChanged), connected)
            Return
        End If
        lblReaderStatus.Text = mRdrMgr.SerialNumber & If(connected, ": Connected", ": Disconnected")
        btnRead.Enabled = connected
    End Sub

    Private Sub btnRead_Click(sender As Object, e As EventArgs) Handles btnRead.Click
        mReading = True
        lblResult.Text = "Reading..."
        mRdrMgr.ReadTag(500)
    End Sub

    Private Sub OnTagsRead(sender As M5eControl, tags As List(Of C1G2.RFIDTag)) Handles mRdrMgr.RFIDTagsRead
        If InvokeRequired Then
            BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf OnTagsRead), sender, tags)
            Return
        End If
        If Not mReading Then Return
        mReading = False
        ' Only a single tag in the field gives an unambiguous source; zero or several leave
        ' mSourceTag as it was and keep Write in its previous state.
        If tags.Count <> 1 Then
            lblResult.Text = If(tags.Count = 0, "No tag found", "More than one tag found")
            Return
        End If
        mSourceTag = tags(0)
        lblEPC.Text = mSourceTag.EPCString
        lblResult.Text = "Present the tag to write, then press Write"
        btnWrite.Enabled = True
    End Sub

    Private Sub btnWrite_Click(sender As Object, e As EventArgs) Handles btnWrite.Click
        ' The data starts with the source PC as four hex digits, then the EPC hex: PC &H3000 and
        ' EPC "E2001234" give "3000E2001234", so the target gets the same PC (EPC length) as well.
        lblResult.Text = "Writing..."
        ' The write starts at the PC word, so the PC goes first.
        mRdrMgr.StartWriteTag(WRITE_TIMEOUT_ms, New EPCMemory(mSourceTag.PC.ToString("X4") & mSourceTag.EPCString))
    End Sub

    Private Sub OnWriteDataResponse(sender As M5eControl, success As Boolean, written As EPCMemory, failedMsg As String) Handles mRdrMgr.WriteDataResponse
        If InvokeRequired Then
            BeginInvoke(New M5eControl.WriteDataResponseDelegate(AddressOf OnWriteDataResponse), sender, success, written, failedMsg)
            Return
        End If
        lblResult.Text = If(success, "Written: " & mSourceTag.EPCString, "Failed: " & failedMsg)
        lblResult.BackColor = If(success, Color.LightGreen, Color.LightCoral)
    End Sub
End Class
