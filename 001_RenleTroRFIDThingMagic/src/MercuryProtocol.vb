Imports RenleTro.Communications

Public Class MercuryProtocol : Implements IDisposable
    Private mConnector As ByteStreamIO
    Private mRxBuffer() As Byte
    Private mRxQueue As RenleTro.Utility.BlockingQueue(Of MercuryFrame)
    Private mRxPayload As RxPayloadEvent

#Region "Constructors/Destructors"
    Public Sub New()
        ' That single zero byte is placed ahead of the first received chunk. Parse drops
        ' everything before the first &HFF, so it never reaches a frame.
        ReDim mRxBuffer(0)     ' Serial connection requires this array have at least one element so we can read one byte at a time.
        mRxQueue = New RenleTro.Utility.BlockingQueue(Of MercuryFrame)()
        mRxPayload = New RxPayloadEvent()
    End Sub

    Private disposedValue As Boolean        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose anything that needs to be disposed.
                If mConnector IsNot Nothing Then
                    mConnector.Dispose()
                End If
            End If

            ' no ummanaged resources yet.
        End If
        ' This is set even when disposing is False, so a second call does nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose( disposing ) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Connection Properties"
    Public ReadOnly Property IsConnected() As Boolean
        Get
            If mConnector Is Nothing Then
                Return False
            Else
                Return mConnector.IsConnected
            End If
        End Get
    End Property
#End Region

#Region "Connection Methods"
    Public Sub Connect(ByVal Connector As ByteStreamIO)
        ' Discards any partial frame left over from a previous link.
        ReDim mRxBuffer(0)

        mConnector = Connector

        ' Only this connector is subscribed here. ConnectEthernet and ConnectSerial call
        ' Disconnect first, so a previous connector stops feeding OnDataReceived.
        AddHandler mConnector.DataRxEvent, AddressOf OnDataReceived

        ' If we're not already connected, then try to connect.
        If Not mConnector.IsConnected Then
            mConnector.Connect()
        End If
    End Sub

    Public Sub ConnectEthernet(ByVal IPAddress As String, Optional ByVal Port As Integer = 4000)
        ' Disconnect current connection (if any).
        Disconnect()
        ' Connect to new Source.
        Connect(New EthernetConnection(IPAddress, Port))
    End Sub

    Public Sub ConnectSerial(ByVal ComPort As String, ByVal BaudRate As Integer, Optional ByVal Parity As System.IO.Ports.Parity = System.IO.Ports.Parity.None, Optional ByVal DataBits As Integer = 8, Optional ByVal StopBits As System.IO.Ports.StopBits = System.IO.Ports.StopBits.One)
        ' Disconnect current connection (if any).
        Disconnect()
        ' Connect to new Source.
        Connect(New SerialConnection(ComPort, BaudRate, Parity, DataBits, StopBits))
    End Sub

    Public Sub Disconnect()
        If mConnector IsNot Nothing Then
            RemoveHandler mConnector.DataRxEvent, AddressOf OnDataReceived

            mConnector.Disconnect()
        End If
    End Sub

    ''' <summary>Discards every received byte and frame not yet taken; the link stays open.</summary>
    Public Sub Reset()
        ReDim mRxBuffer(0)
        Dim Frame As MercuryFrame = Nothing
        While mRxQueue.Dequeue(Frame, 0)
        End While
    End Sub

    Public Sub SetBaudRate(ByVal BaudRate As Integer)
        ' Requires a prior Connect. With no connector this line throws.
        mConnector.BaudRate = BaudRate
    End Sub
#End Region

#Region "TX/RX Methods"
    ''' <summary>
    ''' Transmit the CmdFrame specified.
    ''' </summary>
    ''' <param name="Frame">CmdFrame to transmit</param>
    ''' <returns>False if an error occurred, True upon a succesful transmission</returns>
    Public Function TxCommand(ByVal Frame As MercuryCmdFrame) As Boolean
        ' Any exception is swallowed and reported as False. That includes a Nothing Frame or
        ' having no connector.
        Try
            mRxPayload.[Event].Reset()

            Dim CmdFrame As MercuryCmdFrame = New MercuryCmdFrame(Frame)

            DisplayFrame("TX", CmdFrame)

            Dim Bytes() As Byte = CmdFrame.GetFrameBytes()

            Return mConnector.Write(Bytes, Bytes.Length)
        Catch Ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Waits for Receipt of an RspFrame or until a timeout occurs.
    ''' </summary>
    ''' <param name="Timeout">Maximum number of milliseconds to wait before giving up.  -1 means infinite.  (Default)</param>
    ''' <returns>Upon successful receipt, the RspFrame received.  Otherwise, Nothing.</returns>
    Public Function RxResponse(Optional ByVal Timeout As Integer = -1) As MercuryFrame
        Dim Frame As MercuryFrame = Nothing

        ' Returns Nothing when Dequeue yields no frame within Timeout.
        If mRxQueue.Dequeue(Frame, Timeout) = True Then
            Return Frame
        End If

        Return Nothing
    End Function

    Private Sub OnDataReceived(ByVal Connector As ByteStreamIO, ByVal Buffer() As Byte, ByVal Count As Integer)
        Dim Bytes() As Byte

        ' Leftover bytes from earlier chunks come first, so a frame split across events is parsed
        ' once its tail arrives.
        Bytes = RenleTro.Utility.ArrayEx.Concat(Of Byte)(mRxBuffer, mRxBuffer.Length, Buffer, Count)

        While Bytes.Length > Mercury.mnMinimumMsgLen
            ' Each success removes that frame from Bytes through ByRef. A failure means an
            ' incomplete or unreadable frame. Bytes then keeps what remains, possibly with its
            ' lead-in bytes already trimmed.
            Dim nFrame As MercuryFrame = MercuryFrame.TryParse(Bytes, True)

            If nFrame Is Nothing Then
                Exit While
            Else
                DisplayFrame("RX", nFrame)

                mRxQueue.Enqueue(nFrame)
            End If
        End While

        ' Unparsed bytes wait here for the next chunk.
        mRxBuffer = Bytes
    End Sub
#End Region

#Region " Class: RxPayloadEvent "
    Public Class RxPayloadEvent
        Public [Event] As New System.Threading.ManualResetEvent(False)
        Public RxFrame As MercuryFrame

        Public Sub New()
            RxFrame = Nothing
        End Sub

        Public Sub [Set](ByVal RxFrame As MercuryFrame)
            Me.RxFrame = RxFrame

            Me.[Event].Set()
        End Sub
    End Class
#End Region

#Region "Debug"
    Private Shared Sub DisplayFrame(ByVal Tag As String, ByVal Frame As MercuryFrame)
        ' No debugging yet.
    End Sub
#End Region

End Class
