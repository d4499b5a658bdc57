Imports System.IO
Imports RenleTro
Imports RenleTro.Banjo
Imports RenleTro.FTDI
Imports RenleTro.FTDI.FTDI
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.Windows.Forms
Imports Newtonsoft.Json
Imports RenleTro.Threading
Imports RenleTro.Logger

Partial Public Class frmBanjoWrite
    Inherits System.Windows.Forms.Form


#Region "Members"

#End Region


    Private Function FindDeviceSerial() As String

        Dim sFTDI As String = Nothing

        Dim ftStatus As StatusCode = StatusCode.Other
        Dim dwNumDevs As UInteger

        ' If the device list cannot be built, no serial is returned and the failure status is
        ' written to the info box.
        If RenleTro.FTDI.FlashEeprom.FT_CreateDeviceInfoList(dwNumDevs, ftStatus) = True Then
            rtxtFTDIInfo.AppendText("Found " & dwNumDevs.ToString)
            rtxtFTDIInfo.AppendText(" FTDI devices" & vbNewLine)

          Else
            rtxtFTDIInfo.AppendText("Failed to create list: " & ftStatus.ToString & vbNewLine)
            Return Nothing
        End If

        ' With zero devices nothing is listed and the result stays Nothing.
        If dwNumDevs = 0 Then
            rtxtFTDIInfo.AppendText("Failed to create list: " & ftStatus.ToString & vbNewLine)
        Else
            Dim pA As List(Of FTDI.DeviceInfo) = Nothing

            ftStatus = StatusCode.Other

            If RenleTro.FTDI.FlashEeprom.FT_GetDeviceInfoList(pA, ftStatus) AndAlso pA.Count > 0 Then

                For Each device In pA
                    ' Only these two IDs count as the reader. If several devices match, the last
                    ' one in the list wins, because each match overwrites the serial.
                    If device.ID = &H1A0601 OrElse device.ID = &H1A0600 Then
                        sFTDI = device.SerialNumber
                    End If
                    ' Every device is listed, matched or not, so the operator can see what is
                    ' attached.
                    rtxtFTDIInfo.AppendText($"  Flags: {device.Flags}" & vbNewLine)
                    rtxtFTDIInfo.AppendText($"  Type: {device.Type.ToString}" & vbNewLine)
                    rtxtFTDIInfo.AppendText($"  ID: {device.ID}" & vbNewLine)
                    rtxtFTDIInfo.AppendText($"  LocID: {device.LocId}" & vbNewLine)
                    rtxtFTDIInfo.AppendText("  SerialNumber=" & device.SerialNumber & vbNewLine)
                    rtxtFTDIInfo.AppendText("  Description=" & device.Description & vbNewLine)
                    rtxtFTDIInfo.AppendText("" & vbNewLine)
                Next
            End If
        End If

        Return sFTDI

    End Function

#Region "Overrides"

    ''' <summary>
    ''' When the form creates, setup the form and our components.
    ''' </summary>
    ''' <param name="e">The args for this event.</param>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)

        'Silk screen code access logging.
        LoggerManager.Instance.Add(New MmaControlsLogger)

        'Setup the base directory for image, configs, etc.
        AppInfo.SetBaseDirectory()

		'Setup our form validator.
		_formValidator = New FormValidator

		'Hook us up to all the child controls.
		_formValidator.AddChildControls(Me, Nothing, "tbx", True)

		AddHandler _formValidator.ControlValidated, AddressOf UpdateButtonState

        'Deal with the printer control.
        _printerControl = New ZebraPrinterControl(_formValidator, Nothing, "Zebra Printer", True, True, HasStickerPrinterPort)

		AddHandler _printerControl.LabelPrinted, AddressOf OnLabelPrinted

		AddHandler _printerControl.ConnectionStatusChanged, AddressOf OnPrinterConnectionChanged

        _printerControl.Start()

        cmbFTDI.Text = Nothing
        m5eantennaPort1.Text = Nothing
        rtxtFTDIInfo.Text = Nothing

        tsslReader.Text = "Reader not connected"

        timerRFID.Interval = 1000
        timerRFID.Enabled = True

        ' A true result from Validate marks an error. A missing production record still gets a tag
        ' manager built from the fixed code 3006. Any other error leaves the tag manager Nothing.
        Dim response As DBResponse = CALVENEXData.GetACTUATOR128CALVENEXCode(1, 1, Now.Year, _actuator)
        If (AfterProduction.Validate(response)) Then
            If CType(response.ErrCode, DBErrorCodes) = DBErrorCodes.NoData Then
                lblstatus.Text = "Could not get Banjo during Production"
                _tagManager = CALVENEXConvert.CreateTagFactory128(CType(3006, UShort))
                Return
            End If
            lblstatus.Text = "Error getting Banjo: " & response.ErrMsg
            _tagManager = Nothing
            Return
        End If

        lblstatus.Text = _actuator.ToString

        ' Only a found Banjo record reaches here, so its code drives the tag factory.
        _tagManager = CALVENEXConvert.CreateTagFactory128(CType(_actuator.CALVENEXCoDEx, UShort))

    End Sub

#End Region

    Private ReadOnly Property IsConnected As Boolean
        Get
            ' Reports not connected until the printer control exists.
            Return If(_printerControl Is Nothing, False, _printerControl.PrinterFound)
        End Get
    End Property

    Private Sub OnPrinterConnectionChanged(ByVal arg1 As ZebraPrinterControl, ByVal connected As Boolean)

        ' Printer events can be raised off the UI thread, so the handler re-posts itself before
        ' touching controls.
        If InvokeRequired Then
            BeginInvoke(New ZebraPrinterControl.ConnectionStatusChangedDelegate(AddressOf OnPrinterConnectionChanged), arg1, connected)
        Else
            UpdateStatusLabel()
        End If
    End Sub

    Private Sub OnLabelPrinted(ByVal arg1 As ZebraPrinterControl, ByVal bStatus As Boolean, ByVal msg As String)

        If InvokeRequired Then
            BeginInvoke(New ZebraPrinterControl.LabelPrintedDelegate(AddressOf OnLabelPrinted), arg1, bStatus, msg)
        Else

            PrintTagRecord(bStatus, msg)
        End If

    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' Base closing runs first, then the reader and printer threads are joined with a 4000
        ' timeout.
        ThreadManager.JoinThreads(4000, _m5eControl, _printerControl)
    End Sub


#Region "Sticker Printing"

	Private Sub OnRefreshDevices(sender As Object, e As EventArgs)

        ' The timer is stopped so a tick cannot start a second scan. It is restarted only when no
        ' reader was matched, so polling ends once one is found.
        timerRFID.Enabled = False

        Dim bFound As Boolean = False

        Dim pA As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftStatus As StatusCode = StatusCode.Other

        If RenleTro.FTDI.FlashEeprom.FT_GetDeviceInfoList(pA, ftStatus) Then
            For Each device In pA
                If (device.ID = &H1A0601 OrElse device.ID = &H1A0600) Then
                    ' Runs once for each matching device.
                    SelectPrinterBySerial(device.SerialNumber)
                    bFound = True
                End If
            Next
        End If

        If Not bFound Then
            timerRFID.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Connects the reader that belongs to the given serial number.
    ''' </summary>
    ''' <param name="sSerialNumber">The serial number.</param>
    Private Sub SelectPrinterBySerial(ByVal sSerialNumber As String)

        ' An already connected reader only gets its power set. The serial and antenna are applied
        ' only when the reader is not connected.
        If _m5eControl.IsConnected Then
            If _m5eControl.SetPower(26) Then
                _featureEnabled = True
                UpdateConnectionState(True)
                Return
            End If
            tsslStatus.Text = "Could not set reader power"
            Return
        End If

        _m5eControl.SerialNumber = sSerialNumber
        _m5eControl.Antenna = Antennas.Port1
        ' Start comes after the serial number and antenna are set.
        _m5eControl.Start()
    End Sub

    Private Sub UpdateConnectionState(ByVal connected As Boolean)

        If Not connected Then
            tsslReader.Text = "Reader not connected"
        End If

        ' The print button is enabled whether or not the reader is connected.
        cmdPrintDeviceSticker.Enabled = True
    End Sub

    Private Sub SetPrinterActive(ByVal active As Boolean)

        Try
            If InvokeRequired Then
                BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf SetPrinterActive), active)
            ElseIf active Then
                tsslStatus.Text = "Reader connected"
                _featureEnabled = True
            Else
                tsslStatus.Text = "Reader disconnected"
            End If

        Catch ex As Exception
            ' Exceptions are logged, not rethrown, so a status update cannot crash the event
            ' source.
            LoggerManager.Log(LogLevel.Error, "Device Tester - SetPrinterActive - Exception: {0}", ex.Message)
        End Try
    End Sub

    Private Sub HandleReaderEvent(ByVal sender As M5eControl, ByVal code As UInteger)

    End Sub


#End Region

End Class
