''' <summary>
''' Turns actuator data into printer-command label strings by filling fixed templates with
''' String.Format. The RFID label writes the board number as hex into the tag and prints three
''' centered text lines, while the plain label prints one centered "part-serial" line. Both shared
''' functions keep no state and return Nothing when formatting throws, so callers must check the
''' result before printing.
''' </summary>
Public Class BanjoRFIDActuatorLabel

    Public Const TEMPLATE As String = "^XA" & vbCrLf & _
                                      "     ^PW406" & vbCrLf & _
                                      "     ^RS8,,206,1,,,,3" & vbCrLf & _
                                      "     ^RFW,H,1,14,1^FD{0}^FS" & vbCrLf & _
                                      "     ^FT20,80^A0N,30,30^FB380,1,,C^FD{1}^FS" & vbCrLf & _
                                      "     ^FT20,120^A0N,26,26^FB380,1,,C^FD{2}^FS" & vbCrLf & _
                                      "     ^FT20,150^A0N,26,26^FB380,1,,C^FD{3}^FS" & vbCrLf & _
                                      "     ^HL" & vbCrLf & _
                                      "   ^XZ"


    Public Shared Function BuildLabelFormat(ByVal ActTag As RenleTro.Banjo.ACTUATOR128) As String
        Try
            ' Board number 255 becomes "00FF", and generation 3 with hardware code 7 gives "0307"
            ' for the last text line.
            Return String.Format(TEMPLATE, ActTag.EPC.boardNumber.ToString("X4"), ActTag.Model_Number, ActTag.Model_Specific_Number.ToString(), _
                                 ActTag.ActuatorGeneration.ToString("00") & ActTag.Hardware_Code.ToString("00"))

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class

Public Class BanjoActuatorLabel

    Public Const TEMPLATE As String = "^XA" & vbCrLf & _
                      "            ^PW254" & vbCrLf & _
                      "            ^LL051" & vbCrLf & _
                      "            ^FT5,45^A0N,20,20^FB250,1,0,C^FD{0}-{1}^FS" & vbCrLf & _
                      "            ^PQ1,0,1,Y" & vbCrLf & _
                      "         ^XZ"

    Public Shared Function BuildActuatorLabelFormat(ByVal PartNumber As String, ByVal SerialNumber As String) As String

        Try
            ' Part "A12" and serial "7" print as "A12-7", and Nothing arguments format as empty
            ' text.
            Return String.Format(TEMPLATE, PartNumber, SerialNumber)

        Catch ex As Exception
            Return Nothing
        End Try


    End Function

End Class
