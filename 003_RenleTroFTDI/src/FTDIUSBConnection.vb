Imports RenleTro.Communications

''' <summary>An FTDI USB serial device, opened by its serial number, as a byte stream.</summary>
Public Class FTDIUSBConnection
    Inherits ByteStreamIO

    ''' <summary>
    ''' Owned by this connection: it is created with it and disposed in Dispose.
    ''' </summary>
    Private ReadOnly mPort As New FTDIUSBPort()
    Private mSerialNumber As String
    ''' <summary>
    ''' The line settings default to 115200 baud, 8 data bits, no parity and one stop bit until a
    ''' constructor or Connect overload replaces them.
    ''' </summary>
    Private mBaudRate As Integer = 115200
    Private mDataBits As FTDI.Data_Bits = FTDI.Data_Bits.BITS_8
    Private mParity As FTDI.Parity = FTDI.Parity.NONE
    Private mStopBits As FTDI.Stop_Bits = FTDI.Stop_Bits.STOP_BITS_1

    Public Sub New()
        ' Hooked up here so the five-argument constructor, which calls Me.New, gets the handler
        ' too.
        AddHandler mPort.DataReceived, AddressOf OnPortDataReceived
    End Sub

    Public Sub New(SerialNumber As String, BaudRate As Integer, DataBits As FTDI.Data_Bits, Parity As FTDI.Parity, StopBits As FTDI.Stop_Bits)
        Me.New()
        mSerialNumber = SerialNumber
        mBaudRate = BaudRate
        mDataBits = DataBits
        mParity = Parity
        mStopBits = StopBits
    End Sub

    Public ReadOnly Property Port As FTDIUSBPort
        Get
            Return mPort
        End Get
    End Property

    Public Overrides ReadOnly Property IsConnected As Boolean
        Get
            Return mPort.IsConnected
        End Get
    End Property

    ''' <summary>The line rate; set on an open port, it is applied at once.</summary>
    Public Overrides Property BaudRate As Integer
        Get
            Return mBaudRate
        End Get
        Set(value As Integer)
            mBaudRate = value
            ' On a closed port the rate is only stored; Connect sends it when the port opens.
            If mPort.IsConnected Then mPort.SetBaudRate(value)
        End Set
    End Property

    Public Overloads Function Connect(SerialNumber As String, BaudRate As Integer, DataBits As FTDI.Data_Bits, Parity As FTDI.Parity, StopBits As FTDI.Stop_Bits) As Boolean
        mSerialNumber = SerialNumber
        mBaudRate = BaudRate
        mDataBits = DataBits
        mParity = Parity
        mStopBits = StopBits
        ' If the port is already open, Connect returns True at once, so these new values are
        ' stored but not sent until the next reconnect (apart from BaudRate's setter).
        Return Connect()
    End Function

    Public Overrides Function Connect() As Boolean
        If mPort.IsConnected Then Return True
        mPort.Connect(mSerialNumber)
        If Not mPort.IsConnected Then Return False
        ' The line settings go out before ConnectionStatusChanged is raised, so listeners get a
        ' port that is already configured.
        mPort.SetBaudRate(mBaudRate)
        mPort.SetDataCharacteristics(mDataBits, mStopBits, mParity)
        mPort.SetFlowControl(FTDI.Flow_Control.NONE, 0, 0)
        OnConnectionStatusChanged(True)
        Return True
    End Function

    Public Overrides Sub Disconnect()
        If Not mPort.IsConnected Then Return
        mPort.Disconnect()
        OnConnectionStatusChanged(False)
    End Sub

    Public Overrides Function Write(data As Byte(), count As Integer) As Boolean
        If Not mPort.IsConnected Then Return False
        mPort.Write(data, 0, count)
        ' Success is judged by the port's LastStatusCode after the write.
        Return mPort.LastStatusCode = FTDI.StatusCode.OK
    End Function

    ''' <summary>Entry Index of the driver's device list, or False with Device left as it was.</summary>
    Public Shared Function GetConnectedDevices(Index As UInteger, ByRef Device As FTDI.DeviceInfo) As Boolean
        Dim devices As List(Of FTDI.DeviceInfo) = Nothing
        ' OrElse skips the count test when GetDeviceList fails, so a list that was never built is
        ' not touched.
        If Not FTDIUSBPort.GetDeviceList(devices) OrElse Index >= devices.Count Then Return False
        Device = devices(CInt(Index))
        Return True
    End Function

    ''' <summary>Received bytes are taken from the port only while someone listens for them, so a direct Port.Read still finds them.</summary>
    Private Sub OnPortDataReceived(sender As FTDIUSBPort, RxBytes As UInteger)
        If Not HasDataListeners Then Return
        ' The buffer is sized from RxBytes; 0 gives an empty array, Read returns 0 and no event is
        ' raised.
        Dim buffer(CInt(RxBytes) - 1) As Byte
        Dim count = mPort.Read(buffer, 0, buffer.Length)
        ' Read may return fewer bytes than were announced, so only count bytes are passed on.
        If count > 0 Then OnDataReceived(buffer, count)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Disconnect raises ConnectionStatusChanged(False) if the port was still open, before the
        ' port is disposed.
        If disposing Then
            Disconnect()
            mPort.Dispose()
        End If
    End Sub
End Class
