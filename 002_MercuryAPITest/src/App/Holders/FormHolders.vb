' The small helpers that the print-run code (frmBanjoWrite, "Print methods") calls by these names: each does what its
' call site needs, on the screen's own controls.
Imports MercuryAPITest

Namespace Global.App.Holders

    ''' <summary>One line of the label printer's RFID log: operation, position, antenna, power, status, data.</summary>
    Public Class RfidLogRecord
        Public Operation As String = ""
        Public RFIDStatus As String = ""
        Public Data As String = ""

        Public Overrides Function ToString() As String
            Return String.Format("{0} {1} {2}", Operation, RFIDStatus, Data)
        End Function
    End Class

    ''' <summary>Reads the last write record of the printer's RFID log ("W,pos,ant,power,status,data" or "W,status,data").</summary>
    Friend NotInheritable Class PrintLogLookup
        Public Shared Function Invoke(Reply As String) As RfidLogRecord
            If String.IsNullOrEmpty(Reply) Then Return Nothing
            Dim lines = Reply.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            For i As Integer = lines.Length - 1 To 0 Step -1
                Dim fields = lines(i).Trim().Split(","c)
                If fields.Length >= 6 Then Return New RfidLogRecord With {.Operation = fields(0), .RFIDStatus = fields(4), .Data = fields(5)}
                If fields.Length = 3 Then Return New RfidLogRecord With {.Operation = fields(0), .RFIDStatus = fields(1), .Data = fields(2)}
            Next
            Return Nothing
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder010
        Public Shared Function Invoke() As RfidLogRecord
            Return New RfidLogRecord()
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder125
        Public Shared Function Apply(Record As RfidLogRecord) As String
            Return Record.ToString()
        End Function
    End Class

    Friend Class SlotHolder060
        Public Shared Function Invoke(Text As String) As Boolean
            Return String.IsNullOrEmpty(Text)
        End Function
    End Class

    Friend NotInheritable Class InstanceHolder083 : Inherits SlotHolder060 : End Class

    Friend Class SelfHolder1432
        Public Shared Function Apply(Target As Control) As String
            Return Target.Text
        End Function
    End Class

    Friend NotInheritable Class SelfHolder140 : Inherits SelfHolder1432 : End Class

    Friend NotInheritable Class SelfHolder1102
        Public Shared Sub Invoke()
            Clipboard.Clear()
        End Sub
    End Class

    Friend NotInheritable Class SlotHolder121
        Public Shared Sub Invoke(Text As String, Format As TextDataFormat)
            Clipboard.SetText(Text, Format)
        End Sub
    End Class

    Friend Class Holder020
        Public Shared Sub Invoke(Level As RenleTro.Logger.LogLevel, Text As String, Args As Object())
            RenleTro.Logger.Log(Level, Text, Args)
        End Sub
    End Class

    Friend NotInheritable Class SingletonHolder0552 : Inherits Holder020 : End Class

    Friend NotInheritable Class Holder126
        Public Shared Function Invoke(A As String, B As String, Comparison As StringComparison) As Integer
            Return String.Compare(A, B, Comparison)
        End Function
    End Class

    Friend NotInheritable Class TagObservationFactory
        Public Shared Function Invoke() As TagObservation
            Return New TagObservation()
        End Function
    End Class

    Friend NotInheritable Class InstanceHolder076
        Public Shared Function Invoke() As Date
            Return Date.Now
        End Function
    End Class

    Friend NotInheritable Class SelfHolder1122
        Public Shared Sub Apply(Observation As TagObservation, Actuator As RenleTro.Banjo.ACTUATOR128)
            Observation.writeActuator(Actuator)
        End Sub
    End Class

    Friend NotInheritable Class SlotHolder133
        Public Shared Function Invoke(Observation As TagObservation) As DBResponse
            Return Banjo_DBManager.LogTagObservation(Observation)
        End Function
    End Class

    Friend NotInheritable Class InstanceHolder001
        Public Shared Sub Apply(Bar As ProgressBar, Value As Integer)
            Bar.Value = Math.Min(Bar.Maximum, Math.Max(Bar.Minimum, Value))
        End Sub
    End Class

    Friend NotInheritable Class SelfHolder1342
        Public Shared Sub Apply(Bar As ProgressBar, Maximum As Integer)
            Bar.Maximum = Maximum
        End Sub
    End Class

    Friend NotInheritable Class SelfHolder144
        Public Shared Sub Apply(Target As Control, Color As Color)
            Target.BackColor = Color
        End Sub
    End Class

    Friend NotInheritable Class SingletonHolder088
        Public Shared Sub Apply(Target As ToolStripItem, Color As Color)
            Target.BackColor = Color
        End Sub
    End Class

    Friend NotInheritable Class SelfHolder131
        Public Shared Sub Apply(Target As ToolStripItem, Color As Color)
            Target.ForeColor = Color
        End Sub
    End Class

    Friend NotInheritable Class SelfHolder089
        Public Shared Function Invoke() As Color
            Return Color.LightGreen
        End Function
    End Class

    Friend NotInheritable Class Holder088
        Public Shared Function Invoke() As Color
            Return Color.Red
        End Function
    End Class

    Friend NotInheritable Class InstanceHolder142
        Public Shared Function Invoke() As Color
            Return SystemColors.Control
        End Function
    End Class

    Friend NotInheritable Class ForeColorSource
        Public Shared Function Invoke() As Color
            Return SystemColors.ControlText
        End Function
    End Class

    Friend NotInheritable Class SelfHolder074
        Public Shared Function Apply(Run As Banjo_PrintRun) As Boolean
            Return Run.IsDone()
        End Function
    End Class

    Friend NotInheritable Class Holder136
        Public Shared Sub Apply(Target As Control, Enabled As Boolean)
            Target.Enabled = Enabled
        End Sub
    End Class

    Friend NotInheritable Class InstanceHolder017
        Public Shared Sub Apply(Target As Control, Visible As Boolean)
            Target.Visible = Visible
        End Sub
    End Class

    Friend Class ButtonTextSetter
        Public Shared Sub Apply(Target As Control, Text As String)
            Target.Text = Text
        End Sub
    End Class

    Friend NotInheritable Class Holder099 : Inherits ButtonTextSetter : End Class

    Friend NotInheritable Class SelfHolder009
        Public Shared Sub Apply(Target As ToolStripItem, Text As String)
            Target.Text = Text
        End Sub
    End Class

    Friend NotInheritable Class Holder057 : Inherits ButtonTextSetter : End Class

    Friend NotInheritable Class Holder016
        Public Shared Function Apply(Target As Control) As Boolean
            Return Target.Focus()
        End Function
    End Class

    Friend NotInheritable Class SlotHolder039
        Public Shared Sub Apply(Target As Control)
            Target.BringToFront()
        End Sub
    End Class

    Friend NotInheritable Class SelfHolder011
        Public Shared Function Invoke(Format As String, A As Object, B As Object) As String
            Return String.Format(Format, A, B)
        End Function
    End Class

    Friend NotInheritable Class SelfHolder112
        Public Shared Function Invoke(Format As String, A As Object) As String
            Return String.Format(Format, A)
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder0592
        Public Shared Function Invoke(Text As String) As Integer
            Return Integer.Parse(Text)
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder019
        Public Shared Function Invoke(Text As String, Caption As String, Buttons As MessageBoxButtons, Icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(Text, Caption, Buttons, Icon)
        End Function
    End Class

    Friend NotInheritable Class Holder077
        Public Shared Function Invoke(Quantity As Integer) As Banjo_PrintRun
            Return New Banjo_PrintRun(Quantity)
        End Function
    End Class

    Friend NotInheritable Class Holder082
        Public Shared Sub Apply(Manager As TagManager, PartNumber As String)
            Manager.PartNumber = PartNumber
        End Sub
    End Class

    Friend NotInheritable Class Holder050
        Public Shared Function Apply(Manager As TagManager) As RenleTro.Banjo.ACTUATOR128
            Return Manager.GetNextTag()
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder050
        Public Shared Function Apply(Actuator As RenleTro.Banjo.ACTUATOR128) As String
            Return Actuator.ToString()
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder124
        Public Shared Function Apply(Text As String, OldValue As String, NewValue As String) As String
            Return If(String.IsNullOrEmpty(OldValue), Text, Text.Replace(OldValue, NewValue))
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder005
        Public Shared Function Invoke(Actuator As RenleTro.Banjo.ACTUATOR128) As String
            Return BanjoRFIDActuatorLabel.BuildLabelFormat(Actuator)
        End Function
    End Class

    Friend NotInheritable Class StringJoiner
        Public Shared Function Invoke(A As String, B As String) As String
            Return String.Concat(A, B)
        End Function
    End Class

    Friend NotInheritable Class Holder084
        Public Shared Sub Apply(Printer As ZebraPrinterControl, LabelFormat As String)
            Printer.SendLabelFormat(LabelFormat)
        End Sub
    End Class

    Friend NotInheritable Class SingletonHolder0812
        Public Shared Function Apply(Printer As ZebraPrinterControl) As Boolean
            Return Printer IsNot Nothing AndAlso Printer.IsConnected
        End Function
    End Class

    Friend NotInheritable Class ValidatorCheck
        Public Shared Function Apply(Validator As FormValidator) As Boolean
            Return Validator.validateForm()
        End Function
    End Class

    Friend NotInheritable Class SlotHolder022
        Public Shared Sub Invoke(Form As frmBanjoWrite)
            Form.LoadPanel()
        End Sub
    End Class

#Region " The screen's controls "
    Friend NotInheritable Class CheckBoxSource
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.lblTagUniqueID
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder030
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.lblPrintTagId
        End Function
    End Class

    Friend NotInheritable Class SplitSource
        Public Shared Function Apply(Form As frmBanjoWrite) As ProgressBar
            Return Form.ProgressBar1
        End Function
    End Class

    Friend NotInheritable Class ListSource
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.lblPrintingLabels
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder0262
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.txtWritePartNumber
        End Function
    End Class

    Friend NotInheritable Class SingletonHolder0702
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.txtPrintQty
        End Function
    End Class

    Friend NotInheritable Class Holder085
        Public Shared Function Apply(Form As frmBanjoWrite) As ToolStripItem
            Return Form.tsslPrinterStatus
        End Function
    End Class

    Friend NotInheritable Class SelfHolder34
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.pnlPrintStatus
        End Function
    End Class

    Friend NotInheritable Class PrintButtonLocator
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.btnPrintPause
        End Function
    End Class

    Friend NotInheritable Class ButtonBarSource
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.btnPrintCancel
        End Function
    End Class

    Friend NotInheritable Class MaskedTextSource
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.btnPrintStart
        End Function
    End Class

    Friend NotInheritable Class Holder144
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.pnlPrintStatusNotification
        End Function
    End Class

    Friend NotInheritable Class Holder123
        Public Shared Function Apply(Form As frmBanjoWrite) As Control
            Return Form.grpUpgrade
        End Function
    End Class
#End Region
End Namespace
