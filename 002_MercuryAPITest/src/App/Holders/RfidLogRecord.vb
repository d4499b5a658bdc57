' The label printer's RFID log as the print-run code (frmBanjoWrite, "Print methods") reads it.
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
End Namespace
