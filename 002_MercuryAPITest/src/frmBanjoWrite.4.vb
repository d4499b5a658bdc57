Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Banjo
Imports RenleTro.Banjo.BanjoConstants
Imports RenleTro.Banjo.Commands
Imports System.Security.Cryptography
Imports RenleTro.Zebra
Imports RenleTro.FormLayout
Imports App.Holders

Partial Public Class frmBanjoWrite
    Inherits Form

#Region "Variable Declarations"


    ''' <summary>
    ''' Every ShowMessage call overwrites all five fields, so only the most recent message's
    ''' settings are kept.
    ''' </summary>
    Private _messageText As String, _messageButtons As MessageBoxButtons, _messageIcon As MessageBoxIcon,
        _messageDefaultButton As MessageBoxDefaultButton, _messageOptions As MessageBoxOptions

#End Region

    Private Sub OnPasteTextClick(sender As Object, e As EventArgs)

        If SlotHolder060.Invoke(SelfHolder1432.Apply(CheckBoxSource.Apply(Me))) Then
            SelfHolder1102.Invoke()
        Else
            SlotHolder121.Invoke(SelfHolder1432.Apply(CheckBoxSource.Apply(Me)), ResourceReader.ReadInt32(3104))
        End If


    End Sub
    Private Sub OnPasteDataClick(sender As Object, e As EventArgs)

        If SlotHolder060.Invoke(SelfHolder1432.Apply(SingletonHolder030.Apply(Me))) Then
            SelfHolder1102.Invoke()
        Else
            SlotHolder121.Invoke(SelfHolder1432.Apply(SingletonHolder030.Apply(Me)), ResourceReader.ReadInt32(3108))
        End If

    End Sub

#Region "Print methods"

    ''' <summary>
    ''' Handles the result of one printed tag. On success it counts the tag, saves an observation,
    ''' and either closes the run or sends the next tag. Both failure paths stop sending tags.
    ''' </summary>
    Private Sub PrintTagRecord(tagScanned As Boolean,
                                    tagId As String)

        ' And does not short-circuit, so the check on tagId runs even when tagScanned is False.
        If tagScanned And (If(InstanceHolder083.Invoke(tagId), 1, 0) = ResourceReader.ReadInt32(3112)) Then

            Dim loglrec = PrintLogLookup.Invoke(tagId)
            ' A missing log record is logged with the tag id and replaced by the
            ' SingletonHolder010 result before the status line is logged.
            If loglrec Is Nothing Then
                ' VB array bounds are upper indexes, so a count of 2 gives slots 0 and 1. The
                ' index written next must be below the count.
                Dim logArgs As Object() = New Object(ResourceReader.ReadInt32(3120) - 1) {}
                logArgs(ResourceReader.ReadInt32(3124)) = tagId
                Holder020.Invoke(ResourceReader.ReadInt32(3116), StringTable.ReadString(8982), logArgs)
                loglrec = SingletonHolder010.Invoke()
            End If
            Dim statusArgs As Object() = New Object(ResourceReader.ReadInt32(3132) - 1) {}
            statusArgs(ResourceReader.ReadInt32(3136)) = SingletonHolder125.Apply(loglrec)
            SingletonHolder0552.Invoke(ResourceReader.ReadInt32(3128), StringTable.ReadString(9045), statusArgs)
            If loglrec IsNot Nothing And Holder126.Invoke(loglrec.RFIDStatus, StringTable.ReadString(9090), ResourceReader.ReadInt32(3140)) = ResourceReader.ReadInt32(3144) Then
                'This was a successfull encode

                'bubble a printcounter
                _printRun.PrintedQty += ResourceReader.ReadInt32(3148)

                'record fact of encode
                Dim tob = TagObservationFactory.Invoke()
                tob.Antenna = ResourceReader.ReadInt32(3152)

                With tob

                    .ObservationDate = InstanceHolder076.Invoke()
                    .ObsType = ResourceReader.ReadInt32(3156)

                End With

                'write an Observation
                SelfHolder1122.Apply(tob, _currentFilter)

                'and save
                SlotHolder133.Invoke(tob)

                'update UI
                InstanceHolder001.Apply(SplitSource.Apply(Me), _printRun.PrintedQty)

                SelfHolder144.Apply(Holder144.Apply(Me), SelfHolder089.Invoke())

                'close out?
                If SelfHolder074.Apply(_printRun) Then

                    ' The run is complete. The level, print button and button bar are all set
                    ' before the completion message is shown.
                    _printingLevel = ResourceReader.ReadInt32(3160)

                    SelfHolder144.Apply(Holder144.Apply(Me), SelfHolder089.Invoke())

                    Holder136.Apply(PrintButtonLocator.Apply(Me), ResourceReader.ReadInt32(3164))
                    Holder136.Apply(ButtonBarSource.Apply(Me), ResourceReader.ReadInt32(3168))

                    'show some message!
                    ShowMessage(StringTable.ReadString(9107), ResourceReader.ReadInt32(3172), ResourceReader.ReadInt32(3176),
                    ResourceReader.ReadInt32(3180), ResourceReader.ReadInt32(3184))

                Else 'print some more
                    ' The progress text is built from PrintedQty against PrintQuantity. The next
                    ' tag goes out only when _printingLevel matches; otherwise
                    ' OnPrintingLevelChanged sends it later.
                    Holder099.Apply(ListSource.Apply(Me), SelfHolder011.Invoke(StringTable.ReadString(9144), _printRun.PrintedQty + ResourceReader.ReadInt32(3188), _printRun.PrintQuantity))

                    'print again?
                    If _printingLevel = ResourceReader.ReadInt32(3192) Then
                        'print tag
                        SendTagToPrinter()
                    End If 'print again    
                End If 'close out
            Else 'Write failed
                ' No further tag is sent from this path.
                _printingLevel = ResourceReader.ReadInt32(3196)
                SelfHolder144.Apply(Holder144.Apply(Me), Holder088.Invoke())

                ShowMessage(StringTable.ReadString(9197), ResourceReader.ReadInt32(3200), ResourceReader.ReadInt32(3204),
                ResourceReader.ReadInt32(3208), ResourceReader.ReadInt32(3212))
            End If 'write successfull

        Else


            ' Unlike a failed write, this path also resets the print button and the button bar.
            _printingLevel = ResourceReader.ReadInt32(3216)
            SelfHolder144.Apply(Holder144.Apply(Me), Holder088.Invoke())
            Holder136.Apply(PrintButtonLocator.Apply(Me), ResourceReader.ReadInt32(3220))
            Holder136.Apply(ButtonBarSource.Apply(Me), ResourceReader.ReadInt32(3224))

            ShowMessage(StringTable.ReadString(9329), ResourceReader.ReadInt32(3228), ResourceReader.ReadInt32(3232),
            ResourceReader.ReadInt32(3236), ResourceReader.ReadInt32(3240))
            Exit Sub

        End If 'Scanned tagID 

    End Sub

    Private Sub OnQuantityChanged(sender As Object, e As EventArgs)

        'validate input against filelen, maxqty
        Dim quantity As Integer = SingletonHolder0592.Invoke(SelfHolder140.Apply(SingletonHolder0702.Apply(Me)))

        ' UShort + Integer is evaluated as Integer, so the sum does not wrap at 65535. A rejected
        ' quantity leaves the current run untouched.
        If _configuredLimit + quantity > ResourceReader.ReadInt32(3244) Then
            SingletonHolder019.Invoke(SelfHolder112.Invoke(StringTable.ReadString(9392), CUShort(ResourceReader.ReadInt32(3248))),
              StringTable.ReadString(9489), ResourceReader.ReadInt32(3252), ResourceReader.ReadInt32(3256))
            Exit Sub
        End If

        ' Replaces any run in progress, and its PrintedQty is dropped with it.
        _printRun = Holder077.Invoke(quantity)

        ResetPrintState()

        'setup WriteTarget
        Holder082.Apply(_tagManager, SelfHolder140.Apply(SingletonHolder0262.Apply(Me)))

        '  enable other components as user selects the entry type
        Holder136.Apply(MaskedTextSource.Apply(Me), ResourceReader.ReadInt32(3260))
        '  disable import methods
        ButtonTextSetter.Apply(PrintButtonLocator.Apply(Me), StringTable.ReadString(7596))
        Holder136.Apply(PrintButtonLocator.Apply(Me), ResourceReader.ReadInt32(3264))
        '  allow keyboard input
        Holder136.Apply(ButtonBarSource.Apply(Me), ResourceReader.ReadInt32(3268))

        Holder136.Apply(Holder123.Apply(Me), ResourceReader.ReadInt32(3272))

        'set UI to dtPrintRun view
        InstanceHolder001.Apply(SplitSource.Apply(Me), ResourceReader.ReadInt32(3276))

        SelfHolder1342.Apply(SplitSource.Apply(Me), _printRun.PrintQuantity)

        Holder099.Apply(ListSource.Apply(Me), SelfHolder112.Invoke(StringTable.ReadString(9540), _printRun.PrintQuantity))

        ' This must be set before the first send, because PrintTagRecord reads it to decide
        ' whether to send the next tag.
        _printingLevel = ResourceReader.ReadInt32(3280)

        SendTagToPrinter()


    End Sub

    ''' <summary>
    ''' Toggles on the print button. One state relabels the button; the other sends the next tag and
    ''' restores the caption set in OnQuantityChanged.
    ''' </summary>
    Private Sub OnPrintingLevelChanged(sender As Object, e As EventArgs)
        Select Case _printingLevel

            Case ResourceReader.ReadInt32(3284)
                _printingLevel = ResourceReader.ReadInt32(3296)
                ButtonTextSetter.Apply(PrintButtonLocator.Apply(Me), StringTable.ReadString(7498))

            Case ResourceReader.ReadInt32(3288)
                _printingLevel = ResourceReader.ReadInt32(3292)
                SendTagToPrinter()
                ButtonTextSetter.Apply(PrintButtonLocator.Apply(Me), StringTable.ReadString(7596))
        End Select
    End Sub

#End Region
    Private Sub OnSelectionChanged(sender As Object, e As EventArgs)


        SetControlsEnabled(ResourceReader.ReadInt32(3300))

    End Sub
    ''' <summary>
    ''' clearForm empties both input controls. Otherwise the masked text control is enabled only
    ''' when the validator passes and _tagManager exists.
    ''' </summary>
    Private Sub SetControlsEnabled(clearForm As Boolean)

        _printingLevel = ResourceReader.ReadInt32(3304)

        'disable all components
        Holder136.Apply(Holder123.Apply(Me), ResourceReader.ReadInt32(3308))

        'clear form if required

        If clearForm Then
            Holder057.Apply(SingletonHolder0262.Apply(Me), Nothing)
            Holder057.Apply(SingletonHolder0702.Apply(Me), Nothing)
        Else
            'disable some components
            Holder136.Apply(MaskedTextSource.Apply(Me), ValidatorCheck.Apply(_formValidator) And _tagManager IsNot Nothing)
        End If

        Dim insl = Holder016.Apply(SingletonHolder0262.Apply(Me))


    End Sub


    Private Sub UpdateStatusLabel()

        ' Integer to Boolean conversion: zero becomes False, and any other value becomes True.
        Dim bConnected As Boolean = ResourceReader.ReadInt32(3312)
        ' Without a printer control the resource default stands. The text, back colour and fore
        ' colour all follow this one flag.
        If _printerControl IsNot Nothing Then
            bConnected = SingletonHolder0812.Apply(_printerControl)
        End If

        Dim s As String

        s = SelfHolder112.Invoke(StringTable.ReadString(9589), If(bConnected, StringTable.ReadString(9631), StringTable.ReadString(9614)))

        SelfHolder009.Apply(Holder085.Apply(Me), s)

        SingletonHolder088.Apply(Holder085.Apply(Me), If(bConnected, SelfHolder089.Invoke(), InstanceHolder142.Invoke()))
        SelfHolder131.Apply(Holder085.Apply(Me), If(bConnected, ForeColorSource.Invoke(), Holder088.Invoke()))
    End Sub


    ''' <summary>
    ''' Each call takes a fresh filter from _tagManager and logs two lines before anything reaches
    ''' the printer.
    ''' </summary>
    Private Sub SendTagToPrinter()

        _currentFilter = Holder050.Apply(_tagManager)

        Dim s As String = SingletonHolder050.Apply(_currentFilter)
        s = SingletonHolder124.Apply(s, StringTable.ReadString(9646), StringTable.ReadString(9657))
        s = SingletonHolder124.Apply(s, StringTable.ReadString(9668), "")

        Dim sPrinterBarcodeString As String = SingletonHolder005.Invoke(_currentFilter)

        Dim sLine As String = StringJoiner.Invoke(StringTable.ReadString(9671), s)

        Holder020.Invoke(ResourceReader.ReadInt32(3316), sLine, New Object(ResourceReader.ReadInt32(3320) - 1) {})

        Dim sLine2 As String = StringJoiner.Invoke(StringTable.ReadString(9698), sPrinterBarcodeString)
        Holder020.Invoke(ResourceReader.ReadInt32(3324), sLine2, New Object(ResourceReader.ReadInt32(3328) - 1) {})

        ' The printer gets the barcode string, not the edited display text s.
        Holder084.Apply(_printerControl, sPrinterBarcodeString)

    End Sub

    ''' <summary>
    ''' The arguments are stored in fields because the calls below take only Me.
    ''' </summary>
    Private Sub ShowMessage(message As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton, options As MessageBoxOptions)
        'this is the error handler
        'set parameters stored in module level variables, word certain operations require a UI thread

        _messageText = message
        _messageButtons = buttons
        _messageIcon = icon
        _messageDefaultButton = defaultButton
        _messageOptions = options

        SlotHolder022.Invoke(Me)
        SlotHolder039.Apply(SelfHolder34.Apply(Me))
        InstanceHolder017.Apply(SelfHolder34.Apply(Me), ResourceReader.ReadInt32(3332))

    End Sub

End Class
