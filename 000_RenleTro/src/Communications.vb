Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Threading

Namespace Communications

    ''' <summary>
    ''' StreamConnection raises this with a fresh array for each chunk, and count equals that
    ''' array's length.
    ''' </summary>
    Public Delegate Sub DataRxHandler(sender As ByteStreamIO, data As Byte(), count As Integer)
    Public Delegate Sub ConnectionStatusChangedHandler(sender As ByteStreamIO, connected As Boolean)

    ''' <summary>A two-way byte link; received chunks are raised on a background thread.</summary>
    Public MustInherit Class ByteStreamIO : Implements IDisposable

        ''' <summary>
        ''' StreamConnection raises this on its reader thread, so handlers run at the same time as
        ''' code on the caller's thread.
        ''' </summary>
        Public Event DataRxEvent As DataRxHandler
        Public Event ConnectionStatusChanged As ConnectionStatusChangedHandler

        ''' <summary>The same event as DataRxEvent.</summary>
        Public Custom Event DataRx As DataRxHandler
            AddHandler(value As DataRxHandler)
                ' DataRx keeps no handler list of its own: adding, removing and raising all go to
                ' DataRxEvent, so both names share one set of subscribers.
                AddHandler DataRxEvent, value
            End AddHandler
            RemoveHandler(value As DataRxHandler)
                RemoveHandler DataRxEvent, value
            End RemoveHandler
            RaiseEvent(sender As ByteStreamIO, data As Byte(), count As Integer)
                RaiseEvent DataRxEvent(sender, data, count)
            End RaiseEvent
        End Event

        Public MustOverride ReadOnly Property IsConnected As Boolean
        Public MustOverride Function Connect() As Boolean
        Public MustOverride Sub Disconnect()
        Public MustOverride Function Write(data As Byte(), count As Integer) As Boolean

        ''' <summary>Line rate; 0 where the link has none.</summary>
        Public Overridable Property BaudRate As Integer

        ''' <summary>True while a handler listens for received data.</summary>
        Protected ReadOnly Property HasDataListeners As Boolean
            Get
                ' DataRxEventEvent is the hidden field that VB generates for the DataRxEvent
                ' event. Handlers added through DataRx are counted too, because DataRx forwards to
                ' that event.
                Return DataRxEventEvent IsNot Nothing
            End Get
        End Property

        Public Function Send(text As String) As Boolean
            ' ASCII gives one byte per character, so bytes.Length equals the text length, and
            ' characters outside ASCII go out as '?'.
            Dim bytes = System.Text.Encoding.ASCII.GetBytes(text)
            Return Write(bytes, bytes.Length)
        End Function

        Protected Sub OnDataReceived(data As Byte(), count As Integer)
            ' Handlers run on the thread that calls this; for StreamConnection that is the reader
            ' thread.
            RaiseEvent DataRxEvent(Me, data, count)
        End Sub

        Protected Sub OnConnectionStatusChanged(connected As Boolean)
            RaiseEvent ConnectionStatusChanged(Me, connected)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing disconnects. For stream connections this also stops the reader thread and
            ' may raise ConnectionStatusChanged(False).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If disposing Then Disconnect()
        End Sub
    End Class

    ''' <summary>A link read by a background thread from a stream until it ends or fails.</summary>
    Public MustInherit Class StreamConnection : Inherits ByteStreamIO
        Private mReader As Thread
        ''' <summary>
        ''' Tells ReadLoop that the link is being closed on purpose, so the loop ends quietly and
        ''' leaves the status event to Disconnect.
        ''' </summary>
        Private mStopping As Boolean

        Protected Sub StartReading(stream As IO.Stream)
            ' Cleared before the thread starts, so an earlier Disconnect does not end the new loop
            ' after its first read. The thread is a background thread and does not keep the
            ' process alive.
            mStopping = False
            mReader = New Thread(Sub() ReadLoop(stream)) With {.IsBackground = True, .Name = Me.GetType().Name}
            mReader.Start()
        End Sub

        Private Sub ReadLoop(stream As IO.Stream)
            ' One 4 KB buffer is reused for every read. Each chunk is copied out before it is
            ' raised, so handlers may keep the array they receive.
            Dim buffer(4095) As Byte
            Do
                Dim n As Integer
                Try
                    n = stream.Read(buffer, 0, buffer.Length)
                Catch ex As TimeoutException
                    ' A TimeoutException comes from the 100 ms ReadTimeout set on serial ports
                    ' when no data arrives. Continue Do jumps to the Loop Until test, so mStopping
                    ' is checked and silence is not taken as a lost link.
                    Continue Do
                Catch ex As Exception
                    ' Any other read failure, such as a stream closed by CloseLink, is treated as
                    ' the end of the data.
                    n = 0
                End Try
                If n <= 0 Then Exit Do
                Dim chunk(n - 1) As Byte
                System.Buffer.BlockCopy(buffer, 0, chunk, 0, n)
                ' A failing handler is logged and reading carries on, so one bad subscriber does
                ' not end the link.
                Try
                    OnDataReceived(chunk, n)
                Catch ex As Exception
                    Logger.Log(Logger.LogLevel.Error, "Receive handler failed: {0}", ex.Message)
                End Try
            Loop Until mStopping
            ' The loop ended without Disconnect, for example because the remote side closed or the
            ' port failed. The link then closes itself and reports it; during Disconnect that
            ' method raises the event instead, so the event fires once.
            If Not mStopping Then
                CloseLink()
                OnConnectionStatusChanged(False)
            End If
        End Sub

        Protected MustOverride Sub CloseLink()

        Public Overrides Sub Disconnect()
            ' Read before CloseLink, which makes IsConnected False; read afterwards, the status
            ' event below would never fire.
            Dim wasConnected = IsConnected
            ' Set before closing, so the reader, woken by the closed stream, sees it and skips its
            ' own status event.
            mStopping = True
            CloseLink()
            Dim t = mReader
            ' There is no join when Disconnect runs on the reader thread itself, for example from
            ' a DataRx handler, since a thread cannot wait for itself. Otherwise it waits at most
            ' 1 s.
            If t IsNot Nothing AndAlso t IsNot Thread.CurrentThread Then t.Join(1000)
            mReader = Nothing
            If wasConnected Then OnConnectionStatusChanged(False)
        End Sub
    End Class

    ''' <summary>A serial port link. Received bytes are read by its own thread (Mono raises no DataReceived).</summary>
    Public Class SerialConnection : Inherits StreamConnection
        Private ReadOnly mPort As SerialPort

        Public Sub New(portName As String, baudRate As Integer, parity As Parity, dataBits As Integer, stopBits As StopBits,
                       Optional handshake As Handshake = Handshake.None)
            ' The 100 ms ReadTimeout makes idle reads end with TimeoutException, so ReadLoop can
            ' notice a stop request.
            mPort = New SerialPort(portName, baudRate, parity, dataBits, stopBits) With {.Handshake = handshake, .ReadTimeout = 100}
        End Sub

        Public ReadOnly Property PortName As String
            Get
                Return mPort.PortName
            End Get
        End Property

        Public Overrides Property BaudRate As Integer
            Get
                Return mPort.BaudRate
            End Get
            Set(value As Integer)
                mPort.BaudRate = value
            End Set
        End Property

        Public Overrides ReadOnly Property IsConnected As Boolean
            Get
                Return mPort.IsOpen
            End Get
        End Property

        Public Overrides Function Connect() As Boolean
            Try
                ' A port that is already open is not opened again; False comes only when Open
                ' throws.
                If Not mPort.IsOpen Then mPort.Open()
            Catch ex As Exception
                Logger.Log(Logger.LogLevel.Error, "Cannot open {0}: {1}", mPort.PortName, ex.Message)
                Return False
            End Try
            ' ReadLoop reads the port's BaseStream directly, so received bytes arrive through
            ' DataRx.
            StartReading(mPort.BaseStream)
            OnConnectionStatusChanged(True)
            Return True
        End Function

        Protected Overrides Sub CloseLink()
            ' Errors from Close are swallowed so that Disconnect and ReadLoop can always finish.
            Try
                mPort.Close()
            Catch
            End Try
        End Sub

        Public Overrides Function Write(data As Byte(), count As Integer) As Boolean
            Try
                ' Any failure, including a write to a closed port, gives False instead of an
                ' exception.
                mPort.Write(data, 0, count)
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class

    ''' <summary>A TCP client link.</summary>
    Public Class EthernetConnection : Inherits StreamConnection
        Private ReadOnly mIP As String
        Private ReadOnly mPort As Integer
        Private mClient As TcpClient
        Private mStream As NetworkStream

        Public Sub New(ip As String, port As Integer)
            mIP = ip
            mPort = port
        End Sub

        Public ReadOnly Property IP As String
            Get
                Return mIP
            End Get
        End Property

        Public Overrides ReadOnly Property IsConnected As Boolean
            Get
                ' Copied to a local because CloseLink on another thread may clear mClient between
                ' the null test and the Connected test.
                Dim c = mClient
                Return c IsNot Nothing AndAlso c.Connected
            End Get
        End Property

        Public Overrides Function Connect() As Boolean
            ' An existing connection counts as success and no second reader is started.
            If IsConnected Then Return True
            Try
                Dim client As New TcpClient()
                ' The 3 s wait limits how long connecting can take. A timed-out attempt closes the
                ' client and returns False without logging.
                Dim pending = client.BeginConnect(mIP, mPort, Nothing, Nothing)
                If Not pending.AsyncWaitHandle.WaitOne(3000) Then
                    client.Close()
                    Return False
                End If
                client.EndConnect(pending)
                ' NoDelay sends small writes at once instead of holding them back for coalescing
                ' (Nagle's algorithm).
                client.NoDelay = True
                mClient = client
                mStream = client.GetStream()
            Catch ex As Exception
                Logger.Log(Logger.LogLevel.Error, "Cannot connect to {0}:{1}: {2}", mIP, mPort, ex.Message)
                Return False
            End Try
            ' Reading and the status event start only after mClient and mStream are set, so
            ' handlers already see IsConnected as True.
            StartReading(mStream)
            OnConnectionStatusChanged(True)
            Return True
        End Function

        Protected Overrides Sub CloseLink()
            Dim c = mClient
            ' Cleared before Close so IsConnected turns False at once, and a second CloseLink does
            ' nothing.
            mClient = Nothing
            If c IsNot Nothing Then c.Close()
        End Sub

        Public Overrides Function Write(data As Byte(), count As Integer) As Boolean
            Try
                ' Checked first so nothing is written to an mStream left over from a closed
                ' client.
                If Not IsConnected Then Return False
                mStream.Write(data, 0, count)
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
