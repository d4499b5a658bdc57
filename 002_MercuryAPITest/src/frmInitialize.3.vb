#Region "Imports"

Imports RenleTro
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.EPCglobal.TDS

#End Region

Partial Public Class frmInitialize
    Inherits System.Windows.Forms.Form

#Region "Form Delegates"
#Region "Inventory Data Delegates"
    Private Sub OnTagsRead(ByVal M5eCtrl As M5eControl, _
                           ByVal rfidTags As List(Of RenleTro.RFID.ThingMagic.C1G2.RFIDTag))
        Try
            'Must cross thread boundary when calling from M5eControl 
            If Me.InvokeRequired Then
                ' BeginInvoke returns at once, so the reader thread does not wait for the list to
                ' redraw.
                Me.BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf OnTagsRead), New Object() {M5eCtrl, rfidTags})
                Exit Sub
            End If

            With Me.lstTagsRead
                ' The list is rebuilt from each batch, so only the latest read is shown.
                .Items.Clear()
                Dim i As Integer = 1

                Me.lblTagsRead.Text = "Tags Read: " & rfidTags.Count.ToString()

                For Each tag In rfidTags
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
            Logging(Logger.LogLevel.ERR, "cannot refresh Settings Chkstat", ex.Message)
        End Try
    End Sub

#End Region

#Region "State Callback"
    Private Sub OnStatusChanged(ByVal M5eCtrl As M5eControl, _
                                ByVal state As M5eControl.CtrlState)
        Try
            If Me.InvokeRequired Then
                ' Invoke, unlike BeginInvoke, keeps the calling thread waiting until the labels
                ' and buttons reflect the new state.
                Me.Invoke(New M5eControl.StatusChangeDelegate(AddressOf OnStatusChanged), M5eCtrl, state)
                Exit Sub
            End If

            Select Case state
                Case M5eControl.CtrlState.Idle
                    Me.lblStatus.Text = RM.GetString("device_status_ready")
                    Me.cmdClose.Enabled = True
                    Me.cmdResetControl.Enabled = True
                    ' Each return to Idle resets auto read to the configured default.
                    Me.chkAutoRead.Checked = DevCfg.cfgMercuryAPI.AutoReadByDefault
                Case M5eControl.CtrlState.Faulted
                    Me.lblStatus.Text = RM.GetString("device_status_faulted")
                Case M5eControl.CtrlState.Stopped
                    Me.lblStatus.Text = RM.GetString("device_status_stopped")
                    Call SetConnectedState(False)
                Case M5eControl.CtrlState.ReadingTag
                    Me.lblStatus.Text = RM.GetString("device_status_read")
                Case M5eControl.CtrlState.WritingTag
                    Me.lblStatus.Text = RM.GetString("device_status_write")
                Case M5eControl.CtrlState.Gen2AutoInventory
                    Me.lblStatus.Text = RM.GetString("device_status_auto_inventory")
                    ' Only the Idle state turns these buttons back on, so they stay off until the
                    ' control returns to Idle.
                    Me.cmdClose.Enabled = False
                    Me.cmdResetControl.Enabled = False
                Case M5eControl.CtrlState.Gen2WriteEPC
                    Me.lblStatus.Text = RM.GetString("device_status_write_epc")
            End Select
        Catch ex As Exception
            Logging(Logger.LogLevel.ERR, "cannot refresh Settings Chkstat", ex.Message)
        End Try
    End Sub
#End Region

#Region "Read / Write Enable Callbacks"

    Private Sub OnReadEnabledCheck(ByVal sender As Object, ByVal e As EventArgs)
        ' This toggles reading: a running read is stopped, otherwise a read task is started.
        If Me.M5eCtrl.IsReading Then
            Me.M5eCtrl.StopReading(0)
            Exit Sub
        End If
        Dim started As Boolean = Me.M5eCtrl.StartTask(M5eControl.CtrlState.ReadingTag)
    End Sub

    Private Sub OnWriteEnabledCheck(ByVal sender As Object, ByVal e As EventArgs)
        If Me.M5eCtrl.IsWriting Then
            Me.M5eCtrl.StopWriting(0)
            Exit Sub
        End If
        Dim started As Boolean = Me.M5eCtrl.StartTask(M5eControl.CtrlState.WritingTag)
    End Sub

#End Region

#Region "Write Data Callback"

    ''' <summary>
    ''' The value is space-stripped and left-padded with zeros to hBoxCount*4 characters (8, or 16
    ''' when chkHexBox is checked), then placed after the command words. For example, "AB CD"
    ''' becomes "0000ABCD", and command "3000" gives "30000000ABCD". Longer input is not cut.
    ''' </summary>
    Private Sub OnWriteEpcClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim hBoxCount As Integer = 2
        Dim CALVENEX_Command_String As String
        CALVENEX_Command_String = Replace(Me.txtEPCwords.Text, " ", "")
        If chkHexBox.Checked Then
            hBoxCount = 4
        End If
        _epcText = Replace(Me.txtEPCpwd.Text, " ", "").PadLeft(hBoxCount * 4, "0"c)
        _epcText = CALVENEX_Command_String & _epcText
        Dim epcData As EPCMemory = New EPCMemory(_epcText)
        If Me.M5eCtrl IsNot Nothing Then
            Me.M5eCtrl.WriteData(1, epcData)
        End If
    End Sub

    Private Sub OnWriteDataResponse(ByVal M5eCtrl As M5eControl, ByVal success As Boolean, _
                                    ByVal WrittenValue As EPCMemory, ByVal note As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New M5eControl.WriteDataResponseDelegate(AddressOf OnWriteDataResponse), New Object() {M5eCtrl, success, WrittenValue, note})
            Return
        End If
        ' The write button is re-enabled only when the feature flag is set.
        If _hasFeature Then
            Me.cmdWriteData.Enabled = True
        End If
        If success Then
            Me.txtEPCpwd.ForeColor = Color.Green
            Me.txtEPCpwd.BackColor = Color.White
            Me.lblTagsRead.Text = RM.GetString("success_write")
            ' On a successful write with auto-save on, the value is stepped down and saved right
            ' away.
            If Me.chkAutoSave.Checked Then
                OnSaveEpcClick(Me, Nothing)
                Return
            End If
        Else
            Me.txtEPCpwd.ForeColor = Color.Red
            Me.txtEPCpwd.BackColor = Color.White
            Me.lblTagsRead.Text = RM.GetString("error_write")
        End If
    End Sub

    Private Sub OnSaveEpcClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim uriline As String = Replace(Me.txtEPCpwd.Text, " ", "")
        ' An empty value falls back to the resource default before stepping down.
        If Len(uriline) = 0 Then
            uriline = RM.GetString("webapi_default_uri")
        End If
        ' The text box and LastEPC get the stepped-down value, not the one just written.
        Me.txtEPCpwd.Text = DecrementString(uriline, 1)
        My.Settings.LastEPC = Me.txtEPCpwd.Text
    End Sub

#End Region

#Region "AUTO TAG READ CALLBACKS"

    Private Sub OnAutoReadToggled(ByVal sender As Object, ByVal e As EventArgs)
        ' This handler always leaves auto read checked. Only the stop handler clears it.
        Me.chkAutoRead.Checked = True
    End Sub

    Private Sub OnStopClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.chkAutoRead.Checked = False
        Me.lblTagsRead.Text = Nothing
        Me.lblTagsRead.BackColor = SystemColors.Control
    End Sub

    Private Sub OnStateCheckChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Every write response sets the back colour to White, so after any write this turns manual
        ' data on.
        If Me.txtEPCpwd.BackColor = Color.White Then
            Me.chkManualData.Checked = True
        End If
    End Sub
#End Region


#End Region

End Class
