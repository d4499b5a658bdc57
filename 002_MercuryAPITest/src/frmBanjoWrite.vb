' Runs a label print-and-encode job and a tag reader from one form. OnLoad sets up the validator,
' the printer control and a polling timer that finds and starts the reader, and it seeds
' _tagManager from the database. A print run starts in btnPrintStart_Click. SendTagToPrinter takes
' the next tag from _tagManager into _currentFilter and sends its label; each printer LabelPrinted
' callback comes back to the UI thread in PrintTagRecord, which counts the tag, logs it and either
' sends the next tag or stops and shows the status panel. Reader events are also moved to the UI
' thread with BeginInvoke. A single-tag read can rebuild _currentFilter for the upgrade write, so
' the print path and the write path share that field, along with _printingLevel and
' _featureEnabled.
Imports System.ComponentModel
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Banjo
Imports RenleTro.FTDI
Imports RenleTro.RFID
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.ThingMagic.C1G2
Imports App.Holders

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBanjoWrite
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose runs even if disposing the component
        ' container throws.
        Try
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Public Const GEMINI_UHF_PID As UInt32 = &H403A629UI
    Public Const M6e_DevKit_PID As UInt32 = &H403A62AUI
    ''' <summary>
    ''' Created when the field is initialised, so the Handles clauses below are wired as soon as the
    ''' form exists. These clauses route the reader's connection, information, tag-read, status and
    ''' write events into this form.
    ''' </summary>
    Friend WithEvents mRdrMgr As M5eControl = New M5eControl

    ''' <summary>
    ''' Holds the last tag from a read that returned exactly one tag. btnStart_Click clears it, and
    ''' btnInsertInitRecord_Click and OnWriteDataResponse read it.
    ''' </summary>
    Dim _currentTag As RFIDTag = Nothing

    ''' <summary>
    ''' Starts from a nonzero test on a resource value. Once a reader connects, or its power is set,
    ''' it becomes True and is never set back here. It gates the upgrade write button and the print
    ''' start button.
    ''' </summary>
    Dim _featureEnabled As Boolean = ResourceReader.ReadInt32(3592) <> 0
    Dim _actuator As ACTUATOR128 = Nothing
    ''' <summary>
    ''' Added to the requested quantity in btnPrintStart_Click before the run is allowed to start.
    ''' </summary>
    Dim _configuredLimit As UShort = CUShort(ResourceReader.ReadInt32(3596))
    ''' <summary>
    ''' Stays Nothing when the initial database lookup fails with any error other than NO_DATA. Both
    ''' places that enable or show btnPrintStart check it for Nothing.
    ''' </summary>
    Private _tagManager As TagManager
    ''' <summary>
    ''' A new run is created on each start; PrintTagRecord adds to its PrintedQty and asks IsDone
    ''' after each successful label.
    ''' </summary>
    Private _printRun As Banjo_PrintRun
    ''' <summary>
    ''' Drives the print state machine shared by PrintTagRecord, btnPrintPause_Click, OnButtonClick
    ''' and SetControlsEnabled. Most code assigns and compares it through resource integers that
    ''' convert implicitly to the enum.
    ''' </summary>
    Dim _printingLevel As PrintingLevel = CType(ResourceReader.ReadInt32(3600), PrintingLevel)
    ''' <summary>
    ''' Holds the tag most recently sent to the printer or built from a scan. PrintTagRecord and
    ''' OnWriteDataResponse log whatever it holds when their callback arrives.
    ''' </summary>
    Dim _currentFilter As ACTUATOR128 = Nothing
    Dim _printerControl As ZebraPrinterControl
    Dim _formValidator As FormValidator

    Const StateUnknown As Integer = -1

    Const StateIdle As Integer = 0
    Const StateRunning As Integer = 1
    Const StatePaused As Integer = 2
    Const StateDone As Integer = 3

    Dim _dialogResult As DialogResult


    ''' <summary>
    ''' Members take the implicit values 0 through 6 in the order declared, which are the integers
    ''' the resource-driven assignments convert into.
    ''' </summary>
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
    ''' Hides the status panel that ShowMessage shows.
    ''' </summary>
    Private Sub ResetPrintState()
        pnlPrintStatus.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the _message fields, so ShowMessage must store them before calling this.
    ''' </summary>
    Friend Sub LoadPanel()
        ' GetIconCode turns the icon kind into an index into the label's image list.
        lblIcon.ImageIndex = _
            GetIconCode(_messageIcon)

        lblPrintStatus.Text = _
            _messageText
        lblPrintStatus.TextAlign = _
            GetTextAlignment(_messageOptions)
        CreateButtons(_messageButtons, _messageDefaultButton)
    End Sub


    ''' <summary>
    ''' Shared handler for the three status-panel buttons. The button's DialogResult, which
    ''' CreateButtons assigns, is the choice. With PrinterFailed, the panel is hidden and the form
    ''' is reset with its inputs cleared. With Paused or EncodingFailed, OK resets the form the same
    ''' way. Levels not listed leave the panel as it is.
    ''' </summary>
    Private Sub OnButtonClick(sender As Object, e As System.EventArgs) Handles btnPrintStatusOK.Click, btnPrintStatusCancel.Click, btnPrintStatusResume.Click
        Dim result As DialogResult = CType(sender, Button).DialogResult
        Select Case _printingLevel
            Case PrintingLevel.PrinterFailed
                ResetPrintState()
                SetControlsEnabled(True)
            Case PrintingLevel.Paused
                If result = Windows.Forms.DialogResult.OK Then
                    SetControlsEnabled(True)
                    ResetPrintState()
                ElseIf result = Windows.Forms.DialogResult.Cancel Then
                    _printingLevel = PrintingLevel.PrinterFailed
                    btnPrintPause.Enabled = True
                    btnPrintCancel.Enabled = True
                    SendTagToPrinter()
                    ResetPrintState()
                End If
            Case PrintingLevel.EncodingFailed
                If result = Windows.Forms.DialogResult.OK Then
                    SetControlsEnabled(True)
                    ResetPrintState()
                ElseIf result = Windows.Forms.DialogResult.Cancel Then
                    _printingLevel = PrintingLevel.PrinterFailed
                    btnPrintPause.Enabled = True
                    btnPrintCancel.Enabled = True
                    SendTagToPrinter()
                    ResetPrintState()
                End If

        End Select
        ' A button with a DialogResult also sets the form's DialogResult, which would close the
        ' form if it were shown modally. Setting it back to None keeps the form open.
        Me.DialogResult = Windows.Forms.DialogResult.None

    End Sub


    ''' <summary>
    ''' Hides all three buttons and then fills the rightmost slots with the needed results, left to
    ''' right. For OKCancel the results are [OK, Cancel], the offset is 3 − 2 = 1, so
    ''' btnPrintStatusCancel shows "OK" and btnPrintStatusResume shows "Cancel". It reads the
    ''' _message fields rather than its parameters; LoadPanel passes the same values.
    ''' </summary>
    Private Sub CreateButtons(buttonSet As _
    MessageBoxButtons, defaultChoice As MessageBoxDefaultButton)
        ' Setup Buttons

        Dim buttons As Button() = {btnPrintStatusOK, btnPrintStatusCancel, btnPrintStatusResume}

        For Each button As Button In buttons
            button.Visible = False
        Next

        Dim tags As List(Of DialogResult) = GetResultsForButtons(_messageButtons)
        Dim act_index As Integer = _
            GetDefaultButtonIndex(CInt(_messageDefaultButton))

        ' GetResultsForButtons returns at most three results, so the offset is never negative.
        Dim index_offset As Integer = _
        buttons.Length - tags.Count
        For i As Integer = 0 To tags.Count - 1
            Dim button As Button = buttons(index_offset + i)

            button.Text = GetResultName(tags(i))
            button.DialogResult = tags(i)
            button.Visible = True

            ' act_index counts within the shown buttons. For example, Button3 with a single OK
            ' gives index 2, which no loop pass reaches, so nothing gets focus.
            If i = act_index Then button.Focus()
        Next

    End Sub

    ''' <summary>
    ''' MessageBoxIcon aliases share values with the listed members (Hand and Stop equal Error,
    ''' Asterisk equals Information, Exclamation equals Warning), so they fall into those cases.
    ''' Anything else gets the same index as None.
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

    ''' <summary>
    ''' The order of the list is the left-to-right order CreateButtons lays out. An unrecognised
    ''' value falls back to a single OK.
    ''' </summary>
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
                t.Add(DialogResult.OK)
        End Select
        Return t
    End Function

    ''' <summary>
    ''' MessageBoxDefaultButton values are 0, 256 and 512, not 0 to 2. This maps them to a position
    ''' among the shown buttons and falls back to the first.
    ''' </summary>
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

    ''' <summary>
    ''' Captions are the enum names. Any value not listed shows "None".
    ''' </summary>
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

    ''' <summary>
    ''' Only the RightAlign flag is tested; other option flags combined with it are ignored.
    ''' </summary>
    Private Shared Function GetTextAlignment(options _
    As MessageBoxOptions) As System.Drawing.ContentAlignment
        If ((options And _
            MessageBoxOptions.RightAlign) <> 0) Then
            Return System.Drawing.ContentAlignment.MiddleRight
        Else : Return System.Drawing.ContentAlignment.MiddleLeft
        End If
    End Function

    ''' <summary>
    ''' Logs an Initialize observation for the scanned tag only when its EPC parses as ACTUATOR128;
    ''' other encodings, or a left-Nothing result, make TryCast give Nothing and nothing is logged.
    ''' The button is disabled afterwards so the same record is not inserted twice from one scan.
    ''' </summary>
    Private Sub btnInsertInitRecord_Click(sender As Object, e As System.EventArgs) Handles btnInsertInitRecord.Click
        Dim encoding As EPCEncoding = Nothing
        TryParse(_currentTag.EPCString, encoding)
        Dim actuator As ACTUATOR128 = TryCast(encoding, ACTUATOR128)
        If actuator IsNot Nothing Then
            Dim tagObs As TagObservation = New TagObservation
            tagObs.Antenna = AppConst.INDS_ANTENNA
            With tagObs
                .ObservationDate = Date.Now
                .ObsType = TagObservation.ObservationType.Initialize
                .StationName = AppConst.LOAD_PRINTER
                .writeActuator(actuator)
            End With
            Banjo_DBManager.LogTagObservation(tagObs)
            btnInsertInitRecord.Enabled = False
        End If
    End Sub

#Region "Variable Declarations"


    ''' <summary>
    ''' Filled by ShowMessage and read by LoadPanel and CreateButtons.
    ''' </summary>
    Private _messageText As String, _messageButtons As MessageBoxButtons, _messageIcon As MessageBoxIcon,
        _messageDefaultButton As MessageBoxDefaultButton, _messageOptions As MessageBoxOptions

#End Region

    ''' <summary>
    ''' Clipboard.SetText throws on empty text, so an empty label clears the clipboard instead.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If String.IsNullOrEmpty(lblTagUniqueID.Text) Then
            Clipboard.Clear()
        Else
            Clipboard.SetText(lblTagUniqueID.Text, ResourceReader.ReadInt32(3104))
        End If


    End Sub
    ''' <summary>
    ''' Same pattern as Button3_Click, for the printed tag id.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        If String.IsNullOrEmpty(lblPrintTagId.Text) Then
            Clipboard.Clear()
        Else
            Clipboard.SetText(lblPrintTagId.Text, ResourceReader.ReadInt32(3108))
        End If

    End Sub

#Region "Print methods"

    ''' <summary>
    ''' Handles one printer result on the UI thread. When the scan condition holds, it looks up the
    ''' log record and compares its RFIDStatus. On a match it counts the label, records an
    ''' observation for _currentFilter and updates progress, then either finishes the run or sends
    ''' the next tag. On a mismatch, or when the condition fails, it moves _printingLevel to a
    ''' failure level, turns the notification red and shows the status panel.
    ''' </summary>
    Private Sub PrintTagRecord(tagScanned As Boolean,
                                    tagId As String)

        ' And does not short-circuit, so both sides are evaluated. The emptiness of tagId becomes
        ' 1 or 0 and is compared with a resource value.
        If tagScanned And (If(String.IsNullOrEmpty(tagId), 1, 0) = ResourceReader.ReadInt32(3112)) Then

            Dim loglrec = PrintLogLookup.Invoke(tagId)
            ' A missing log record is logged with the tag id and replaced by an empty
            ' record before the status line is logged.
            If loglrec Is Nothing Then
                ' The argument array size and the slot for tagId both come from resources.
                Dim logArgs As Object() = New Object(ResourceReader.ReadInt32(3120) - 1) {}
                logArgs(ResourceReader.ReadInt32(3124)) = tagId
                Logger.Log(ResourceReader.ReadInt32(3116), StringTable.ReadString(8982), logArgs)
                loglrec = New RfidLogRecord()
            End If
            Dim statusArgs As Object() = New Object(ResourceReader.ReadInt32(3132) - 1) {}
            statusArgs(ResourceReader.ReadInt32(3136)) = loglrec.ToString()
            Logger.Log(ResourceReader.ReadInt32(3128), StringTable.ReadString(9045), statusArgs)
            ' loglrec was replaced above when Nothing, so reading RFIDStatus on the right of the
            ' non-short-circuit And never meets Nothing. String.Compare returns 0 for equal
            ' strings under the given comparison.
            If loglrec IsNot Nothing And String.Compare(loglrec.RFIDStatus, StringTable.ReadString(9090), CType(ResourceReader.ReadInt32(3140), StringComparison)) = ResourceReader.ReadInt32(3144) Then
                'This was a successfull encode

                'bubble a printcounter
                _printRun.PrintedQty += ResourceReader.ReadInt32(3148)

                'record fact of encode
                Dim tob = New TagObservation()
                tob.Antenna = ResourceReader.ReadInt32(3152)

                With tob

                    .ObservationDate = Date.Now
                    .ObsType = ResourceReader.ReadInt32(3156)

                End With

                'write an Observation
                tob.writeActuator(_currentFilter)

                'and save
                Banjo_DBManager.LogTagObservation(tob)

                'update UI
                SetProgress(_printRun.PrintedQty)

                ' Set here for every success and set again in the done branch.
                pnlPrintStatusNotification.BackColor = Color.LightGreen

                'close out?
                If _printRun.IsDone() Then

                    ' Under implicit conversion, these resource integers become the enum level and
                    ' the Boolean Enabled values, where any nonzero value means True.
                    _printingLevel = ResourceReader.ReadInt32(3160)

                    pnlPrintStatusNotification.BackColor = Color.LightGreen

                    btnPrintPause.Enabled = ResourceReader.ReadInt32(3164)
                    btnPrintCancel.Enabled = ResourceReader.ReadInt32(3168)

                    'show some message!
                    ShowMessage(StringTable.ReadString(9107), ResourceReader.ReadInt32(3172), ResourceReader.ReadInt32(3176),
                    ResourceReader.ReadInt32(3180), ResourceReader.ReadInt32(3184))

                Else 'print some more
                    ' The progress text is built from PrintedQty against PrintQuantity. The next
                    ' tag goes out only when _printingLevel matches; otherwise
                    ' btnPrintPause_Click sends it later.
                    lblPrintingLabels.Text = String.Format(StringTable.ReadString(9144), _printRun.PrintedQty + ResourceReader.ReadInt32(3188), _printRun.PrintQuantity)

                    'print again?
                    If _printingLevel = ResourceReader.ReadInt32(3192) Then
                        'print tag
                        SendTagToPrinter()
                    End If 'print again    
                End If 'close out
            Else 'Write failed
                ' A record whose status does not match leaves the counter and progress unchanged.
                _printingLevel = ResourceReader.ReadInt32(3196)
                pnlPrintStatusNotification.BackColor = Color.Red

                ShowMessage(StringTable.ReadString(9197), ResourceReader.ReadInt32(3200), ResourceReader.ReadInt32(3204),
                ResourceReader.ReadInt32(3208), ResourceReader.ReadInt32(3212))
            End If 'write successfull

        Else


            ' Reached when the printer result fails the scan condition. The pause and cancel
            ' buttons are set from resources before the panel is shown.
            _printingLevel = ResourceReader.ReadInt32(3216)
            pnlPrintStatusNotification.BackColor = Color.Red
            btnPrintPause.Enabled = ResourceReader.ReadInt32(3220)
            btnPrintCancel.Enabled = ResourceReader.ReadInt32(3224)

            ShowMessage(StringTable.ReadString(9329), ResourceReader.ReadInt32(3228), ResourceReader.ReadInt32(3232),
            ResourceReader.ReadInt32(3236), ResourceReader.ReadInt32(3240))
            Exit Sub

        End If 'Scanned tagID 

    End Sub

    ''' <summary>
    ''' Integer.Parse throws on text that is not a whole number. The run only starts when the
    ''' configured limit plus the quantity stays within a resource maximum.
    ''' </summary>
    Private Sub btnPrintStart_Click(sender As Object, e As EventArgs) Handles btnPrintStart.Click

        'validate input against filelen, maxqty
        Dim quantity As Integer = Integer.Parse(txtPrintQty.Text)

        ' _configuredLimit is a UShort and widens to Integer here, so the sum does not wrap at the
        ' UShort range.
        If _configuredLimit + quantity > ResourceReader.ReadInt32(3244) Then
            MessageBox.Show(String.Format(StringTable.ReadString(9392), CUShort(ResourceReader.ReadInt32(3248))),
              StringTable.ReadString(9489), CType(ResourceReader.ReadInt32(3252), MessageBoxButtons), CType(ResourceReader.ReadInt32(3256), MessageBoxIcon))
            Exit Sub
        End If

        _printRun = New Banjo_PrintRun(quantity)

        ResetPrintState()

        'setup WriteTarget
        _tagManager.PartNumber = txtWritePartNumber.Text

        '  enable other components as user selects the entry type
        btnPrintStart.Enabled = ResourceReader.ReadInt32(3260)
        '  disable import methods
        btnPrintPause.Text = StringTable.ReadString(7596)
        btnPrintPause.Enabled = ResourceReader.ReadInt32(3264)
        '  allow keyboard input
        btnPrintCancel.Enabled = ResourceReader.ReadInt32(3268)

        grpUpgrade.Enabled = ResourceReader.ReadInt32(3272)

        'set UI to dtPrintRun view
        SetProgress(ResourceReader.ReadInt32(3276))

        ' The bar's maximum is set to the run size so that SetProgress clamps at it.
        ProgressBar1.Maximum = _printRun.PrintQuantity

        lblPrintingLabels.Text = String.Format(StringTable.ReadString(9540), _printRun.PrintQuantity)

        ' The level is set before the first send because PrintTagRecord checks it to decide
        ' whether to send the next tag. Later tags are sent from PrintTagRecord, not from here.
        _printingLevel = ResourceReader.ReadInt32(3280)

        SendTagToPrinter()


    End Sub

    ''' <summary>
    ''' Toggles on the print button. One state relabels the button; the other sends the next tag and
    ''' restores the caption set in btnPrintStart_Click.
    ''' </summary>
    Private Sub btnPrintPause_Click(sender As Object, e As EventArgs) Handles btnPrintPause.Click
        ' VB allows runtime expressions in Case clauses, so the two branches compare against
        ' resource values. One branch only changes the level and the caption. The other changes
        ' the level, sends the next tag and restores the caption.
        Select Case _printingLevel

            Case ResourceReader.ReadInt32(3284)
                _printingLevel = ResourceReader.ReadInt32(3296)
                btnPrintPause.Text = StringTable.ReadString(7498)

            Case ResourceReader.ReadInt32(3288)
                _printingLevel = ResourceReader.ReadInt32(3292)
                SendTagToPrinter()
                btnPrintPause.Text = StringTable.ReadString(7596)
        End Select
    End Sub

#End Region
    ''' <summary>
    ''' Delegates the reset to SetControlsEnabled with a resource-driven clear flag.
    ''' </summary>
    Private Sub btnPrintCancel_Click(sender As Object, e As EventArgs) Handles btnPrintCancel.Click


        SetControlsEnabled(ResourceReader.ReadInt32(3300))

    End Sub
    ''' <summary>
    ''' Resets _printingLevel and re-enables the input group. When clearForm is True the inputs are
    ''' emptied and btnPrintStart is left as it is. Otherwise btnPrintStart is recomputed from the
    ''' validator and _tagManager; And evaluates validateForm even when _tagManager is Nothing.
    ''' </summary>
    Private Sub SetControlsEnabled(clearForm As Boolean)

        _printingLevel = ResourceReader.ReadInt32(3304)

        'disable all components
        grpUpgrade.Enabled = ResourceReader.ReadInt32(3308)

        'clear form if required

        If clearForm Then
            ' Assigning Nothing to a TextBox's Text leaves it as an empty string.
            txtWritePartNumber.Text = Nothing
            txtPrintQty.Text = Nothing
        Else
            'disable some components
            btnPrintStart.Enabled = _formValidator.validateForm() And _tagManager IsNot Nothing
        End If

        txtWritePartNumber.Focus()


    End Sub


    ''' <summary>
    ''' Shows the printer connection in the status strip. When no printer control exists, the value
    ''' read from the resource stands in place of IsConnected.
    ''' </summary>
    Private Sub UpdateStatusLabel()

        Dim bConnected As Boolean = ResourceReader.ReadInt32(3312)
        If _printerControl IsNot Nothing Then
            bConnected = _printerControl.IsConnected
        End If

        Dim s As String

        s = String.Format(StringTable.ReadString(9589), If(bConnected, StringTable.ReadString(9631), StringTable.ReadString(9614)))

        tsslPrinterStatus.Text = s

        tsslPrinterStatus.BackColor = If(bConnected, Color.LightGreen, SystemColors.Control)
        tsslPrinterStatus.ForeColor = If(bConnected, SystemColors.ControlText, Color.Red)
    End Sub


    ''' <summary>
    ''' Advances _tagManager and keeps the result in _currentFilter, which is the tag PrintTagRecord
    ''' records when the printer reports back. The edited string s is used only for logging; the
    ''' label itself is built from _currentFilter.
    ''' </summary>
    Private Sub SendTagToPrinter()

        _currentFilter = _tagManager.GetNextTag()

        Dim s As String = _currentFilter.ToString()
        s = ReplaceText(s, StringTable.ReadString(9646), StringTable.ReadString(9657))
        s = ReplaceText(s, StringTable.ReadString(9668), "")

        Dim sPrinterBarcodeString As String = BanjoRFIDActuatorLabel.BuildLabelFormat(_currentFilter)

        Dim sLine As String = StringTable.ReadString(9671) & s

        Logger.Log(ResourceReader.ReadInt32(3316), sLine, New Object(ResourceReader.ReadInt32(3320) - 1) {})

        Dim sLine2 As String = StringTable.ReadString(9698) & sPrinterBarcodeString
        Logger.Log(ResourceReader.ReadInt32(3324), sLine2, New Object(ResourceReader.ReadInt32(3328) - 1) {})

        ' The print result arrives later through the LabelPrinted event, not as a return value.
        _printerControl.SendLabelFormat(sPrinterBarcodeString)

    End Sub

    ''' <summary>
    ''' Shows Value on the progress bar, held inside the bar's range.
    ''' </summary>
    Private Sub SetProgress(Value As Integer)
        ' ProgressBar.Value throws when set outside Minimum to Maximum, so the value is clamped
        ' first. With a range of 0 to 10, a value of 12 becomes 10 and −3 becomes 0.
        ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, Math.Max(ProgressBar1.Minimum, Value))
    End Sub

    ''' <summary>
    ''' Text with OldValue replaced by NewValue, or Text unchanged when OldValue is empty.
    ''' </summary>
    Private Shared Function ReplaceText(Text As String, OldValue As String, NewValue As String) As String
        ' String.Replace throws on an empty old value, hence the guard. For example, ("A-B", "-",
        ' "") gives "AB", and ("A-B", "", "x") gives "A-B".
        Return If(String.IsNullOrEmpty(OldValue), Text, Text.Replace(OldValue, NewValue))
    End Function

    ''' <summary>
    ''' Runs on the UI thread because its callers are already marshalled there. The _message fields
    ''' must be set before LoadPanel reads them, and BringToFront keeps the panel above the other
    ''' controls.
    ''' </summary>
    Private Sub ShowMessage(message As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions)
        'this is the error handler
        'set parameters stored in module level variables, word certain operations require a UI thread

        _messageText = message
        _messageButtons = buttons
        _messageIcon = icon
        _messageDefaultButton = defaultButton
        _messageOptions = options

        LoadPanel()
        pnlPrintStatus.BringToFront()
        pnlPrintStatus.Visible = ResourceReader.ReadInt32(3332)

    End Sub


#Region "Members"

#End Region


    Private Function FindDeviceSerial() As String

        Dim sFTDI As String = Nothing

        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR
        Dim dwNumDevs As UInteger

        If FTDIUSBPort.GetNumberAttachedDevices(dwNumDevs, ftStatus) = True Then
            rtxtFTDIInfo.AppendText("Found " & dwNumDevs.ToString)
            rtxtFTDIInfo.AppendText(" FTDI devices" & vbNewLine)

          Else
            rtxtFTDIInfo.AppendText("Failed to create list: " & ftStatus.ToString & vbNewLine)
            Return Nothing
        End If

        If dwNumDevs = 0 Then
            rtxtFTDIInfo.AppendText("Failed to create list: " & ftStatus.ToString & vbNewLine)
        Else
            Dim devices As List(Of FTDI.DeviceInfo) = Nothing

            ftStatus = FTDI.StatusCode.OTHER_ERROR

            If FTDIUSBPort.GetDeviceList(devices, ftStatus) AndAlso devices.Count > 0 Then

                For Each device In devices
                    If device.ID = &H1A0601 OrElse device.ID = &H1A0600 Then
                        sFTDI = device.SerialNumber
                    End If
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

        ' Base OnLoad runs first so Load handlers see the form before the rest of the setup.
        MyBase.OnLoad(e)

        'Silk screen code access logging.
        Logger.AddLogHandler(New DebugLogHandler(Logger.LogLevel.Verbose))

        'Setup the base directory for image, configs, etc.
        AppInfo.SetBaseDirectory()

		'Setup our form validator.
		_formValidator = New FormValidator

		'Hook us up to all the child controls.
		_formValidator.AddChildControls(Me, Nothing, "tbx", True)

		' Each validated child control recomputes the visibility of the print start button.
		AddHandler _formValidator.ControlValidated, AddressOf UpdateButtonState

        'Deal with the printer control.
        _printerControl = New ZebraPrinterControl(New ZebraConfig With {.IPAddress = My.Settings.PrinterAddress})

		' Both printer handlers are attached before Start so that no early event is lost. Both
		' marshal themselves onto the UI thread.
		AddHandler _printerControl.LabelPrinted, AddressOf OnLabelPrinted

		AddHandler _printerControl.ConnectionStatusChanged, AddressOf OnPrinterConnectionChanged

        _printerControl.Start()

        cmbFTDI.Text = Nothing
        m5eantennaPort1.Text = Nothing
        rtxtFTDIInfo.Text = Nothing

        ReaderStatus.Text = "Reader not connected"

        ' Polls once a second for a matching USB device until OnRefreshDevices finds one.
        tmrFindReader.Interval = 1000
        tmrFindReader.Enabled = True

        ' On NO_DATA, the tag manager starts from a fixed value. Any other error leaves
        ' _tagManager as Nothing, which keeps print start unavailable. On success, _actuator
        ' supplies the status text and the starting serial number.
        Dim response As DBResponse = Banjo_DBManager.GetLastInitializedTag(1, 1, _actuator)
        If (response.IsError) Then
            If response.ErrCode = ErrorCode.NO_DATA Then
                lblStatus.Text = "Could not get Banjo during Production"
                _tagManager = New TagManager(CType(3006, UShort))
                Return
            End If
            lblStatus.Text = "Error getting Banjo: " & response.ErrMsg
            _tagManager = Nothing
            Return
        End If

        lblStatus.Text = _actuator.ToString

        _tagManager = New TagManager(CType(_actuator.SerialNumber, UShort))

    End Sub

#End Region

    Private ReadOnly Property IsConnected As Boolean
        Get
            Return If(_printerControl Is Nothing, False, _printerControl.IsConnected)
        End Get
    End Property

    ''' <summary>
    ''' Called from the printer control's thread. BeginInvoke re-enters this method on the UI
    ''' thread, where the status label is updated.
    ''' </summary>
    Private Sub OnPrinterConnectionChanged(ByVal arg1 As ZebraPrinterControl, ByVal connected As Boolean)

        If InvokeRequired Then
            BeginInvoke(New ZebraPrinterControl.ConnectionStatusChangedDelegate(AddressOf OnPrinterConnectionChanged), arg1, connected)
        Else
            UpdateStatusLabel()
        End If
    End Sub

    ''' <summary>
    ''' bStatus and msg from the printer become PrintTagRecord's scan flag and tag id after being
    ''' moved to the UI thread.
    ''' </summary>
    Private Sub OnLabelPrinted(ByVal arg1 As ZebraPrinterControl, ByVal bStatus As Boolean, ByVal msg As String)

        If InvokeRequired Then
            BeginInvoke(New ZebraPrinterControl.LabelPrintedDelegate(AddressOf OnLabelPrinted), arg1, bStatus, msg)
        Else

            PrintTagRecord(bStatus, msg)
        End If

    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' Passes the reader and printer controls with a 4000 ms limit once the base closing logic
        ' has run.
        ThreadManager.JoinThreads(4000, mRdrMgr, _printerControl)
    End Sub


#Region "Sticker Printing"

	''' <summary>
	''' The timer is stopped while the list is scanned so that ticks do not overlap. It is restarted
	''' only when no matching device is found, so polling ends once a reader is found. A failed
	''' device-list call also leads to a retry.
	''' </summary>
	Private Sub OnRefreshDevices(sender As Object, e As EventArgs) Handles tmrFindReader.Tick

        tmrFindReader.Enabled = False

        Dim bFound As Boolean = False

        Dim devices As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.OTHER_ERROR

        If FTDIUSBPort.GetDeviceList(devices, ftStatus) Then
            For Each device In devices
                If (device.ID = &H1A0601 OrElse device.ID = &H1A0600) Then
                    SelectReaderBySerial(device.SerialNumber)
                    bFound = True
                End If
            Next
        End If

        If Not bFound Then
            tmrFindReader.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Connects the reader that belongs to the given serial number.
    ''' </summary>
    ''' <param name="sSerialNumber">The serial number.</param>
    Private Sub SelectReaderBySerial(ByVal sSerialNumber As String)

        ' When already connected, the power is set to 26 and read back. Only a matching read-back
        ' turns on the feature and the scan button. An unconnected reader instead gets the serial
        ' number and antenna, and is started. Its result comes back through
        ' ConnectionStatusChanged.
        If mRdrMgr.IsConnected Then
            mRdrMgr.TxPower = 26
            If mRdrMgr.TxPower = 26 Then
                _featureEnabled = True
                UpdateConnectionState(True)
                Return
            End If
            ReaderStatus.Text = "Could not set reader power"
            Return
        End If

        mRdrMgr.SerialNumber = sSerialNumber
        mRdrMgr.Antenna = Antennas.Port1
        mRdrMgr.Start()
    End Sub

    ''' <summary>
    ''' The scan button is enabled whether or not connected is True; only the status text depends on
    ''' it.
    ''' </summary>
    Private Sub UpdateConnectionState(ByVal connected As Boolean)

        If Not connected Then
            ReaderStatus.Text = "Reader not connected"
        End If

        btnScanForTag.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles the reader's connection changes. A connection turns _featureEnabled on, but a
    ''' disconnection does not turn it off. Exceptions are logged rather than raised into the
    ''' reader's thread.
    ''' </summary>
    Private Sub SetPrinterActive(ByVal active As Boolean) Handles mRdrMgr.ConnectionStatusChanged

        Try
            If InvokeRequired Then
                BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf SetPrinterActive), active)
            ElseIf active Then
                ReaderStatus.Text = "Reader connected"
                _featureEnabled = True
            Else
                ReaderStatus.Text = "Reader disconnected"
            End If

        Catch ex As Exception
            Logger.Log(LogLevel.Error, "Device Tester - SetPrinterActive - Exception: {0}", ex.Message)
        End Try
    End Sub

    Private Sub HandleReaderEvent(ByVal sender As M5eControl, ByVal code As UInteger) Handles mRdrMgr.ReaderChipIdChange

    End Sub


#End Region

#Region " Members "
#End Region

#Region " Event Processing "
    ''' <summary>
    ''' The reconnect button is shown only while the reader reports that it is connected.
    ''' </summary>
    Private Sub OnReaderInformationChanged(sender As M5eControl, info As ReaderInformation, message As String) Handles mRdrMgr.ReaderInformationChange
        Try

            If InvokeRequired Then
                BeginInvoke(New M5eControl.ReaderInformationChangeDelegate(AddressOf OnReaderInformationChanged), sender, info, message)
            Else
                Me.ReaderStatus.Text = info.CurrentReaderState.ToString
                Me.ReaderStatus.ForeColor = If(info.ReaderConnected, Color.Lime, Color.Red)
                Me.btnReconnect.Visible = info.ReaderConnected
            End If

        Catch ex As Exception

            Logger.Log(LogLevel.Error, "Error processing M5E Reader Information Change", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Acts only when exactly one tag is read; zero or several tags leave _currentTag unchanged,
    ''' though the scan button is re-enabled either way. An Epc96Data encoding is rebuilt as an
    ''' ACTUATOR128 in _currentFilter for the upgrade write. An ACTUATOR128 encoding is checked
    ''' against its stored init record. Anything else shows the raw EPC.
    ''' </summary>
    Private Sub OnRFIDTagsRead(sender As M5eControl, tags As List(Of RFIDTag)) Handles mRdrMgr.RFIDTagsRead
        Try

            If InvokeRequired Then
                BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf OnRFIDTagsRead), sender, tags)
                Return
            End If

            If tags.Count = 1 Then

                Me._currentTag = tags(0)

                Dim encoding As EPCEncoding = Nothing
                TryParse(_currentTag.EPCString, encoding)
                Dim eActiv As Epc96Data = TryCast(encoding, Epc96Data)

                Dim actuator As ACTUATOR128 = TryCast(encoding, ACTUATOR128)

                If eActiv IsNot Nothing Then

                    Me.lblTagUniqueID.Text = TagObservation.ToString(eActiv)
                    Me.lblStatus.Text = TagObservation.ToString(eActiv)

                    'Assign Actuator 128
                    _currentFilter = ACTUATOR128.create(ACTUATOR128.FilterValues.vAll,
                                                        eActiv.Vapid,
                                                        eActiv.Sku,
                                                        eActiv.BatchLot,
                                                        eActiv.SerialNumber,
                                                        eActiv.Count)
                    ' The filter built above is shown with a 0x prefix. btnUpgradeWriteTag_Click and
                    ' OnWriteDataResponse use this same filter later.
                    Me.lblUpgradeTagID.Text = String.Format("0x{0}", TagObservation.ToString(_currentFilter))

                    btnUpgradeWriteTag.Visible = _featureEnabled

                ElseIf actuator IsNot Nothing Then

                    Me.lblTagUniqueID.Text = TagObservation.ToString(actuator)

                    Me.lblStatus.Text = actuator.SerNum.ToString()

                    Dim lookupRes As TagObservation = Nothing
                    Dim storedTag As DBResponse = Banjo_DBManager.GetTagInitRecord(actuator, lookupRes)

                    ' The insert button appears only when the lookup reports NO_DATA, the one case
                    ' where btnInsertInitRecord_Click has a record to add.
                    btnInsertInitRecord.Visible = (storedTag.ErrCode = ErrorCode.NO_DATA)

                    If Not storedTag.IsError Then

                        Me.lblTagUniqueID.Text = String.Format("Err: {0}", lookupRes)

                    Else

                        Me.lblTagUniqueID.Text = String.Format("Err: {0}", storedTag.ErrMsg)

                    End If

                Else

                    Me.lblStatus.Text = String.Format("EPC: {0}", _currentTag.EPCString)

                End If

            End If

            Me.btnScanForTag.Enabled = True

        Catch ex As Exception

            Logger.Log(LogLevel.Error, "Error processing M5E Tags Read", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Each listed state enables btnStart. Stopped also shows the reconnect button, and unlisted
    ''' states change nothing.
    ''' </summary>
    Private Sub OnStatusChanged(sender As M5eControl, state As M5eControl.CtrlState) Handles mRdrMgr.StatusChange
        Try

            If InvokeRequired Then
                BeginInvoke(New M5eControl.StatusChangeDelegate(AddressOf OnStatusChanged), sender, state)
                Return
            End If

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

    ''' <summary>
    ''' Toggles automatic reading based on tmrAutoRead. The tag fields are cleared first in both
    ''' directions. Starting runs mRdrMgr.Start before the timer, whose ticks call ReadTag.
    ''' </summary>
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click

        lblTagUniqueID.Text = ""
        lblStatus.Text = Nothing
        Me._currentTag = Nothing

        lblUpgradeTagID.Text = Nothing

        btnUpgradeWriteTag.Visible = False

        If tmrAutoRead.Enabled Then

            btnStart.Enabled = True
            btnStart.Text = "START READER"

            tmrAutoRead.Enabled = False
            btnScanForTag.Enabled = True
            btnUpgradeWriteTag.Enabled = False

            Return

        End If

        btnStart.Enabled = True
        btnStart.Text = "STOP READER"

        If mRdrMgr Is Nothing Then Return

        btnReconnect.Visible = False

        mRdrMgr.Start()

        tmrAutoRead.Enabled = True
        btnUpgradeWriteTag.Enabled = False
        btnUpgradeWriteTag.Enabled = False

    End Sub

    ''' <summary>
    ''' Writes the EPC memory of _currentFilter with WRITE_TIMEOUT_ms. The outcome arrives through
    ''' WriteDataResponse.
    ''' </summary>
    Private Sub btnUpgradeWriteTag_Click(sender As Object, e As EventArgs) Handles btnUpgradeWriteTag.Click

        If mRdrMgr Is Nothing Then Return

        mRdrMgr.StartWriteTag(WRITE_TIMEOUT_ms, _currentFilter.ToEPCMemory())

    End Sub

    ''' <summary>
    ''' On success, logs a Modified observation on antenna 1 for _currentFilter, using the scanned
    ''' tag's unique id when a tag is held. On failure, shows the reader's message instead.
    ''' </summary>
    Private Sub OnWriteDataResponse(sender As M5eControl, writeSucceeded As Boolean, memory As EPCMemory, resultMessage As String) Handles mRdrMgr.WriteDataResponse

        If InvokeRequired Then
            BeginInvoke(New M5eControl.WriteDataResponseDelegate(AddressOf OnWriteDataResponse), sender, writeSucceeded, memory, resultMessage)
            Return
        End If

        If _featureEnabled Then

            btnUpgradeWriteTag.Visible = False

        End If

        If writeSucceeded Then

            Dim observation As New TagObservation With {
                .Antenna = 1,
                .ObservationDate = DateTime.Now(),
                .ObsType = TagObservation.ObservationType.Modified,
                .RFIDTID = If(_currentTag Is Nothing, Nothing, _currentTag.GetUniqueTagId())
            }
            observation.writeActuator(_currentFilter)

            Banjo_DBManager.LogTagObservation(observation)

            lblStatus.Text = "Lock Successful"

        Else

            lblStatus.Text = resultMessage

        End If

    End Sub

    Private Sub OnUnusedEventOne(sender As Object, e As EventArgs)

    End Sub

#End Region

    Private Sub OnUnusedEventTwo(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The reader takes a Double power value, so the control's Decimal value is converted.
    ''' </summary>
    Private Sub nudTXPower_ValueChanged(sender As Object, e As EventArgs) Handles nudTXPower.ValueChanged

        mRdrMgr.TxPower = CDbl(nudTXPower.Value)

    End Sub

    ''' <summary>
    ''' Both parameters are ignored. AndAlso skips validateForm when the feature is off.
    ''' </summary>
    Private Sub UpdateButtonState(control As Control, value As Boolean)

        btnPrintStart.Visible = _featureEnabled AndAlso _formValidator.validateForm() AndAlso _tagManager IsNot Nothing

    End Sub

    Private Sub OnPasteClicked(sender As Object, e As EventArgs)

        If String.IsNullOrEmpty(lblTagUniqueID.Text) Then

            Clipboard.Clear()

        Else

            Clipboard.SetText(lblTagUniqueID.Text, TextDataFormat.Text)

        End If

    End Sub

#Region " Reading "

    Private Const WRITE_TIMEOUT_ms As Integer = 5000

    Private Sub OnScanForTag(sender As Object, e As EventArgs) Handles btnScanForTag.Click
        ' Results come back through the RFIDTagsRead event and OnRFIDTagsRead, not as a return
        ' value.
        mRdrMgr.ReadTag(500)
    End Sub

    ''' <summary>
    ''' Each tick of tmrAutoRead issues the same read as the scan button.
    ''' </summary>
    Private Sub OnAutoReadTick(sender As Object, e As EventArgs) Handles tmrAutoRead.Tick
        mRdrMgr.ReadTag(500)
    End Sub

    Private Sub OnReconnectClick(sender As Object, e As EventArgs) Handles btnReconnect.Click
        mRdrMgr.Start()
    End Sub

#End Region

End Class
