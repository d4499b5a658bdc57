' Drives a Zebra label printer from a background worker thread. Callers queue label format
' strings, and the worker loop connects over Ethernet or serial, drains the queue, sends each
' format as raw data and reports the result through events. Connection settings come from the
' constructor or from SetCommPort and SetIPAddress. A non-empty IP address wins over a port name
' when choosing the transport. State changes are published through StatusChange, and link changes
' through ConnectionStatusChanged.
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.Threading
Imports App.Holders

''' <summary>
''' ThreadMain is overridden as the worker body, and ShutdownEvent from ThreadManager signals that
''' worker to finish.
''' </summary>
Public Class ZebraPrinterControl
    Inherits ThreadManager

    Private Const Baud_Fast As Integer = 250000
    ''' <summary>
    ''' Default baud rate for the one-argument SetCommPort overload.
    ''' </summary>
    Private Const Baud_Slow As Integer = 9600

    Private Const ThreadJoinLimit As Integer = 60000

    ''' <summary>
    ''' Kinds of work carried on mEventQueue. PrintLabel carries the label text, and PrinterError
    ''' carries a Boolean connected flag.
    ''' </summary>
    Public Enum CtrlEventId As Integer
        PrintLabel
        PrinterError


    End Enum

    Public Enum CtrlState As Integer
        Idle
        Initializing
        PrintingLabel
        Stopped
        Faulted
    End Enum

    ''' <summary>
    ''' One queued work item. Data is typed Object, so HandleEvent converts it according to EventId.
    ''' </summary>
    Public Class CtrlEvent

        Public Sub New(EventId As CtrlEventId)
            Me.New(EventId, Nothing)
        End Sub

        Public Sub New(EventId As CtrlEventId, Data As Object)
            Me.EventId = EventId
            Me.Data = Data
        End Sub

        Public EventId As CtrlEventId
        Public Data As Object

        ''' <summary>
        ''' Yields "PrintLabel" alone, or "PrintLabel Data: " followed by the label text when Data
        ''' is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim Val As String = EventId.ToString

            If (Data IsNot Nothing) Then
                Val &= " Data: " & Data.ToString
            End If

            Return Val
        End Function
    End Class

    Public Delegate Sub ConnectionStatusChangedDelegate(sender As ZebraPrinterControl, IsConnected As Boolean)
    Public Delegate Sub PrintQueueEmptyDelegate(sender As ZebraPrinterControl)
    Public Delegate Sub LabelPrintedDelegate(sender As ZebraPrinterControl, Status As Boolean, Reply As String)
    Public Delegate Sub StatusChangeDelegate(sender As ZebraPrinterControl, Status As CtrlState)

    Private mStateLock As New Object
    Private mConnectionThread As System.Threading.Thread
    Private mDisconnecting As Boolean = False
    Private mConnected As Boolean = False
    Private mInitializing As Boolean = False
    Private mZebraConnection As RfidReader
    Private mConfig As ZebraConfig
    Protected mIPAddress As String
    Protected mPortName As String
    Protected mBaudRate As Integer
    Private mPrinterUID As String
    Protected mCurrentState As CtrlState = CtrlState.Idle
    ''' <summary>
    ''' Bounded to 100 items in the constructor; producers add with Enqueue and the worker thread
    ''' removes with Dequeue.
    ''' </summary>
    Protected mEventQueue As Utility.BlockingQueue(Of CtrlEvent)
    Private mPrinterStatus As String = Nothing
    Private mQueue_Count As Integer = 0

    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    Public Event PrintQueueEmpty As PrintQueueEmptyDelegate
    Public Event LabelPrinted As LabelPrintedDelegate
    Public Event StatusChange As StatusChangeDelegate

    ''' <summary>
    ''' An IP address takes precedence, and the baud rate is copied only on the serial path. If both
    ''' IPAddress and PortName are empty, neither field is set, so every Connect attempt fails and
    ''' faults.
    ''' </summary>
    Public Sub New(Config As ZebraConfig)
        If (Not String.IsNullOrEmpty(Config.IPAddress)) Then
            mIPAddress = Config.IPAddress
            mPortName = Nothing
        ElseIf (Not String.IsNullOrEmpty(Config.PortName)) Then
            mIPAddress = Nothing
            mPortName = Config.PortName
            mBaudRate = Config.BaudRate
        End If

        mConfig = Config
        mEventQueue = New Utility.BlockingQueue(Of CtrlEvent)(100)
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "ZebraPrinterControl"
        End Get
    End Property

    ''' <summary>
    ''' Stays False until the first connect attempt has created the connection object.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            If (mZebraConnection IsNot Nothing) Then
                Return mZebraConnection.IsConnected
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the port name when no IP address is set; that is Nothing if neither is
    ''' configured.
    ''' </summary>
    Public ReadOnly Property PrinterAddress As String
        Get
            If (String.IsNullOrEmpty(mIPAddress)) Then
                Return mPortName
            Else
                Return mIPAddress
            End If
        End Get
    End Property

    Public ReadOnly Property PrinterUID As String
        Get
            Return mPrinterUID
        End Get
    End Property

    ''' <summary>
    ''' Only the port name and baud rate are stored. The framing used at connect time is fixed in
    ''' ConnectPrinter as no parity, 8 data bits and one stop bit. New values take effect at the
    ''' worker's next Connect.
    ''' </summary>
    Function SetCommPort(PortName As String, BaudRate As Integer, Parity As IO.Ports.Parity, DataBits As Integer, StopBits As IO.Ports.StopBits, Handshake As IO.Ports.Handshake) As Boolean
        ' The IP address is cleared so Connect takes the serial path, as SetIPAddress clears the
        ' port name.
        mIPAddress = Nothing
        mPortName = PortName
        mBaudRate = BaudRate
        Return True
    End Function

    Function SetCommPort(PortName As String, BaudRate As Integer) As Boolean
        Return Me.SetCommPort(PortName, BaudRate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One, IO.Ports.Handshake.None)
    End Function

    Function SetCommPort(PortName As String) As Boolean
        Return Me.SetCommPort(PortName, Baud_Slow, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One, IO.Ports.Handshake.None)
    End Function

    ''' <summary>
    ''' Clearing the port name makes the next Connect use Ethernet.
    ''' </summary>
    Public Sub SetIPAddress(IPAddress As String)
        mPortName = Nothing
        mIPAddress = IPAddress
    End Sub

    ''' <summary>
    ''' Fills the port name and baud rate from two reads on the link and returns True only when both
    ''' succeed. If the second read fails, the port name is reset so the caller never sees half a
    ''' result. When not connected, it returns False and leaves both outputs untouched.
    ''' </summary>
    Private Function GetConnectionInfo(Comm As RfidReader, ByRef sPortName As String, ByRef sBaudRate As String) As Boolean
        GetConnectionInfo = False
        If (Comm.IsConnected) Then
            If (Comm.TryDequeueMessage(sPortName)) Then
                If (Comm.TryReadTagData(sBaudRate)) Then
                    GetConnectionInfo = True
                Else
                    sPortName = Nothing
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Can be called from any thread; the worker wakes through the queue's NotEmptyEvent.
    ''' </summary>
    Public Sub SendLabelFormat(LabelFormat As String)
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.PrintLabel, LabelFormat))
    End Sub
    Public Function GetQueueCount() As Integer
        Return mQueue_Count
    End Function

    ''' <summary>
    ''' Each pass checks for shutdown, connects if needed, drains pending events, then waits up to
    ''' 100 on either handle. Shutdown sits at index 0 because WaitAny reports the lowest signalled
    ''' index, so a stop request wins over queued work.
    ''' </summary>
    Protected Overrides Sub ThreadMain()
        Dim CommPort As String = Nothing
        Dim [Handles]() As System.Threading.WaitHandle = New System.Threading.WaitHandle(1) {}
        Dim Quit As Boolean = False
        [Handles](0) = ShutdownEvent
        [Handles](1) = mEventQueue.NotEmptyEvent

        Dim result As Integer = 0

        Do

            Try
                ' A zero timeout makes this a poll, so the loop never blocks here.
                If (ShutdownEvent.WaitOne(0, False)) Then
                    ' Stop event
                    Quit = True
                Else

                    ' Exit Try jumps to the loop test, so shutdown is checked again before each
                    ' reconnect attempt. A failed Connect sleeps 1000, which paces retries.
                    If (IsConnected = False) Then
                        Connect()
                        Exit Try
                    End If

                    While (mEventQueue.IsEmpty = False)
                        ' Handle anything pending first
                        HandleEvent(mEventQueue.Dequeue)
                    End While

                    result = System.Threading.WaitHandle.WaitAny([Handles], 100, False)

                    ' Index 0 means shutdown; the next pass sees the event at the top and sets
                    ' Quit. A timeout simply starts another pass.
                    If (result = 0) Then

                    ElseIf (result = System.Threading.WaitHandle.WaitTimeout) Then

                    ElseIf (result = 1) Then
                        ' Data waiting
                        If (mZebraConnection.TryDequeueMessage(CommPort) = False) Then
                            ' The queued item is not dequeued here. After the disconnect, the next
                            ' pass reconnects and only then drains the queue.
                            SetState(CtrlState.Initializing)
                            Disconnect()
                        End If

                    End If

                End If

            Catch ex As Exception
                ' An exception ends only the current pass. The state becomes Faulted and the loop
                ' continues.
                SetState(CtrlState.Faulted)
                Logger.LogMsg(LogLevel.Error, "ThreadMain exception: {0}", ex.Message)
            End Try


        Loop Until (Quit = True)
        ' Runs once after shutdown so the link is released before the Stopped state is announced.
        Disconnect()
        SetState(CtrlState.Stopped)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so LabelPrinted and StatusChange handlers run there too.
    ''' </summary>
    Private Sub HandleEvent(Evt As CtrlEvent)
        Select Case Evt.EventId
            Case CtrlEventId.PrintLabel
                SetState(CtrlState.PrintingLabel)
                Dim sError As String = Nothing

                ' TryCast gives Nothing when Data is not a String.
                Dim Status As Boolean = SendPrintData(TryCast(Evt.Data, String), sError)


                ' Reply is the printer's answer from WaitForMessage after a successful send, or
                ' Nothing when the send failed.
                RaiseEvent LabelPrinted(Me, Status, sError)
            Case CtrlEventId.PrinterError
                SetState(CtrlState.Faulted)
                ReportConnectionFailure(CBool(Evt.Data))

        End Select
    End Sub

    ''' <summary>
    ''' The event fires before the field is updated, and only when the value differs. For example,
    ''' setting Faulted twice in a row raises StatusChange once.
    ''' </summary>
    Protected Sub SetState(NewState As CtrlState)
        If (mCurrentState <> NewState) Then ' Only fire the event if the state actually changes.
            RaiseEvent StatusChange(Me, NewState)
        End If

        mCurrentState = NewState
    End Sub

    ''' <summary>
    ''' Announces Initializing, then tries the IP address, then the port name. With neither set,
    ''' Connected stays False and the state becomes Faulted.
    ''' </summary>
    Private Sub Connect()
        Dim Connected As Boolean

        SetState(CtrlState.Initializing)
        Connected = False

        If (Not String.IsNullOrEmpty(mIPAddress)) Then
            Connected = ConnectPrinter(mIPAddress)
        ElseIf (Not String.IsNullOrEmpty(mPortName)) Then
            Connected = ConnectPrinter(mPortName, mBaudRate)
        End If

        If (Connected = False) Then
            SetState(CtrlState.Faulted)
            System.Threading.Thread.Sleep(1000)
        Else

            ' A successful connect call is checked again against the link itself; if the link is
            ' not up, it is torn down.
            If (IsConnected) Then
                mDisconnecting = False
                RaiseEvent ConnectionStatusChanged(Me, True)

                SetState(CtrlState.Idle)
            Else

                Disconnect()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The connection object is created once and reused, with any previous link detached before
    ''' reconnecting. The handler is attached only on creation. Ethernet always uses port 9100.
    ''' </summary>
    Private Function ConnectPrinter(IPAddress As String) As Boolean
        If (mZebraConnection Is Nothing) Then
            mZebraConnection = New RfidReader
            AddHandler mZebraConnection.ConnectionStateChanged, New RfidReader.ConnectionStateChangedHandler(AddressOf OnConnectionStatusChanged)
        Else
            mZebraConnection.DetachConnection()
        End If

        Return mZebraConnection.ConnectEthernet(IPAddress, 9100)
    End Function

    Private Function ConnectPrinter(PortName As String, BaudRate As Integer) As Boolean

        If (mZebraConnection Is Nothing) Then
            mZebraConnection = New RfidReader
            AddHandler mZebraConnection.ConnectionStateChanged, New RfidReader.ConnectionStateChangedHandler(AddressOf OnConnectionStatusChanged)
        Else
            mZebraConnection.DetachConnection()
        End If

        Return mZebraConnection.ConnectSerial(PortName, BaudRate, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
    End Function

    ''' <summary>
    ''' Raises ConnectionStatusChanged(False) even if no link was ever made. The object is kept for
    ''' ConnectPrinter to reuse.
    ''' </summary>
    Private Sub Disconnect()

        RaiseEvent ConnectionStatusChanged(Me, False)

        mDisconnecting = True

        If (mZebraConnection IsNot Nothing) Then
            RemoveHandler mZebraConnection.ConnectionStateChanged, New RfidReader.ConnectionStateChangedHandler(AddressOf OnConnectionStatusChanged)
            If (mZebraConnection.IsConnected) Then
                mZebraConnection.DetachConnection()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Requires mZebraConnection to exist. It reads the printer's unique id, then sends the
    ''' configured mode string.
    ''' </summary>
    Protected Function InitPrinter() As Boolean
        mZebraConnection.IsLogEnabled()
        mPrinterUID = mZebraConnection.GetUniqueId()

        Return SetPrinterMode(mConfig.PrinterMode)
    End Function

    ''' <summary>
    ''' Sends any raw string and serves both mode setup and label data. It returns False when not
    ''' connected or when the send throws, logging the exception as a warning.
    ''' </summary>
    Private Function SetPrinterMode(Mode As String) As Boolean
        Dim AL_Return As Boolean = False
        Try
            AL_Return = IsConnected
            If (AL_Return) Then
                AL_Return = mZebraConnection.SendRaw(Mode)
            End If
        Catch ex As Exception
            Logger.LogMsg(LogLevel.Warning, "Error sending to printer: {0}", ex.Message)
            AL_Return = False
        End Try
        Return AL_Return
    End Function

    ''' <summary>
    ''' Success reflects only the send. The reply is waited for with a limit of 5000 and returned in
    ''' strErrorCode whatever it contains.
    ''' </summary>
    Private Function SendPrintData(LabelFormat As String, ByRef strErrorCode As String) As Boolean

        strErrorCode = Nothing

        If (SetPrinterMode(LabelFormat) = True) Then
            strErrorCode = mZebraConnection.WaitForMessage(5000)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Disconnects only when the flag is False. The log shows mIPAddress, which is Nothing on the
    ''' serial path.
    ''' </summary>
    Private Sub ReportConnectionFailure(IsConnected As Boolean)
        If (IsConnected = False) Then
            Disconnect()
        End If

        Logger.LogMsg(LogLevel.Info, "Alien Connect to {0} {1}", mIPAddress, If(IsConnected, "Success", "Failed"))

    End Sub

    Private Sub OnConnectionStatusChanged(Comm As RfidReader, IsConnected As Boolean)
    End Sub

    ''' <summary>
    ''' Forwards the notification to this class's own PrintQueueEmpty subscribers.
    ''' </summary>
    Private Sub mZebraConnection_PrintQueueEmpty()
        RaiseEvent PrintQueueEmpty(Me)
    End Sub

    Private Sub Blahb()

    End Sub

End Class
