Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.FTDI
Imports RenleTro.Banjo
Imports RenleTro

Partial Public Class frmBanjoWrite
    Inherits Form

    Public Enum PrintingLevel
        Idle
        Printing
        Paused
        EncodingFailed
        PrinterFailed
        PrintComplete
        Unknown
    End Enum

#Region "Common Dialog"

    ''' <summary>
    ''' This only hides the panel. _printingLevel keeps its value.
    ''' </summary>
    Private Sub ResetPrintState()
        pnlText.Visible = False
    End Sub

    Protected Sub LoadPanel()
        lblIcon.ImageIndex = _
            GetIconCode(_messageIcon)

        lblMessage.Text = _
            _messageText
        lblMessage.TextAlign = _
            GetTextAlignment(_messageOptions)
        CreateButtons(_messageButtons, _messageDefaultButton)
    End Sub


    Private Sub OnButtonClick(sender As Object, e As System.EventArgs)
        Dim result As DialogResult = CType(sender, Button).DialogResult
        ' Idle, Printing, PrintComplete and Unknown do nothing here. The panel stays visible for
        ' those levels.
        Select Case _printingLevel
            Case PrintingLevel.PrinterFailed
                ResetPrintState()
                SetControlsEnabled(True)
            Case PrintingLevel.Paused
                If result = Windows.Forms.DialogResult.OK Then
                    SetControlsEnabled(True)
                    ResetPrintState()
                ElseIf result = Windows.Forms.DialogResult.Cancel Then
                    ' The level changes to PrinterFailed before SendTagToPrinter runs. A later
                    ' click on the panel then takes the PrinterFailed branch.
                    _printingLevel = PrintingLevel.PrinterFailed
                    btnPrint.Enabled = True
                    panelReady.Enabled = True
                    SendTagToPrinter()
                    ResetPrintState()
                End If
            Case PrintingLevel.EncodingFailed
                If result = Windows.Forms.DialogResult.OK Then
                    SetControlsEnabled(True)
                    ResetPrintState()
                ElseIf result = Windows.Forms.DialogResult.Cancel Then
                    _printingLevel = PrintingLevel.PrinterFailed
                    btnPrint.Enabled = True
                    panelReady.Enabled = True
                    SendTagToPrinter()
                    ResetPrintState()
                End If

        End Select
        ' A button with a DialogResult sets the form's DialogResult when clicked. Resetting it to
        ' None keeps a modal form open.
        Me.DialogResult = Windows.Forms.DialogResult.None

    End Sub


    Private Sub CreateButtons(buttonSet As _
    MessageBoxButtons, defaultChoice As MessageBoxDefaultButton)
        ' Setup Buttons

        Dim buttons As Button() = {btnOK, BtnCancel, btnbtnRestart}

        For Each button As Button In buttons
            button.Visible = False
        Next

        Dim tags As List(Of DialogResult) = GetResultsForButtons(_messageButtons)
        Dim act_index As Integer = _
            GetDefaultButtonIndex(CInt(_messageDefaultButton))

        Dim index_offset As Integer = _
        buttons.Length - tags.Count
        For i As Integer = 0 To tags.Count - 1
            ' Buttons are filled right-aligned: with 3 buttons and OKCancel, the offset is 1, so
            ' OK goes on BtnCancel, Cancel goes on btnbtnRestart, and btnOK stays hidden. Every
            ' button set yields at most 3 results, so the offset is never negative.
            Dim button As Button = buttons(index_offset + i)

            button.Text = GetResultName(tags(i))
            button.DialogResult = tags(i)
            button.Visible = True

            ' act_index counts within the results, not the button slots. Button3 with a one-result
            ' set never matches, so no button takes focus.
            If i = act_index Then button.Focus()
        Next

    End Sub

    ''' <summary>
    ''' The result is an ImageIndex into the label's image list. Enum aliases such as Hand, Stop,
    ''' Asterisk and Exclamation share values with the listed members and map the same way. Unlisted
    ''' values share index 0 with None.
    ''' </summary>
    Private Shared Function GetIconCode(icon As MessageBoxIcon) As Int32
        Select Case icon
            Case MessageBoxIcon.None
                Return 0
            Case MessageBoxIcon.Information
                Return &H3
            Case MessageBoxIcon.Error
                Return &H4
            Case MessageBoxIcon.Question
                Return &H5
            Case MessageBoxIcon.Warning
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    Private Shared Function GetResultsForButtons(buttonSet As _
    MessageBoxButtons) As List(Of DialogResult)
        Dim t As New List(Of DialogResult)
        Select Case buttonSet
            Case MessageBoxButtons.AbortRetryIgnore
                t.Add(DialogResult.Abort) : t.Add(DialogResult.Retry)
                t.Add(DialogResult.Ignore)
            Case MessageBoxButtons.OK
                t.Add(DialogResult.OK)
            Case MessageBoxButtons.OKCancel
                t.Add(DialogResult.OK) : t.Add(DialogResult.Cancel)
            Case MessageBoxButtons.RetryCancel
                t.Add(DialogResult.Retry) : t.Add(DialogResult.Cancel)
            Case MessageBoxButtons.YesNo
                t.Add(DialogResult.Yes) : t.Add(DialogResult.No)
            Case MessageBoxButtons.YesNoCancel
                t.Add(DialogResult.Yes) : t.Add(DialogResult.No)
                t.Add(DialogResult.Cancel)
            Case Else
                ' Unknown button sets fall back to a single OK.
                t.Add(DialogResult.OK)
        End Select
        Return t
    End Function

    Private Shared Function GetDefaultButtonIndex(defaultChoice As _
    Integer) As Integer
        Select Case defaultChoice
            Case MessageBoxDefaultButton.Button1
                Return 0
            Case MessageBoxDefaultButton.Button2
                Return 1
            Case MessageBoxDefaultButton.Button3
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    Private Shared Function GetResultName(result As _
    DialogResult) As String
        Select Case result
            Case DialogResult.Abort
                Return "Abort"
            Case DialogResult.Cancel
                Return "Cancel"
            Case DialogResult.Ignore
                Return "Ignore"
            Case DialogResult.No
                Return "No"
            Case DialogResult.None
                Return "None"
            Case DialogResult.OK
                Return "OK"
            Case DialogResult.Retry
                Return "Retry"
            Case DialogResult.Yes
                Return "Yes"
            Case Else
                Return "None"
        End Select
    End Function

#End Region

    Private Shared Function GetTextAlignment(options _
    As MessageBoxOptions) As System.Drawing.ContentAlignment
        ' Only the RightAlign flag is tested. All other options are ignored.
        If ((options And _
            MessageBoxOptions.RightAlign) <> 0) Then
            Return System.Drawing.ContentAlignment.MiddleRight
        Else : Return System.Drawing.ContentAlignment.MiddleLeft
        End If
    End Function

    Private Sub OnTagObserved(sender As Object, e As System.EventArgs)
        ' _currentTag must be set before this runs. Tags whose EPC data is not ACTUATOR128 record
        ' nothing and leave the button enabled.
        Dim EP As ACTUATOR128 = TryCast(_currentTag.EPCData, ACTUATOR128)
        If EP IsNot Nothing Then
            Dim tagObs As TagObservation = New TagObservation
            tagObs.Antenna = AppConst.INDS_ANTENNA
            With tagObs
                .ObservationDate = Date.Now
                .ObsType = TagObservation.ObservationType.ReadAtLoadPrinter
                .StationName = AppConst.LOAD_PRINTER
                .writeActuator(EP)
            End With
            _DB.DB.TagObservations.Add(tagObs)
            ' Disabling the button stops the same tag from being recorded again through it.
            btnLoadPrinterLabel.Enabled = False
        End If
    End Sub


End Class
