' A Windows form that drives an RFID reader over a serial port or an FTDI USB link. It lists
' ports, connects, and shows the reader's properties. It reads tags into the reader's buffer and a
' list view, writes an EPC typed by the user, and kills a selected tag. The shared reader field is
' created by GetReader on connect and released by ClosePort on disconnect or form close.
' Connecting enables grpTagRead and btnWriteID, and disconnecting clears btnWriteID and
' grpTagRead.
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.ThingMagic.C1G2
Imports RenleTro.FTDI
Imports RenleTro.Banjo
Imports RenleTro.RFID.EPCglobal

Public Class Form1

    Private reader As MercuryComm
    ''' <summary>
    ''' Holds the last EPC hex string written by btnWriteID, with dashes removed and left-padded
    ''' with zeros to 24 digits.
    ''' </summary>
    Private autoIncrementValue As String = ""
    ''' <summary>
    ''' Kill password that is first written into a selected tag's reserved bank and then sent with
    ''' the kill command, so both steps use this same value.
    ''' </summary>
    Protected Const KillPass As UInteger = &HDEADC0DEUI

#Region "Form1 "

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        ' Set Global Defaults
        SetupApplication()

        ' A verbose debug log handler is added each time the form loads; the kill routine's
        ' results are reported through it.
        RenleTro.Logger.AddLogHandler(New RenleTro.DebugLogHandler(RenleTro.Logger.LogLevel.Verbose))

        Me.Text = "Reset Antenna Working Code " & My.Application.Info.Version.ToString()

        GetPorts()
    End Sub

    ''' <summary>Carries the settings of an earlier version over, once.</summary>
    Private Sub SetupApplication()
        If Not My.Settings.SettingsUpgraded Then
            My.Settings.Upgrade()
            My.Settings.SettingsUpgraded = True
        End If
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        ' The base handler runs first, then the reader is disconnected and disposed so the port is
        ' not left open after the form closes.
        ClosePort()
    End Sub

    Private Sub ClosePort()
        ' Any exception from disconnecting or disposing is swallowed, so closing or toggling the
        ' connection never fails here.
        Try
            If reader IsNot Nothing Then
                reader.Disconnect()
                reader.Dispose()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new MercuryComm on each call. A port name starting with COM or /dev/tty is opened
    ''' as a serial port at the given baud rate. Any other text, such as an FTDI serial number
    ''' listed by GetPorts, is opened as an FTDI USB device with 8 data bits, no parity and 1 stop
    ''' bit.
    ''' </summary>
    Private Function GetReader(usbPortNumber As String, baudrate As Integer) As Boolean

        reader = New MercuryComm()

        If cboPort.Text.StartsWith("COM") OrElse cboPort.Text.StartsWith("/dev/tty") Then

            reader.BaudRate = baudrate

            reader.Connect(cboPort.Text)

        Else

            Dim settings As RenleTro.FTDI.FTDIUSBConnection = New RenleTro.FTDI.FTDIUSBConnection(cboPort.Text, baudrate, RenleTro.FTDI.FTDI.Data_Bits.BITS_8, RenleTro.FTDI.FTDI.Parity.NONE, RenleTro.FTDI.FTDI.Stop_Bits.STOP_BITS_1)

            reader.Connect(settings)

        End If

        Return reader.isConnected

    End Function

    Private Sub GetPorts()

        Dim mListUSBReaders() As String = RenleTro.FTDI.FTDI.GetPorts
        cboPort.Items.Clear()
        ' Sorted case-insensitively so that, for example, com10 and COM2 order by text and not by
        ' letter case.
        Array.Sort(mListUSBReaders, StringComparer.OrdinalIgnoreCase)

        For Each item As String In mListUSBReaders

            cboPort.Items.Add(item)

        Next item

        Dim mts As List(Of RenleTro.FTDI.FTDI.DeviceInfo) = Nothing
        Dim s As RenleTro.FTDI.FTDI.StatusCode = RenleTro.FTDI.FTDI.StatusCode.OK

        ' FTDI devices whose ID equals MercuryComm.FTDIUSB_PID are appended by serial number and
        ' selected; with several matches, the last one added stays selected.
        If FTDIUSBPort.GetDeviceList(mts, s) Then
            For Each item As RenleTro.FTDI.FTDI.DeviceInfo In mts
                If item.ID = MercuryComm.FTDIUSB_PID Then
                    cboPort.SelectedIndex = cboPort.Items.Add(item.SerialNumber)
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Acts as a toggle: a connected reader is queried and closed, otherwise a new connection is
    ''' tried.
    ''' </summary>
    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click

        If reader IsNot Nothing Then

            If reader.isConnected Then

                grpTagRead.Enabled = False

                ' Query Reader Properties & display on form, while the reader is still open
                DisplayProperties()

                ClosePort()
                btnConnect.Text = "Connect"

                cboPort.Enabled = True
                btnWriteID.Enabled = False

                Return

            End If
        End If

        ' The baud rate is fixed at 115200 for both serial and FTDI connections.
        If GetReader(cboPort.Text, 115200) Then

            grpTagRead.Enabled = True

            tsslReaderStatus.Text = "Connected: " & cboPort.Text
            btnConnect.Text = "Disconnect"

            ' Query Reader Properties & display on form
            DisplayProperties()

            cboPort.Enabled = False
            btnWriteID.Enabled = True

        End If

    End Sub


    Private Sub DisplayProperties()

        lblSupportedProtocols.Text = reader.SupportedProtocols
        lblHWVersion.Text = reader.HardwareVersion
        lblApplicationFWDate.Text = reader.ApplicationFWDate
        lblFWVersion.Text = reader.ApplicationFWVersion
        lblBLVersion.Text = reader.BootLoaderVersion

    End Sub

    Private Sub btnReadMultiple_Click(sender As Object, e As EventArgs) Handles btnReadMultiple.Click
        Dim tagCount As Byte = 0
        ' The count is reset first so a failed read leaves 0 on screen.
        lblNumTags.Text = "0"

        If reader.ReadTagMultiple(500, tagCount) Then
            lblNumTags.Text = tagCount.ToString()
        End If
    End Sub


    Private Sub btnGetTags_Click(sender As Object, e As EventArgs) Handles btnGetTags.Click

        Dim tagIDs As List(Of C1G2.RFIDTag) = Nothing
        lsvTags.Items.Clear()

        ' Requesting read count and RSSI metadata fills the second and third list columns; each
        ' row keeps the tag's PC word in its Tag property.
        If reader.GetTagsInBuffer(MetaDataFlags.READCOUNT Or MetaDataFlags.RSSI, tagIDs) Then

            For Each cTag As C1G2.RFIDTag In tagIDs

                Dim lsvItem As ListViewItem = New ListViewItem(New String() {cTag.EPCString, cTag.ReadCount.ToString(), cTag.RSSI.ToString()})

                lsvItem.Tag = cTag.PC

                lsvTags.Items.Add(lsvItem)

            Next

        End If
    End Sub

    Private Sub btnClearTagBuffer_Click(sender As Object, e As EventArgs) Handles btnClearTagBuffer.Click
        reader.ClearTagBuffer()
    End Sub

    Private Sub btnWriteID_Click(sender As Object, e As EventArgs) Handles btnWriteID.Click
        ' For example, "12-34" becomes twenty zeros followed by 1234: 24 hex digits, which make 12
        ' bytes, or the 6 words that ToUShortArray(6) takes.
        autoIncrementValue = txtTagID.Text.Replace("-", "").PadLeft(24, "0"c)
        Dim epcBytes() As UShort = New WordBuffer(AddressExtensions.HexToByteArray(autoIncrementValue)).ToUShortArray(6)

        If reader IsNot Nothing Then

            ' Gen2 EPC memory holds the CRC at word 0 and the PC at word 1, so the EPC is written
            ' from word 2. The text box turns green on success and red on failure.
            If reader.C1G2WriteMemoryBank(2UI, MemoryBank.Epc, UInt32.MaxValue, epcBytes) Then

                txtTagID.BackColor = Color.LightGreen
                txtTagID.ForeColor = Color.Black

            Else

                txtTagID.BackColor = Color.LightCoral
                txtTagID.ForeColor = Color.Black

            End If
        End If

    End Sub

    Private Sub btnReadTID_Click(sender As Object, e As EventArgs) Handles btnReadTID.Click
        Dim antennaByte As Byte = 0
        lblNumTags.Text = "0"

        If reader.ReadTagMultipleWithData(AntennaSelection.Normal, MemoryBank.TidMemory, 2, CByte(&H8), 0, antennaByte) Then
            ' The byte filled by ReadTagMultipleWithData is shown as the tag count.
            lblNumTags.Text = antennaByte.ToString()
        End If
    End Sub

    Private Sub btnReadTagSingle_Click(sender As Object, e As EventArgs) Handles btnReadTagSingle.Click

        Dim tag As C1G2.RFIDTag = Nothing
        lsvTags.Items.Clear()

        ' Only the EPC is listed, although read count and RSSI metadata are requested.
        If reader.ReadTagSingle(tag, MetaDataFlags.READCOUNT Or MetaDataFlags.RSSI, 500) Then
            Dim item As ListViewItem = New ListViewItem(tag.EPCString)
            item.Tag = tag.PC
            lsvTags.Items.Add(item)
        End If

    End Sub

    Private Sub tsmiKillTag_Click(sender As Object, e As EventArgs) Handles tsmiKillTag.Click

        ' Runs only when exactly one list row is selected; its first column is the EPC in hex,
        ' used as a UII select filter.
        If lsvTags.SelectedItems.Count = 1 Then

            Dim epc() As Byte = AddressExtensions.HexToByteArray(lsvTags.SelectedItems(0).Text)

            Dim selectFilter As SelectFilter = New SelectFilter(SelectContents.UII, False, False, 0, 0, epc)

            ' ToString("X8") gives 8 hex digits, which become two 16-bit words, the size of a Gen2
            ' kill password stored at word 0 of the reserved bank.
            Dim killPassword() As UShort = AddressExtensions.HexToUshortArray(KillPass.ToString("X8"))

            If reader.C1G2WriteMemoryBank(0, MemoryBank.Reserved, 0, selectFilter, killPassword, 500) Then

                ' The kill is tried only after the password write succeeded, and either outcome is
                ' logged with the reader's last status code and message.
                If reader.C1G2KillTag(KillPass, selectFilter) Then
                    RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, "Tag was killed.", New Object() {})
                Else
                    RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, "Tag was not killed. Error {0}: {1}", New Object() {reader.LastStatusCode, reader.LastStatusMessage})
                End If

            Else
                RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, "Kill password was not written. Error {0}: {1}", New Object() {reader.LastStatusCode, reader.LastStatusMessage})
            End If

        End If


    End Sub

#End Region

End Class
