' Drives a reader over a byte-stream link (TCP or serial): callers send text commands and wait for
' the replies that the receive side cuts out of the incoming bytes. OnDataReceived hands each
' chunk to ProcessData, which uses marker bytes to build replies into a lock-guarded bounded
' queue. Bytes that arrive outside any reply are gathered as JSON for ProcessJson. Every request
' clears the queue, sends, then takes replies with WaitForMessage, so only replies that come after
' the send are returned. A connection must be attached before any send, and every received byte
' also goes to LogWriter, whose rolling buffer is written out as a hex dump on a thread-pool
' thread.
Imports MercuryAPITest
Imports Newtonsoft.Json
Imports System.IO
Imports RenleTro
Imports RenleTro.Communications

Namespace Global.App.Holders
    Friend NotInheritable Class RfidReader

        Private Const DEFAULT_PORT_TCP As Integer = 9100
        Private Const DEFAULT_PORT_SERIAL As Integer = 9600

        ''' <summary>
        ''' The attached link. It is replaced only through AttachConnection and DetachConnection,
        ''' which also move the event handlers with it.
        ''' </summary>
        Private _connection As ByteStreamIO
        ''' <summary>
        ''' The reply being built right now. Nothing means no reply is open, and in that state
        ''' ProcessData sends ordinary bytes to _jsonBuilder instead.
        ''' </summary>
        Private _responseBuilder As Text.StringBuilder = Nothing
        ''' <summary>
        ''' Collects bytes that arrive while no reply is open. It is handed to ProcessJson and reset
        ''' when a terminator byte comes with no reply open.
        ''' </summary>
        Private _jsonBuilder As Text.StringBuilder = Nothing
        ''' <summary>
        ''' Finished replies. ProcessData fills this queue from the link's receive callback while
        ''' callers clear and dequeue it, so every change to it goes through SyncLock.
        ''' </summary>
        Private _responses As Queue(Of String)
        Private _lastJson As String = Nothing
        ''' <summary>
        ''' Result of the last probe in TestConnection. IsConnected trusts it only while the link
        ''' itself reports connected.
        ''' </summary>
        Private _connected As Boolean = ResourceReader.ReadInt32(11012) <> 0
        Private _logWriter As LogWriter = New LogWriter()
        ''' <summary>
        ''' Changes how two marker bytes split replies in ProcessData. SendCommand sets it for the
        ''' length of one command and then sets it again.
        ''' </summary>
        Private _multiline As Boolean = ResourceReader.ReadInt32(11016) <> 0

        Public Event ConnectionStateChanged As ConnectionStateChangedHandler

        Public ReadOnly Property IsConnected As Boolean
            Get
                ' A cached probe result is returned only for a live link. With no link, or a
                ' dropped link, the fixed fallback below is returned.
                If _connection IsNot Nothing AndAlso _connection.IsConnected Then Return _connected
                Return ResourceReader.ReadInt32(10724) <> 0
            End Get
        End Property

        Public Sub New()
            ' The number passed here is only the queue's starting capacity. The real limit is
            ' enforced in EnqueueResponse.
            _responses = New Queue(Of String)(ResourceReader.ReadInt32(11020))
        End Sub

        ''' <summary>
        ''' Checks a live link by sending a probe and waiting for a reply. A probe that fails calls
        ''' Disconnect, so a half-open link is not left attached.
        ''' </summary>
        Private Function TestConnection() As Boolean
            Dim response As String = Nothing
            If _connection.IsConnected Then
                _connected = TryDequeueMessage(response)
                If Not _connected Then _connection.Disconnect()
            Else
                _connected = ResourceReader.ReadInt32(10728) <> 0
            End If
            Return _connected
        End Function

        ''' <summary>
        ''' Hooks the handlers before Connect and the probe, so bytes that answer the probe reach
        ''' ProcessData and the queue.
        ''' </summary>
        Public Sub AttachConnection(connection As ByteStreamIO)
            _connection = connection
            AddHandler _connection.ConnectionStatusChanged, AddressOf OnConnectionStatusChanged
            AddHandler _connection.DataRx, AddressOf OnDataReceived
            If Not connection.IsConnected Then connection.Connect()
            TestConnection()
        End Sub

        ''' <summary>
        ''' Detaches any earlier link first, so its DataRx handler can no longer feed this reader's
        ''' queue. The result is IsConnected after the probe has run.
        ''' </summary>
        Public Function ConnectEthernet(address As String, Optional port As Integer = DEFAULT_PORT_TCP) As Boolean
            DetachConnection()
            Dim ethernet As EthernetConnection = New EthernetConnection(address, port)
            AttachConnection(ethernet)
            Return IsConnected
        End Function

        Public Function ConnectSerial(portName As String, baudRate As Integer, Optional serialParity As IO.Ports.Parity = IO.Ports.Parity.None, Optional dataBits As Integer = 8, Optional serialStopBits As IO.Ports.StopBits = IO.Ports.StopBits.One) As Boolean
            DetachConnection()
            ' The handshake mode comes from a stored setting, not from a parameter.
            Dim serial As SerialConnection = New SerialConnection(portName, baudRate, serialParity, dataBits, serialStopBits, CType(ResourceReader.ReadInt32(10732), IO.Ports.Handshake))
            AttachConnection(serial)
            Return IsConnected
        End Function

        ''' <summary>
        ''' The handlers are removed before Disconnect, so a status change raised by the old link
        ''' while it closes never reaches OnConnectionStatusChanged. Calling this with nothing
        ''' attached is harmless.
        ''' </summary>
        Public Sub DetachConnection()
            If _connection IsNot Nothing Then
                RemoveHandler _connection.ConnectionStatusChanged, AddressOf OnConnectionStatusChanged
                RemoveHandler _connection.DataRx, AddressOf OnDataReceived
                _connection.Disconnect()
            End If
            _connection = Nothing
        End Sub

        ''' <summary>
        ''' Despite its name, this sends a fixed probe string and waits for one reply, which comes
        ''' back through response. If the send fails, the result keeps its initial default and
        ''' response stays Nothing.
        ''' </summary>
        Public Function TryDequeueMessage(ByRef response As String) As Boolean
            Dim result As Boolean = ResourceReader.ReadInt32(10736) <> 0
            response = Nothing
            ' clear the log so we only get response data
            ClearResponses()
            If SendRaw(StringTable.ReadString(17062)) Then
                response = WaitForMessage(ResourceReader.ReadInt32(10740))
                ' The result is decided only by whether the reply is empty. An empty reply and a
                ' timeout, which gives Nothing, are treated the same.
                result = (If(String.IsNullOrEmpty(response), 1, 0) = ResourceReader.ReadInt32(10744))
            End If
            Return result
        End Function

        ''' <summary>
        ''' The request is a DeviceInfo2 whose only key holds a null value, because Json.NET writes
        ''' null members by default. The same key is then read back from the reply. If no reply
        ''' comes, or the reply is empty, the result is Nothing.
        ''' </summary>
        Public Function GetUniqueId() As String
            Dim response As String = SendCommand(JsonConvert.SerializeObject(New DeviceInfo2()).Trim())
            If String.IsNullOrEmpty(response) Then Return Nothing
            Return JsonConvert.DeserializeObject(Of DeviceInfo2)(response).UniqueId
        End Function

        Public Function IsLogEnabled() As Boolean
            ' Asks for the log setting. The reply's string is compared with the same string that
            ' the LogSettings constructor writes for True.
            Dim response As String = SendCommand(JsonConvert.SerializeObject(New LogSettings(ResourceReader.ReadInt32(10748) <> 0)).Trim())
            If String.IsNullOrEmpty(response) Then Return ResourceReader.ReadInt32(10752) <> 0
            Return String.Compare(JsonConvert.DeserializeObject(Of LogSettings)(response).LogEnabled, StringTable.ReadString(17069), ResourceReader.ReadInt32(10756) <> 0) = ResourceReader.ReadInt32(10760)
        End Function

        ''' <summary>
        ''' Puts a fixed prefix in front of the JSON and sends it. Multiline mode is on only for
        ''' this exchange, so ProcessData can break a reply into lines while the command runs. Only
        ''' the first reply line is returned.
        ''' </summary>
        Public Function SendCommand(json As String) As String
            Dim command As String = StringTable.ReadString(17076) & json
            ' clear the log so we only get response data
            ClearResponses()
            _multiline = ResourceReader.ReadInt32(10764) <> 0
            SendRaw(command)
            Dim response As String = WaitForMessage(ResourceReader.ReadInt32(10768))
            _multiline = ResourceReader.ReadInt32(10772) <> 0
            Return response
        End Function

        ''' <summary>
        ''' Reads up to three reply lines, and each wait runs only if the one before it returned
        ''' something. For example, if only the first line arrives, tagData is that line followed by
        ''' two separators with empty text after them.
        ''' </summary>
        Public Function TryReadTagData(ByRef tagData As String) As Boolean
            tagData = Nothing
            ' When the reader is offline, the result is a fixed value and tagData stays Nothing.
            If Not IsConnected Then Return ResourceReader.ReadInt32(10776) <> 0
            Dim firstLine As String = Nothing
            Dim secondLine As String = Nothing
            Dim thirdLine As String = Nothing
            ' clear the log so we only get response data
            ClearResponses()
            If SendRaw(StringTable.ReadString(17081)) Then
                firstLine = WaitForMessage(ResourceReader.ReadInt32(10780))
                If firstLine IsNot Nothing Then secondLine = WaitForMessage(ResourceReader.ReadInt32(10784))
                If secondLine IsNot Nothing Then thirdLine = WaitForMessage(ResourceReader.ReadInt32(10788))
            End If
            If firstLine IsNot Nothing Then
                tagData = String.Concat(firstLine, StringTable.ReadString(14825), secondLine, StringTable.ReadString(14825), thirdLine)
            End If
            Return If(String.IsNullOrEmpty(tagData), 1, 0) = ResourceReader.ReadInt32(10816)
        End Function

        Public Function ReadNextMessage() As String
            Dim message As String = Nothing
            ' Only the offline check throws. Failures during the send or the wait are caught
            ' below, and the method then returns Nothing.
            If Not IsConnected Then Throw New Exception(StringTable.ReadString(17088))
            Try
                ' clear the log so we only get response data
                ClearResponses()
                SendRaw(StringTable.ReadString(17141))
                message = WaitForMessage(ResourceReader.ReadInt32(10820))
            Catch ex As Exception
            End Try
            Return message
        End Function

        Public Function SendRaw(data As String) As Boolean
            ' Precondition: a connection must be attached. With _connection still Nothing, this
            ' line throws a NullReferenceException.
            Return _connection.Send(data)
        End Function

        ' waits for data to be received
        Public Function WaitForMessage(Optional timeoutMs As Integer = 2000) As String
            ' A one-shot timer sets this event when timeoutMs runs out. The loop keeps checking
            ' the queue between short waits on the event, so a reply that arrives before the
            ' deadline is returned at once.
            Dim signal As Threading.AutoResetEvent = New Threading.AutoResetEvent(ResourceReader.ReadInt32(10824) <> 0)
            Dim timer As Threading.Timer = New Threading.Timer(AddressOf OnTimeout, signal, timeoutMs, ResourceReader.ReadInt32(10828))
            While _responses.Count = 0
                ' Once the timer has fired, the event is set and the wait returns Nothing. The
                ' timer is disposed on both exit paths, so it does not go on firing after the
                ' caller has returned.
                If signal.WaitOne(ResourceReader.ReadInt32(10832), ResourceReader.ReadInt32(10836) <> 0) Then
                    timer.Dispose()
                    Return Nothing
                End If
            End While
            timer.Dispose()
            ' The dequeue takes the same lock as EnqueueResponse and ClearResponses, because the
            ' receive side may be changing the queue at the same moment.
            SyncLock _responses
                Return _responses.Dequeue
            End SyncLock
        End Function

        ''' <summary>
        ''' Timer callback. The state is the event that WaitForMessage passed in, and setting it
        ''' ends that wait.
        ''' </summary>
        Private Sub OnTimeout(state As Object)
            Dim signal As Threading.AutoResetEvent = TryCast(state, Threading.AutoResetEvent)
            If signal IsNot Nothing Then
                signal.Set()
            End If
        End Sub

        ''' <summary>
        ''' Only disconnects are acted on. The message is logged according to the link type, with
        ''' the port name for serial and the IP for Ethernet, and then ConnectionStateChanged is
        ''' raised, always with False.
        ''' </summary>
        Private Sub OnConnectionStatusChanged(connection As ByteStreamIO, connected As Boolean)
            If Not connected Then
                If TypeOf connection Is SerialConnection Then
                    Logger.Log(CType(ResourceReader.ReadInt32(10840), Logger.LogLevel), StringTable.ReadString(17160), CType(connection, SerialConnection).PortName, If(Not connected, StringTable.ReadString(17211), StringTable.ReadString(17226)))
                ElseIf TypeOf connection Is EthernetConnection Then
                    Logger.Log(CType(ResourceReader.ReadInt32(10856), Logger.LogLevel), StringTable.ReadString(17160), CType(connection, EthernetConnection).IP, If(connected, StringTable.ReadString(17226), StringTable.ReadString(17211)))
                Else
                    Logger.Log(CType(ResourceReader.ReadInt32(10872), Logger.LogLevel), StringTable.ReadString(17239), If(connected, StringTable.ReadString(17226), StringTable.ReadString(17211)))
                End If
                RaiseEvent ConnectionStateChanged(Me, connected)
            End If
        End Sub

        ''' <summary>
        ''' Parsing errors are caught and logged here, so an exception never goes back into the
        ''' link's DataRx raiser.
        ''' </summary>
        Private Sub OnDataReceived(connection As ByteStreamIO, data() As Byte, length As Integer)
            Try
                ProcessData(data, length)
            Catch ex As Exception
                Logger.Log(CType(ResourceReader.ReadInt32(10884), Logger.LogLevel), StringTable.ReadString(17288), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' A byte-by-byte state machine. One marker byte queues any open reply and opens a new one,
        ''' while another queues it and closes it. Terminator bytes either join the open reply or
        ''' finish the pending JSON. Bytes in the ordinary range go to the open reply if there is
        ''' one, and otherwise to the JSON builder.
        ''' </summary>
        Private Sub ProcessData(data() As Byte, length As Integer)
            For index As Integer = ResourceReader.ReadInt32(10900) To length - ResourceReader.ReadInt32(10896) Step ResourceReader.ReadInt32(10936)
                Dim value As Byte = data(index)
                ' Every incoming byte goes into the rolling log buffer, including marker bytes, so
                ' that a later Flush dumps exactly what was on the wire.
                _logWriter.Append(value)
                Select Case value
                    Case ResourceReader.ReadInt32(10904)
                        If _responseBuilder IsNot Nothing Then EnqueueResponse(_responseBuilder.ToString)
                        _responseBuilder = New System.Text.StringBuilder()
                    Case ResourceReader.ReadInt32(10908)
                        If _responseBuilder IsNot Nothing Then EnqueueResponse(_responseBuilder.ToString)
                        _responseBuilder = Nothing
                    ' With no reply open, a terminator marks the end of stray JSON. _lastJson
                    ' keeps that text after the builder is cleared.
                    Case ResourceReader.ReadInt32(10912), ResourceReader.ReadInt32(10916)
                        If _responseBuilder IsNot Nothing Then
                            _responseBuilder.Append(Convert.ToChar(value))
                        ElseIf _jsonBuilder IsNot Nothing Then
                            _lastJson = _jsonBuilder.ToString
                            _jsonBuilder = Nothing
                            ProcessJson(_lastJson)
                        End If
                    Case ResourceReader.ReadInt32(10920)
                        If _multiline Then
                            ' In multiline mode this byte starts a new reply when it is the first
                            ' byte of the received chunk or no reply is open. Anywhere else it is
                            ' kept as part of the current reply.
                            If index = 0 OrElse _responseBuilder Is Nothing Then
                                If _responseBuilder IsNot Nothing Then EnqueueResponse(_responseBuilder.ToString)
                                _responseBuilder = New System.Text.StringBuilder()
                            End If
                            _responseBuilder.Append(Convert.ToChar(value))
                        Else
                            ' With no reply open, this byte opens one.
                            If _responseBuilder Is Nothing Then _responseBuilder = New System.Text.StringBuilder()
                            _responseBuilder.Append(Convert.ToChar(value))
                        End If
                    Case ResourceReader.ReadInt32(10924)
                        ' In multiline mode this byte closes a line. It is appended first, and
                        ' then the line is queued as its own reply, so a multi-line answer becomes
                        ' one queue entry for each line.
                        If _multiline Then
                            _responseBuilder.Append(Convert.ToChar(value))
                            EnqueueResponse(_responseBuilder.ToString)
                            _responseBuilder = Nothing
                        Else
                            _responseBuilder.Append(Convert.ToChar(value))
                        End If
                    Case ResourceReader.ReadInt32(10928) To ResourceReader.ReadInt32(10932)
                        If _responseBuilder IsNot Nothing Then
                            _responseBuilder.Append(Convert.ToChar(value))
                        Else
                            If _jsonBuilder Is Nothing Then _jsonBuilder = New System.Text.StringBuilder()
                            _jsonBuilder.Append(Convert.ToChar(value))
                        End If
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Runs before each request, so any stale replies still in the queue cannot be taken as the
        ''' answer to the new command.
        ''' </summary>
        Private Sub ClearResponses()
            SyncLock _responses
                _responses.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' For example, if the queue is already full as [A, B], queuing C drops A and leaves [B,
        ''' C].
        ''' </summary>
        Private Sub EnqueueResponse(response As String)
            Logger.Log(CType(ResourceReader.ReadInt32(10940), Logger.LogLevel), StringTable.ReadString(17381), response)
            ' The queue is bounded: at capacity the oldest reply is dropped to make room for the
            ' new one. The caller's thread clears and dequeues it too, so each change holds its lock.
            SyncLock _responses
                If _responses.Count >= ResourceReader.ReadInt32(10952) Then
                    _responses.Dequeue()
                End If
                _responses.Enqueue(response)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Text shorter than a set length is logged and the byte log is flushed to disk. Longer
        ''' text is checked for a known prefix, and if it has that prefix but is still too short for
        ''' the full form, it is logged and dropped.
        ''' </summary>
        Private Sub ProcessJson(json As String)
            If json.Length < ResourceReader.ReadInt32(10956) Then
                Logger.Log(CType(ResourceReader.ReadInt32(10960), Logger.LogLevel), StringTable.ReadString(17410), json.Trim())
                _logWriter.Flush()
            ElseIf String.Compare(json.Substring(ResourceReader.ReadInt32(10972), ResourceReader.ReadInt32(10976)), StringTable.ReadString(17477), ResourceReader.ReadInt32(10980) <> 0) = 0 Then
                If json.Length < ResourceReader.ReadInt32(10984) Then
                    Logger.Log(CType(ResourceReader.ReadInt32(10988), Logger.LogLevel), StringTable.ReadString(17490), json.Trim())
                    Return
                End If
                Dim dataLength As Integer = String.Compare(json.Substring(ResourceReader.ReadInt32(11000), ResourceReader.ReadInt32(11004)), StringTable.ReadString(17555), ResourceReader.ReadInt32(11008) <> 0)
            End If
        End Sub

        ''' <summary>
        ''' A rolling byte buffer that keeps only the most recent traffic. It can write that traffic
        ''' to a dated file as a hex and ASCII dump.
        ''' </summary>
        Public NotInheritable Class LogWriter
            Private Const FLUSH_DELAY_MS As Integer = 5 * 1000

            Private _buffer As New Queue(Of Byte)

            Public Sub Append(value As Byte)
                ' Old bytes are removed before the new byte is added, so after each Append the
                ' buffer holds at most one byte more than the limit.
                While _buffer.Count > ResourceReader.ReadInt32(11696)
                    _buffer.Dequeue()
                End While
                _buffer.Enqueue(value)
            End Sub

            ''' <summary>
            ''' Copies the buffer into an array and gives the file writing to the thread pool. The
            ''' receive path never waits on disk I/O, and later Appends cannot change the copy.
            ''' </summary>
            Public Sub Flush()
                Dim data As Byte() = New Byte(_buffer.Count - ResourceReader.ReadInt32(11700) + ResourceReader.ReadInt32(11704) - 1) {}
                _buffer.CopyTo(data, ResourceReader.ReadInt32(11708))
                Threading.ThreadPool.QueueUserWorkItem(AddressOf WriteLog, data)
            End Sub

            ''' <summary>
            ''' Builds the dump a fixed number of bytes per line. Each line has hex values, a
            ''' separator and an ASCII column, where printable bytes appear as themselves and all
            ''' others as a placeholder.
            ''' </summary>
            Private Sub WriteLog(state As Object)
                Dim data As Byte() = TryCast(state, Byte())
                If data IsNot Nothing Then
                    Try
                        Dim logPath As String = StringTable.ReadString(19105)
                        Dim logDirectory As String = StringTable.ReadString(19112)
                        Dim timestamp As Date = Date.Now
                        Dim fileName As String = String.Concat(logDirectory, StringTable.ReadString(4734), timestamp.ToString(StringTable.ReadString(15002)), StringTable.ReadString(19131))
                        Dim text As String = ""
                        Dim hexLine As String = ""
                        Dim asciiLine As String = ""
                        text = String.Concat(text, StringTable.ReadString(19140), timestamp.ToString(StringTable.ReadString(19211)), StringTable.ReadString(19266))
                        For index As Integer = ResourceReader.ReadInt32(11716) To data.Length - ResourceReader.ReadInt32(11712) Step ResourceReader.ReadInt32(11772)
                            If index Mod ResourceReader.ReadInt32(11720) = ResourceReader.ReadInt32(11724) And index > ResourceReader.ReadInt32(11728) Then
                                text = String.Concat(text, hexLine, StringTable.ReadString(3892), asciiLine, StringTable.ReadString(14825))
                                hexLine = ""
                                asciiLine = ""
                            End If
                            Dim value As Byte = data(index)
                            hexLine = hexLine & value.ToString(StringTable.ReadString(12592)) & StringTable.ReadString(4734)
                            If If(ResourceReader.ReadInt32(11756) > value, 1, 0) = ResourceReader.ReadInt32(11760) And If(value > ResourceReader.ReadInt32(11764), 1, 0) = ResourceReader.ReadInt32(11768) Then
                                asciiLine = asciiLine & CStr(Convert.ToChar(value))
                            Else
                                asciiLine = asciiLine & StringTable.ReadString(9668)
                            End If
                        Next
                        ' The last hex line may be short, so it is padded to full width to keep
                        ' its ASCII column lined up with the lines above.
                        hexLine = hexLine.PadRight(ResourceReader.ReadInt32(11776), ChrW(ResourceReader.ReadInt32(11780)))
                        text = String.Concat(text, hexLine, StringTable.ReadString(3892), asciiLine, StringTable.ReadString(14825))
                        ' Makes sure the directory string ends with its separator before the file
                        ' name is added, and creates the directory if it does not exist.
                        If Not logPath.EndsWith(StringTable.ReadString(19416)) Then
                            logPath = logPath & StringTable.ReadString(19416)
                        End If
                        If Not Directory.Exists(logPath) Then
                            Directory.CreateDirectory(logPath)
                        End If
                        ' A Static local in an instance method exists once for each LogWriter.
                        ' Writes queued by overlapping Flush calls therefore append to the file
                        ' one at a time.
                        Static logLock As Object = New Object()
                        SyncLock logLock
                            File.AppendAllText(logPath & fileName, text)
                        End SyncLock
                    Catch ex As Exception
                        ' File errors are only logged. The dump is lost, but the thread-pool
                        ' thread does not throw.
                        Logger.Log(CType(ResourceReader.ReadInt32(11828), Logger.LogLevel), StringTable.ReadString(19419) & ex.Message, New Object(ResourceReader.ReadInt32(11832) - 1) {})
                    End Try
                End If
            End Sub
        End Class

        Private NotInheritable Class LogSettings
            <JsonProperty("rfid.log.enabled")>
            Public LogEnabled As String

            ''' <summary>
            ''' Json.NET uses this parameterless constructor when it reads a reply in IsLogEnabled.
            ''' </summary>
            Public Sub New()
            End Sub

            Public Sub New(enabled As Boolean)
                ' Stores the setting as one of two strings, not as a Boolean. IsLogEnabled
                ' compares the reply with the string used here for True.
                LogEnabled = CStr(IIf(enabled, StringTable.ReadString(17069), StringTable.ReadString(19518)))
            End Sub
        End Class

        Private NotInheritable Class LogClearSettings
            <JsonProperty("rfid.log.clear")>
            Public Const LogClearValue As String = ""
        End Class

        ''' <summary>
        ''' Used both as the request, sent with UniqueId left as Nothing, and as the shape the reply
        ''' is read into.
        ''' </summary>
        Private NotInheritable Class DeviceInfo2
            <JsonProperty("device.unique_id")>
            Public UniqueId As String
        End Class

        ''' <summary>
        ''' The sender is the reader that raised the event. From OnConnectionStatusChanged the flag
        ''' is always False.
        ''' </summary>
        Public Delegate Sub ConnectionStateChangedHandler(sender As RfidReader, IsConnected As Boolean)
    End Class
End Namespace
