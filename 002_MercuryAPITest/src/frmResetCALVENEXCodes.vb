' Finds a known programmer among the connected USB serial devices and opens a 14400-baud 8N1 link
' to it. It then sends a CALVENEX command built from the programmer's model and the starting code
' the user enters. A one-second timer drives the search: each tick lists the devices and looks up
' serials for devices with ID 16383 in the table. On a match it connects, shows whatever bytes are
' waiting as the reader firmware, and enables the reset panel. The timer re-arms itself until a
' device is accepted, and Restart disconnects and starts it again. One shared connection field
' serves the search, the write and form closing.
Imports RenleTro.FTDI
Public Class frmResetCALVENEXCodes

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The one link to the programmer. Connect_FTDI_Port creates it, DoWriteCode reuses it, and
    ''' form closing disconnects and disposes it.
    ''' </summary>
    Private FTUSBConn As RenleTro.FTDI.FTDIUSBConnection
    ''' <summary>
    ''' Read size for the firmware reply. Each read in Connect_FTDI_Programmer replaces this
    ''' starting value with the number of bytes queued.
    ''' </summary>
    Private intBuffSize As UInteger = 2133
    ''' <summary>
    ''' Serial of the accepted programmer. It is Nothing until a tick accepts one, and the reset
    ''' button hands it to DoWriteCode.
    ''' </summary>
    Private strSerialConn As String
    ''' <summary>
    ''' Date format for the date field of the CALVENEX command.
    ''' </summary>
    Private Const C_TIME_WRITE_FORMAT = "yyyy-MM-dd" 'bld104i
    ''' <summary>
    ''' Highest code the text box may hold. The command carries the entered value minus one.
    ''' </summary>
    Private Const C_MAX_CODE As Integer = 16383 'bld104f

    ''' <summary>
    ''' Maps each known programmer serial to its model number. The model is shown in the status and
    ''' sent in the CALVENEX command.
    ''' </summary>
    Private mdicFTDISerialsProg As SortedList(Of String, String)

    ''' <summary>
    ''' The serial table is filled before the timer starts because every tick looks serials up in
    ''' it. The panel stays disabled until a programmer is accepted.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        lblStatus.Text = "Searching for reader..."
        lbStatus.Items.Add("Searching for reader...")
        tsslFW.Text = "FW: -"

        RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, String.Format("Entered {0}.",
                                       System.Reflection.MethodInfo.GetCurrentMethod.Name))

        'Initialize the FTDI serials:
        mdicFTDISerialsProg = New SortedList(Of String, String)
        ' SortedList.Add throws on a repeated key, so a duplicated serial here would stop the
        ' load.
        mdicFTDISerialsProg.Add("FT2KQ3FX", "100")
        mdicFTDISerialsProg.Add("FT2KQ3GI", "101")
        mdicFTDISerialsProg.Add("FT2KQ73V", "102")
        mdicFTDISerialsProg.Add("FT2KQ76A", "103")
        mdicFTDISerialsProg.Add("FT2KQ7F9", "104")
        mdicFTDISerialsProg.Add("FT2KQ7K7", "105")
        mdicFTDISerialsProg.Add("FT2KQ7NR", "106")
        mdicFTDISerialsProg.Add("FT2KQ7PV", "107")
        mdicFTDISerialsProg.Add("FT2KQ7RO", "108")
        mdicFTDISerialsProg.Add("FT2KQ7RP", "109")
        mdicFTDISerialsProg.Add("FT2KQ7RQ", "110")
        mdicFTDISerialsProg.Add("FT2KQ7RR", "111")
        mdicFTDISerialsProg.Add("FT2KQ7RS", "112")
        mdicFTDISerialsProg.Add("FT2KQ7RT", "113")
        mdicFTDISerialsProg.Add("FT2KQ7RU", "114")
        mdicFTDISerialsProg.Add("FT2KQ7RX", "115")
        mdicFTDISerialsProg.Add("FT2KQ7RH", "116")
        mdicFTDISerialsProg.Add("FT2KQ7RZ", "117")
        mdicFTDISerialsProg.Add("FT2KQ7S1", "118")
        mdicFTDISerialsProg.Add("FT2KQ7S8", "119")
        mdicFTDISerialsProg.Add("FT2KQ7S9", "120")
        mdicFTDISerialsProg.Add("FT2KQ7SA", "121")
        mdicFTDISerialsProg.Add("FT2KQ7SB", "122")
        mdicFTDISerialsProg.Add("FT2KQ7SC", "123")
        mdicFTDISerialsProg.Add("FT2KQ7SD", "124")
        mdicFTDISerialsProg.Add("FT2KQ7SE", "125")
        mdicFTDISerialsProg.Add("FT2KQ7SF", "126")
        mdicFTDISerialsProg.Add("FT2KQ7SH", "127")
        mdicFTDISerialsProg.Add("FT2KQ7SI", "128")

        strSerialConn = Nothing 'bld 1.4.8.1 - we initially have no serial until we connect to it.

        pnlResetCode.Enabled = False
        ' The first search runs one second after load.
        tmrFindReader.Interval = 1000
        tmrFindReader.Enabled = True
    End Sub

    ''' <summary>
    ''' Releases the port so the device is not left open after the form closes.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)


        'Check to see if we connected to an FTDI port. 
        If FTUSBConn IsNot Nothing Then
            Call FTUSBConn.Disconnect()
            FTUSBConn.Dispose()
        End If

    End Sub

    Private Sub tmrFindReader_Tick(sender As Object, e As EventArgs) Handles tmrFindReader.Tick

        ' The timer is stopped while the scan and connect run so ticks cannot overlap. The tick's
        ' last step re-enables it only if nothing was accepted.
        tmrFindReader.Enabled = False
        RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, "Searching for FTDI devices.")

        Dim blnProgFound As Boolean = False

        Dim ftListProg As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftStatusProg As FTDI.StatusCode

        'First, get the FTDI ports:
        If (FTDIUSBPort.GetDeviceList(ftListProg, ftStatusProg)) Then
            For Each ftUSBPortProg As RenleTro.FTDI.FTDI.DeviceInfo In ftListProg
                ' Only devices reporting ID 16383 are looked up. Other devices are skipped without
                ' a status line.
                If (ftUSBPortProg.ID = 16383) Then 'bld104f
                    If (Not mdicFTDISerialsProg.ContainsKey(ftUSBPortProg.SerialNumber)) Then
                        'Invalid device.
                        blnProgFound = False
                        lblStatus.Text = String.Format("Invalid device serial {0}.", ftUSBPortProg.SerialNumber)
                        lbStatus.Items.Add(lblStatus.Text)
                    Else
                        blnProgFound = True
                        strSerialConn = ftUSBPortProg.SerialNumber

                        lblStatus.Text = String.Format("The device serial {0} was found. Model: {1}",
                         ftUSBPortProg.SerialNumber, mdicFTDISerialsProg(ftUSBPortProg.SerialNumber))
                        lbStatus.Items.Add(lblStatus.Text)
                        Connect_FTDI_Programmer(strSerialConn)

                        pnlResetCode.Enabled = True
                    End If
                End If
            Next
        End If

        RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug, "Reader found: {0}", blnProgFound.ToString())

        If Not blnProgFound Then 'bld104c - when it's found, stop the timer. 
            tmrFindReader.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reuses a live connection or opens a new one. It then reads every byte queued on the port,
    ''' logs them, and lists them as ASCII text with NUL characters removed.
    ''' </summary>
    Private Sub Connect_FTDI_Programmer(ByVal strFTDISerial_Prog As String)
        If FTUSBConn Is Nothing OrElse Not FTUSBConn.IsConnected() Then
            Call Connect_FTDI_Port(strFTDISerial_Prog)
        End If

        If Not FTUSBConn.IsConnected() Then
            lbStatus.Items.Add("Failed to connect to FTDI port.")
            Exit Sub
        End If

        'Size the buffer from the bytes queued.
        intBuffSize = CUInt(FTUSBConn.Port.BytesToRead)
        lbStatus.Items.Add(String.Format("Buffer size: {0}", intBuffSize.ToString()))

        ' VB array bounds are upper indices, so a size of N needs N - 1. For example, with 5 bytes
        ' queued the array holds indices 0 to 4.
        Dim arrBuffer(CInt(intBuffSize - 1)) As Byte
        FTUSBConn.Port.Read(arrBuffer, 0, arrBuffer.Length)
        RenleTro.Logger.Log(RenleTro.Logger.LogLevel.Debug,
                                       String.Format("Read: {0}", RenleTro.Utility.ArrayEx.AsString(arrBuffer, "0", "")))

        lbStatus.Items.Add(String.Format("Reader FW: {0}",
                                        System.Text.Encoding.ASCII.GetString(arrBuffer).Replace(vbNullChar, String.Empty)))
    End Sub

    ''' <summary>
    ''' Any previous connection is disconnected and disposed before a new one is created, so the old
    ''' handle is released before reopening. The port is opened at 14400 baud, 8 data bits, no
    ''' parity and one stop bit. The result is whether the new link is connected, though the callers
    ''' here test IsConnected themselves.
    ''' </summary>
    Private Function Connect_FTDI_Port(ByVal strFTDISerialNumber As String) As Boolean
        If (FTUSBConn IsNot Nothing) Then
            FTUSBConn.Disconnect()
            FTUSBConn.Dispose()
            FTUSBConn = Nothing
        End If

        FTUSBConn = New FTDIUSBConnection
        FTUSBConn.Connect(strSerialConn, 14400,
                                            RenleTro.FTDI.FTDI.Data_Bits.BITS_8,
                                            RenleTro.FTDI.FTDI.Parity.NONE,
                                            RenleTro.FTDI.FTDI.Stop_Bits.STOP_BITS_1)
        Return FTUSBConn.IsConnected()
    End Function

    ''' <summary>
    ''' Ensures a live connection, looks up the model for the given serial, and writes the command
    ''' as raw ASCII bytes. The indexer lookup throws if the serial is not a key in the table.
    ''' </summary>
    Private Sub DoWriteCode(ByVal strFTDI_Serial_Num As String) 'bld104i
        If FTUSBConn Is Nothing OrElse Not FTUSBConn.IsConnected() Then
            Connect_FTDI_Port(strFTDI_Serial_Num)
        End If

        If Not FTUSBConn.IsConnected() Then
            lbStatus.Items.Add("Port is not connected")
            Exit Sub
        End If

        Dim strTargetSerial_Prog As String = mdicFTDISerialsProg(strFTDI_Serial_Num)
        Dim strStartingCode As String = txtStartingSN.Text

        Dim strTimeWritten As String
        Dim intSubCode_Prog As Integer
        Dim strCommand As String

        ' The date is taken once from the local clock, so the command carries the day the button
        ' was pressed.
        strTimeWritten = Now.ToString(C_TIME_WRITE_FORMAT)
        intSubCode_Prog = 0
        ' The text must parse and lie in 1 to C_MAX_CODE, and the command carries one less. For
        ' example, "1" on programmer FT2KQ7K7 sends "CALVENEX,105,<yyyy-MM-dd date>,0". Anything else
        ' writes nothing and adds no status line.
        If Integer.TryParse(strStartingCode, intSubCode_Prog) AndAlso intSubCode_Prog >= 1 AndAlso intSubCode_Prog <= C_MAX_CODE Then
            intSubCode_Prog = intSubCode_Prog - 1
            strCommand = String.Format("CALVENEX,{0},{1},{2}", strTargetSerial_Prog, strTimeWritten, intSubCode_Prog)

            Dim ftPort As RenleTro.FTDI.FTDIUSBPort = FTUSBConn.Port
            Dim arrCommand() As Byte = System.Text.Encoding.ASCII.GetBytes(strCommand)
            ' No terminator is appended, so the bytes sent are exactly the command text.
            ftPort.Write(arrCommand, 0, arrCommand.Length)
            ' Success is judged from the port's status after the write, not from a reply by the
            ' device.
            If ftPort.LastStatusCode = FTDI.StatusCode.OK Then
                lbStatus.Items.Add("Code written to reader.")
                Exit Sub
            End If

            lbStatus.Items.Add("Failed to write code.")
        End If

    End Sub

    ''' <summary>
    ''' Sends the serial the last successful tick stored.
    ''' </summary>
    Private Sub btnResetCodes_Click(sender As Object, e As EventArgs) Handles btnResetCodes.Click
        DoWriteCode(strSerialConn)
    End Sub

    ''' <summary>
    ''' Does nothing while a search is already scheduled. Otherwise it drops the link but keeps the
    ''' object, so the next connect finds it not connected and replaces it.
    ''' </summary>
    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        If Not tmrFindReader.Enabled Then
            If FTUSBConn IsNot Nothing Then
                FTUSBConn.Disconnect()
            End If
            tmrFindReader.Enabled = True
        End If
    End Sub

End Class
