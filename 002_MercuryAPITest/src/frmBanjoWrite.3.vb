Imports System.IO
Imports RenleTro.Banjo
Imports RenleTro.Configuration
Imports RenleTro.FTDI
Imports RenleTro.Logger
Imports RenleTro.RFID
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.ThingMagic.C1G2
Imports RenleTro.Windows.Forms
Imports Newtonsoft.Json

Partial Public Class frmBanjoWrite
    Inherits System.Windows.Forms.Form

#Region " Members "
#End Region

#Region " Event Processing "
    Private Sub OnReaderInformationChanged(sender As M5eControl, info As ReaderInformation, message As String)
        Try

            ' BeginInvoke queues this handler on the UI thread and returns at once, so reader
            ' events never touch controls from the reader's thread.
            If InvokeRequired Then
                BeginInvoke(New M5eControl.ReaderInformationChangeDelegate(AddressOf OnReaderInformationChanged), sender, info, message)
            Else
                Me.txtReaderStatus.Text = info.CurrentReaderState.ToString
                Me.lblReaderStatus.ForeColor = If(info.ReaderConnected, Color.Lime, Color.Red)
                Me.btnReconnect.Visible = info.ReaderConnected
            End If

        Catch ex As Exception

            Logger.Log(LogLevel.Error, "Error processing M5E Reader Information Change", ex)

        End Try
    End Sub

    Private Sub OnRFIDTagsRead(sender As M5eControl, tags As List(Of RFIDTag))
        Try

            If InvokeRequired Then
                BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf OnRFIDTagsRead), sender, tags)
                Return
            End If

            ' Only a read of exactly one tag updates the display. Zero or several tags leave it as
            ' it was, but the read button is still re-enabled below.
            If tags.Count = 1 Then

                Me._currentTag = tags(0)

                ' TryCast yields Nothing on a type mismatch. The Epc96Data branch is tested first,
                ' so it wins if both casts succeed.
                Dim eActiv As Epc96Data = TryCast(_currentTag.EPCData, Epc96Data)

                Dim x As ACTUATOR128 = TryCast(_currentTag.EPCData, ACTUATOR128)

                If eActiv IsNot Nothing Then

                    Me.txtTagEPC.Text = betterToString(eActiv)
                    Me.lblEPC.Text = betterToString(eActiv)

                    'Assign Actuator 128
                    _currentFilter = ACTUATOR128.create(ACTUATOR128.FilterValues.vAll,
                                                        eActiv.Vapid,
                                                        eActiv.Sku,
                                                        eActiv.BatchLot,
                                                        eActiv.SerialNumber,
                                                        eActiv.Count)
                    ' The filter built above is shown with a 0x prefix. OnFilterUpdated and
                    ' OnWriteDataResponse use this same filter later.
                    Me.txtTagPC.Text = String.Format("0x{0}", betterToString(_currentFilter))

                    btnLockTag.Visible = _featureEnabled

                ElseIf x IsNot Nothing Then

                    Me.txtTagEPC.Text = betterToString(x)

                    Dim y As UInt64 = x.SerNum
                    Me.lblEPC.Text = y.ToString()

                    Dim lookupRes As TagObservation = Nothing
                    Dim storedTag As DBResponse = TagObservation.Lookup(x, lookupRes)

                    ' The lock button is offered only when the lookup reports a serial-number
                    ' error.
                    btnLockTag.Visible = CBool(storedTag.ErrCode = DBResponse.eError.STC_SERIAL_NUMBER_ERROR)

                    ' Both branches overwrite the EPC text set above. The false branch shows the
                    ' lookup result, and the other branch shows the response's error message.
                    If Not storedTag Then

                        Me.txtTagEPC.Text = String.Format("Err: {0}", lookupRes)

                    Else

                        Me.txtTagEPC.Text = String.Format("Err: {0}", storedTag.ErrMsg)

                    End If

                Else

                    Me.lblEPC.Text = String.Format("EPC: {0}", CStr(_currentTag.EPCData))

                End If

            End If

            ' This runs for every tag count, including zero.
            Me.btnRead.Enabled = True

        Catch ex As Exception

            Logger.Log(LogLevel.Error, "Error processing M5E Tags Read", ex)

        End Try
    End Sub

    Private Sub OnStatusChanged(sender As M5eControl, state As M5eControl.CtrlState)
        Try

            If InvokeRequired Then
                BeginInvoke(New M5eControl.StatusChangeDelegate(AddressOf OnStatusChanged), sender, state)
                Return
            End If

            ' Every listed state re-enables start. Only Stopped also offers reconnect.
            Select Case state
                Case M5eControl.CtrlState.Idle
                    btnStart.Enabled = True
                Case M5eControl.CtrlState.Faulted
                    btnStart.Enabled = True
                Case M5eControl.CtrlState.Stopped
                    btnStart.Enabled = True
                    btnReconnect.Visible = True
                Case M5eControl.CtrlState.ReadingTag
                    btnStart.Enabled = True
                Case M5eControl.CtrlState.WritingTag
                    btnStart.Enabled = True
                Case M5eControl.CtrlState.Gen2AutoInventory
                    btnStart.Enabled = True
                Case M5eControl.CtrlState.Gen2WriteEPC
                    btnStart.Enabled = True
            End Select

        Catch ex As Exception

            Logger.Log(LogLevel.Error, "Error Processing Reader Status Change", ex)

        End Try
    End Sub

    Private Sub OnClearClicked(sender As Object, e As EventArgs)

        txtTagEPC.Text = ""
        lblEPC.Text = Nothing
        Me._currentTag = Nothing

        txtTagPC.Text = Nothing

        btnLockTag.Visible = False

        ' While auto-read is on, this only turns the timer off and resets the buttons.
        If tmrAutoRead.Enabled Then

            btnStart.Enabled = True
            btnStart.Text = "START READER"

            tmrAutoRead.Enabled = False
            btnRead.Enabled = True
            btnWrite.Enabled = False

            Return

        End If

        btnStart.Enabled = True
        btnStart.Text = "STOP READER"

        ' Without a reader control, the display is cleared but nothing starts and the timer stays
        ' off.
        If m5e Is Nothing Then Return

        btnReconnect.Visible = False

        m5e.Start()

        tmrAutoRead.Enabled = True
        btnLockTag.Enabled = False
        btnWrite.Enabled = False

    End Sub

    Private Sub OnFilterUpdated(sender As Object, e As EventArgs)

        If m5e Is Nothing Then Return

        ' This uses the filter from the last single-tag Epc96 read. It is Nothing until such a
        ' read.
        m5e.SetReaderPower(1, _currentFilter)

    End Sub

    Private Sub OnWriteDataResponse(sender As M5eControl, writeSucceeded As Boolean, memory As EPCMemory, resultMessage As String)

        If InvokeRequired Then
            BeginInvoke(New M5eControl.WriteDataResponseDelegate(AddressOf OnWriteDataResponse), sender, writeSucceeded, memory, resultMessage)
            Return
        End If

        If _featureEnabled Then

            btnLockTag.Visible = False

        End If

        If writeSucceeded Then

            ' The observation takes the tag current when the response arrives, so a Clear before
            ' then leaves RFIDTID as Nothing.
            Dim n As New TagObservation With {
                .Antenna = 1,
                .ObservationDate = DateTime.Now(),
                .ObsType = TagObservation.ObservationType.OWL,
                .RFIDTID = _currentTag
            }
            ' The remaining observation fields come from the filter bytes.
            ActuatorData.ActuatorBytesToObservation(_currentFilter, n)

            Dim res As DBResponse = TagObservation.Upload(n)

            txtLock.Text = "Lock Successful"

        Else

            txtLock.Text = resultMessage

        End If

    End Sub

    Private Sub OnUnusedEventOne(sender As Object, e As EventArgs)

    End Sub

#End Region

    Private Sub OnUnusedEventTwo(sender As Object, e As EventArgs)

    End Sub

    Private Sub UpdateTagIdDisplay(sender As Object, e As EventArgs)

        m5e.ReadPower = CInt(nudReadPower.Value)

    End Sub

    Private Sub UpdateButtonState(control As Control, value As Boolean)

        ' AndAlso short-circuits, so validateForm is not called while the feature is disabled.
        btnLockTag.Visible = If(_featureEnabled AndAlso _formValidator.validateForm() AndAlso _tagManager IsNot Nothing, True, False)

    End Sub

    Private Sub OnPasteClicked(sender As Object, e As EventArgs)

        ' Clipboard.SetText throws on an empty string, so empty text clears the clipboard instead.
        If String.IsNullOrEmpty(txtTagEPC.Text) Then

            Clipboard.Clear()

        Else

            Clipboard.SetText(txtTagEPC.Text, TextDataFormat.Text)

        End If

    End Sub
End Class
