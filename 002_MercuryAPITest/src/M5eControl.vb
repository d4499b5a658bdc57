' Drives a serial or USB UHF RFID reader from one worker thread, which owns the MercuryComm link.
' Public methods never touch the reader: they set a timeout and queue a CtrlEvent. ThreadMain
' reconnects when needed, drains the queue through ExecuteEvent, and then waits on the exit event,
' the queue and four manual-reset events that mark which operation is running. While an operation
' event is set, every loop pass repeats its work (poll, write, kill or mass clear) until a stop or
' timeout event resets it. Results, state changes and faults are raised as events on the worker
' thread, and a one-shot timer queues ProcessTimeout when an operation runs past its limit.
Imports System.IO
Imports System.Threading
Imports RenleTro
Imports RenleTro.Threading
Imports RenleTro.Utility
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.EPCglobal.TDS
Imports RenleTro.FTDI

Partial Public Class M5eControl
    Inherits ThreadManager

    '*******************************************************************************
    '* Constants
    '*******************************************************************************
    Protected Const MIN_WAKEUP_INTERVAL_MS As Integer = 10 * 1000
    Protected Const MAX_WAKEUP_INTERVAL_MS As Integer = 60 * 1000
    Protected Const DEFAULT_WAKEUP_INTERVAL_MS As Integer = 60 * 1000
    Protected Const ThreadSleep As Integer = 250

    Protected Const KILL_PASSWORD As UInt32 = &HDEADC0DEUI
    ''' <summary>
    ''' The 32-bit kill password split into two 16-bit words, high half first, because the
    ''' reserved-bank write in KillTag takes UInt16 words. C1G2KillTag is given the 32-bit form, so
    ''' both forms must come from KILL_PASSWORD to match.
    ''' </summary>
    Protected Shared ReadOnly KILL_PASSWORD_ARRAY() As UInt16 = {CUShort(KILL_PASSWORD >> 16), CUShort(KILL_PASSWORD And &HFFFFUI)}

    ''' <summary>
    ''' Probe order for every connect: 115200 is tried first, then the rest in list order, and the
    ''' first rate at which the port reports connected wins. A reader at 57600 is found on the fifth
    ''' try, after 115200, 9600, 19200 and 38400 fail. The list is shared, so ConnectToReader and
    ''' DetectReader probe in the same order.
    ''' </summary>
    Protected Shared BaudRateList As New List(Of UInt32) From {115200UI, 9600UI, 19200UI, 38400UI, 57600UI, 230400UI, 460800UI, 921600UI}

    '*******************************************************************************
    '* Member Variables
    '*******************************************************************************
    Protected mWakeupInterval As Integer = 60 * 1000 'Default 60s, Min 10s, Max 60s

    ''' <summary>
    ''' Created with the instance, so MinTxPower_dBm, MaxTxPower_dBm and the TxPower setter can read
    ''' it before any connect. The connect helpers create a new one only if this is Nothing;
    ''' otherwise they disconnect and reuse it.
    ''' </summary>
    Protected mMercuryComm As New MercuryComm
    Protected mReaderSerialNumber As String

    Protected mBaudRate As UInt32
    Protected mComPort As String = ""
    Protected mSerialNumber As String = ""
    Protected mAntenna As Antennas = Antennas.Antenna_1
    Protected mTempDegreesC As Byte
    Protected mOperatingRegion As RegionCodes = RegionCodes.URY1
    ''' <summary>
    ''' Kept in dBm. ConfigTxPower sends it in hundredths, so 27 dBm goes out as 2700.
    ''' </summary>
    Protected mTxPower_dBm As Double = 27
    ''' <summary>
    ''' Starts True so the first poll pass pushes the settings. The TxPower setter raises it only on
    ''' a real change, and ThreadMain's poll case clears it after ConfigTxPower.
    ''' </summary>
    Private mTxPowerWasChanged As Boolean = True

    '* Gen2 Inventory
    Protected mGen2StartingQ As Byte = 3 'Maximum value of 7
    Protected mGen2Session As C1G2.Session = C1G2.Session.S0
    Protected mGen2Target As C1G2.Target = C1G2.Target.A

    ''' <summary>
    ''' Set by WriteTagStart and ReWriteTagStart and read by the write pass in ThreadMain;
    ''' mTagRewrite records which of the two events started the write.
    ''' </summary>
    Protected mEPCMemToWrite As EPCMemory
    Protected mTagRewrite As Boolean
    ''' <summary>
    ''' Holds the EPC string that KillTagStart asked to kill; KillTag compares the detected tag
    ''' against it.
    ''' </summary>
    Protected mTagToWrite As String

    ''' <summary>
    ''' Changed only through SetState; the direct StatusChange raises elsewhere leave it as it is.
    ''' </summary>
    Protected mCurrentState As CtrlState = CtrlState.Idle
    ''' <summary>
    ''' False until ConnectToReader finishes configuring the reader. Each operation start clears it,
    ''' and that operation's stop or timeout handler sets it again.
    ''' </summary>
    Protected mIsIdle As Boolean = False

    ''' <summary>
    ''' Replaced by a new manager on each MassTagClearStart, so records from an earlier clear run
    ''' are not carried over.
    ''' </summary>
    Protected mMassTagMgr As MassTagWriteManager

    ''' <summary>
    ''' One-shot timer created disarmed (both times Infinite). Start handlers arm it with
    ''' mProcessTimeOut_ms and stop handlers disarm it. Its callback runs on a thread-pool thread
    ''' and only enqueues ProcessTimeout, so the reader is still touched only by the worker.
    ''' </summary>
    Protected mProcessTimeOutTimer As System.Threading.Timer = New System.Threading.Timer(AddressOf GenericTimeoutCallback, Nothing, Timeout.Infinite, Timeout.Infinite)
    ''' <summary>
    ''' Written by the Start methods on the caller's thread and read when the worker handles the
    ''' start event. A value of 0 makes the timer fire at once, so the operation times out almost
    ''' immediately.
    ''' </summary>
    Protected mProcessTimeOut_ms As Integer = 0

    ''' <summary>
    ''' The only path by which requests reach the worker. ThreadMain waits on its ItemAddedEvent and
    ''' drains the whole queue before doing any operation work.
    ''' </summary>
    Protected mEventQueue As New BlockingQueue(Of CtrlEvent)(100)

    ''' <summary>
    ''' While one of these is set, each ThreadMain pass repeats the matching operation; IsReading
    ''' and IsWriting read two of them. Their order in the WaitHandles array decides which one runs
    ''' when several are set.
    ''' </summary>
    Protected mWriteTagEvent As ManualResetEvent
    Protected mPollReaderEvent As ManualResetEvent
    Protected mKillTagEvent As ManualResetEvent
    Protected mMassTagClearEvent As ManualResetEvent

    ''' <summary>
    ''' Auto-reset events set when the worker handles the matching stop; the Stop...WithWait methods
    ''' block on them. A signal left by a stop that nobody waited for stays set and satisfies the
    ''' next wait at once.
    ''' </summary>
    Protected mReadTagStopped As New AutoResetEvent(False)
    Protected mWriteTagStopped As New AutoResetEvent(False)
    Protected mKillTagStopped As New AutoResetEvent(False)
    Protected mMassTagClearStopped As New AutoResetEvent(False)


    '*******************************************************************************
    '* Delegates
    '*******************************************************************************
    Public Delegate Sub FlashingFWStatuseDelegate(PercentDone As Integer, ErrMsg As String)
    Public Delegate Sub ConnectionStatusChangedDelegate(IsConnected As Boolean)
    Public Delegate Sub RFIDTagsReadDelegate(sender As M5eControl, TagList As List(Of C1G2.RFIDTag))
    Public Delegate Sub StatusChangeDelegate(sender As M5eControl, Status As CtrlState)
    Public Delegate Sub WriteDataResponseDelegate(sender As M5eControl, Status As Boolean, TagWritten As EPCMemory, FailedMsg As String)
    Public Delegate Sub RFIDProcessTimeoutDelegate(sender As M5eControl)
    Public Delegate Sub ReaderInformationChangeDelegate(sender As M5eControl, ReaderInfo As ReaderInformation, ReaderSerialNumber As String)
    Public Delegate Sub ReaderChipIdChangeDelegate(sender As M5eControl, ChipID As UInt32)
    Public Delegate Sub KillTagResponseDelegate(sender As Object, TagKilled() As UInt16, Status As Boolean, FailedMsg As String)
    Public Delegate Sub MassTagReadDelegate(sender As Object, TagRec As TagRecord)
    Public Delegate Sub MassTagWriteResultDelegate(sender As Object, TagRec As TagRecord, Status As Boolean, FailedMsg As String)
    Public Delegate Sub MassTagVerifiedDelegate(sender As Object, TagRec As TagRecord)

    '*******************************************************************************
    '* Enums
    '*******************************************************************************
    Public Enum CtrlState
        Idle 'Ready for Configuration Changes Like Antenna Selection and TX Power Setting
        Initializing 'Waiting for Firmware Detection to Pass
        ReadingTag 'Actively Scanning For Tags
        WritingTag
        Gen2Inventory
        Gen2AutoInventory
        GetReaderStatus
        Gen2WriteEPC
        KillingTag
        MassTagClear
        Stopped 'Successfully Finished an Operation and Now Idling Until a New Operation is Requested
        Faulted 'Something Happened That is Unrecoverable, Requiring the Port to Be Closed
    End Enum

    Public Enum CtrlEventId
        ReadTagStart
        ReadTagStop
        ReadTag
        ReadTagWithTID
        TagRead
        WriteTagStart
        WriteTagStop
        ReWriteTagStart
        ReWriteTagStop
        KillTagStart
        KillTagStop
        TagKilled
        TagKillFailed
        TagWritten
        TagWriteFailed
        ProcessTimeout
        GetReaderStatus
        MassTagClearStart
        MassTagClearStop
        FlashFirmware
    End Enum

    ''' <summary>
    ''' Message from any thread to the worker. EventId picks the ExecuteEvent branch, and Data
    ''' carries the argument, whose type depends on the event: a Stream, an EPCMemory, a String, a
    ''' Boolean, a UInt16 array or a UInt16 timeout.
    ''' </summary>
    Public Class CtrlEvent
        Public EventId As CtrlEventId
        Public Data As Object

        Public Sub New(EventId As CtrlEventId)
            Me.New(EventId, Nothing)
        End Sub

        Public Sub New(EventId As CtrlEventId, Data As Object)
            Me.EventId = EventId
            Me.Data = Data
        End Sub

        Public Overrides Function ToString() As String
            Dim Str As String = EventId.ToString()

            If (Data IsNot Nothing) Then
                Str &= " : " & CStr(Data)
            End If

            Return Str
        End Function

    End Class

    '*******************************************************************************
    '* Events
    '*******************************************************************************
    Public Event FlashingFWStatus As FlashingFWStatuseDelegate
    Public Event ConnectionStatusChanged As ConnectionStatusChangedDelegate
    ''' <summary>
    ''' Raised on the worker thread after every poll pass, with an empty list when nothing was read;
    ''' the next pass starts only after the handlers return.
    ''' </summary>
    Public Event RFIDTagsRead As RFIDTagsReadDelegate
    Public Event StatusChange As StatusChangeDelegate
    Public Event WriteDataResponse As WriteDataResponseDelegate
    Public Event RFIDProcessTimeout As RFIDProcessTimeoutDelegate
    Public Event ReaderInformationChange As ReaderInformationChangeDelegate
    Public Event ReaderChipIdChange As ReaderChipIdChangeDelegate
    Public Event KillTagResponse As KillTagResponseDelegate
    Public Event MassTagRead As MassTagReadDelegate
    Public Event MassTagWriteResult As MassTagWriteResultDelegate
    Public Event MassTagVerified As MassTagVerifiedDelegate


    '*******************************************************************************
    '* Constructor
    '*******************************************************************************

    Public Sub New()
        MyBase.New()

        ' The operation events start unsignaled, so the worker does no reader work until a start
        ' event sets one.
        mPollReaderEvent = New ManualResetEvent(False)
        mMassTagClearEvent = New ManualResetEvent(False)
        mWriteTagEvent = New ManualResetEvent(False)
        mKillTagEvent = New ManualResetEvent(False)
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "M5E Hardware Controller"
        End Get
    End Property
    '*******************************************************************************
    '* Properties
    '*******************************************************************************
    Public Property ComPort As String
        Get
            Return mComPort
        End Get
        Set(value As String)
            ' Choosing a COM port clears the serial number, and the SerialNumber setter does the
            ' reverse, because ConnectToReader uses the serial number whenever one is set.
            mComPort = value
            mSerialNumber = Nothing
        End Set
    End Property

    Public Property SerialNumber As String
        Get
            Return mSerialNumber
        End Get
        Set(value As String)
            mSerialNumber = value
            mComPort = Nothing
        End Set
    End Property

    Public ReadOnly Property IsConnected As Boolean
        Get
            ' Reports only the state of the link; IsReaderResponding goes further and exchanges a
            ' temperature query.
            Return If(mMercuryComm Is Nothing, False, mMercuryComm.IsConnected)
        End Get
    End Property

    ''' <summary>The line rate the reader answered at on the last connect.</summary>
    Public ReadOnly Property BaudRate As UInt32
        Get
            Return mBaudRate
        End Get
    End Property

    ''' <summary>True when the reader is connected and answers a temperature query.</summary>
    Public Function IsReaderResponding(Timeout_ms As Integer) As Boolean
        Dim Temperature As Byte
        ' IsConnected is checked first, so no query is sent on a closed link. The temperature
        ' value read here is discarded.
        Return IsConnected AndAlso mMercuryComm.GetCurrentTemperature(Temperature)
    End Function

    Public ReadOnly Property IsReading As Boolean
        Get
            ' WaitOne(0) tests the manual-reset event without blocking. The event stays set for
            ' the whole read run, so this is True until ReadTagStop or a timeout resets it.
            Return mPollReaderEvent.WaitOne(0)
        End Get
    End Property

    Public ReadOnly Property IsWriting As Boolean
        Get
            Return mWriteTagEvent.WaitOne(0)
        End Get
    End Property

    Public ReadOnly Property IsIdle() As Boolean
        Get
            Return mIsIdle
        End Get
    End Property

    Public Property TxPower As Double
        Get
            Return (mTxPower_dBm)
        End Get
        Set(value As Double)
            ' Clamps to the reader's limits before comparing. With a maximum of 30, setting 35
            ' stores 30 and flags a change only if 30 differs from the current value. The new
            ' power reaches the reader at the next ConfigTxPower, which runs at an operation start
            ' or on a poll pass.
            If (value < MinTxPower_dBm) Then
                value = MinTxPower_dBm
            ElseIf (value > MaxTxPower_dBm) Then
                value = MaxTxPower_dBm
            End If

            If value <> mTxPower_dBm Then
                mTxPowerWasChanged = True
            End If

            mTxPower_dBm = value
        End Set
    End Property

    Public Property Antenna As Antennas
        Get
            Return (mAntenna)
        End Get
        Set(value As Antennas)
            ' Takes effect at the next ConfigTxPower, which passes it as both single-tag antenna
            ' ports.
            mAntenna = CType(value, Antennas)
        End Set
    End Property

    Public ReadOnly Property MinTxPower_dBm As Double
        Get
            Return mMercuryComm.MinTxPower_dBm
        End Get
    End Property

    Public ReadOnly Property MaxTxPower_dBm As Double
        Get
            Return mMercuryComm.MaxTxPower_dBm
        End Get
    End Property

    Public Property OperatingRegion As RegionCodes
        Get
            Return mOperatingRegion
        End Get
        Set(value As RegionCodes)
            ' Sent to the reader only in ConnectToReader, so a change applies after the next
            ' connect.
            mOperatingRegion = value
        End Set
    End Property

    Public Property Gen2Session As C1G2.Session
        Get
            Return (mGen2Session)
        End Get
        Set(value As C1G2.Session)
            ' Like Gen2Target and Gen2StartingQ, applied by ConfigTxPower at the next operation
            ' start or at a poll pass after a power change.
            mGen2Session = CType(value, C1G2.Session)
        End Set
    End Property

    Public Property Gen2Target As C1G2.Target
        Get
            Return (mGen2Target)
        End Get
        Set(value As C1G2.Target)
            mGen2Target = CType(value, C1G2.Target)
        End Set
    End Property

    Public Property Gen2StartingQ As Byte
        Get
            Return mGen2StartingQ
        End Get
        Set(value As Byte)
            ' A Byte is never negative, so only the upper bound matters. Values above
            ' C1G2.Inventory.MAX_Q are ignored and the previous Q is kept.
            If (value >= 0) AndAlso (value <= C1G2.Inventory.MAX_Q) Then
                mGen2StartingQ = value
            End If
        End Set
    End Property

    Public ReadOnly Property Id As String
        Get
            ' Nothing when there is no comm object; otherwise the serial number that MercuryComm
            ' reports for the reader.
            Return If(mMercuryComm Is Nothing, Nothing, mMercuryComm.ReaderSerialNumber)
        End Get
    End Property

    Public ReadOnly Property ActivationKey As String
        Get
            ' String concatenation treats Nothing as empty, so a missing part leaves the colon and
            ' the other part.
            Return Id & ":" & SerialNumber
        End Get
    End Property
    '*******************************************************************************
    '* Functions - Public Methods
    '*******************************************************************************
    Public Sub FlashFirmware(FWStrm As Stream)
        ' Only hands the stream to the worker, which reads it later, so the caller must keep it
        ' open until flashing ends.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.FlashFirmware, FWStrm))
    End Sub

    Public Sub ReadTag(Timeout_ms As UInt16)

        ' A single poll. The worker pushes the power settings and runs one PollReader with this
        ' timeout, with no state change and no timer.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ReadTag, Timeout_ms))

    End Sub

    Public Sub StartReadWithTID(Timeout_ms As Integer)
        mProcessTimeOut_ms = Timeout_ms
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ReadTagWithTID))
    End Sub

    Public Sub StartReadTag(TimeOut_ms As Integer)
        mProcessTimeOut_ms = TimeOut_ms
        ' Starts a continuous read. The worker sets mPollReaderEvent, so PollReader runs on every
        ' loop pass until StopReadTag or the process timeout.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ReadTagStart))
    End Sub

    Public Function StopReadTagWithWait(Optional Timeout_ms As Integer = 1500) As Boolean

        Dim WasSuccessful As Boolean = False

        ' The stop is queued first, and the wait then gives the worker up to Timeout_ms to handle
        ' it. False means ReadTagStop was not handled within that time.
        StopReadTag()

        If mReadTagStopped.WaitOne(Timeout_ms, True) Then
            WasSuccessful = True
        Else
            Logger.Log(Logger.LogLevel.WARNING, "Read Tag Stopped Timeout")
        End If

        Return WasSuccessful

    End Function

    Public Sub StopReadTag()

        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ReadTagStop), 0)

    End Sub

    Public Sub StartWriteTag(Timeout_ms As Integer, EPCMem As EPCMemory)

        mProcessTimeOut_ms = Timeout_ms

        ' The EPCMemory travels with the event and the worker keeps it in mEPCMemToWrite. Only one
        ' write is attempted, and the result event ends the write on its own.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.WriteTagStart, EPCMem))

    End Sub

    Public Sub StartReWriteTag(TimeOut_ms As Integer, EPCMem As EPCMemory)
        mProcessTimeOut_ms = TimeOut_ms
        ' Same as StartWriteTag but sets mTagRewrite. Only the UInt16-array overload of
        ' WriteEPCToTag reads that flag.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ReWriteTagStart, EPCMem))
    End Sub

    Public Function StopWriteTagWithWait(Optional Timeout_ms As Integer = 1500) As Boolean

        Dim WasSuccessful As Boolean = False

        StopWriteTag()

        If mWriteTagStopped.WaitOne(Timeout_ms, True) Then
            WasSuccessful = True
        Else
            Logger.Log(Logger.LogLevel.WARNING, "Write Tag Stopped Timeout")
        End If

        Return WasSuccessful

    End Function

    Public Sub StopWriteTag()

        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.WriteTagStop))

    End Sub

    Public Sub StartKillTag(TimeOut_ms As Integer, TagToKill As String)
        mProcessTimeOut_ms = TimeOut_ms
        ' The kill runs once. ThreadMain's kill case tries KillTag, and the TagKilled or
        ' TagKillFailed event that follows queues KillTagStop, which resets the kill event.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.KillTagStart, TagToKill))
    End Sub

    Public Function StopKillTagWithWait(Optional Timeout_ms As Integer = 1500) As Boolean

        Dim WasSuccessful As Boolean = False

        StopKillTag()

        If mKillTagStopped.WaitOne(Timeout_ms, True) Then
            WasSuccessful = True
        Else
            Logger.Log(Logger.LogLevel.WARNING, "Kill Tag Stopped Timeout")
        End If

        Return WasSuccessful

    End Function

    Public Sub StopKillTag()

        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.KillTagStop))

    End Sub

    Public Sub StartMassTagClear(Unique As Boolean)

        ' No timeout is armed for a mass clear, so it runs until StopMassTagClear. Unique is
        ' passed to the new MassTagWriteManager.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.MassTagClearStart, Unique))

    End Sub

    Public Function StopMassTagClearWithWait(Timeout_ms As Integer) As Boolean

        Dim WasSuccessful As Boolean = False

        StopMassTagClear()

        If mMassTagClearStopped.WaitOne(Timeout_ms, True) Then
            WasSuccessful = True
        Else
            Logger.Log(Logger.LogLevel.WARNING, "Mass Tag Clear Stopped Timeout")
        End If

        Return WasSuccessful

    End Function

    Public Sub StopMassTagClear()

        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.MassTagClearStop))

    End Sub

    '*******************************************************************************
    '* Functions - Thread Main Method
    '*******************************************************************************
    Protected Overrides Sub ThreadMain()
        ' Index order matters. WaitAny reports the lowest signaled index, so exit beats queued
        ' requests, and queued requests beat write, kill, poll and mass clear. When several
        ' operations are set, only the first in this order runs on each pass.
        Dim WaitHandles() As WaitHandle = {ExitEvent, mEventQueue.ItemAddedEvent, mWriteTagEvent, mKillTagEvent, mPollReaderEvent, mMassTagClearEvent}
        Dim RunThread As Boolean = True
        Dim wi As Integer = WaitHandle.WaitTimeout

        Do

            Try

                ' Exit is checked before the connection, so a missing reader cannot hold the
                ' thread in reconnect attempts. The operation events are cleared so no operation
                ' repeats.
                If ExitEvent.WaitOne(0, False) Then
                    RunThread = False
                    mWriteTagEvent.Reset()
                    mPollReaderEvent.Reset()
                    mMassTagClearEvent.Reset()

                ElseIf Not IsConnected Then
                    ' While disconnected, nothing else runs and queued requests wait.
                    ' ConnectToReader sleeps one second on a failed open, so retries come about
                    ' once a second.
                    ConnectToReader()

                Else
                    ' The whole queue is drained before waiting. Handlers can queue follow-up
                    ' events (a result queues its stop), and those run in the same drain.
                    Do While (Not mEventQueue.IsEmpty)
                        ExecuteEvent(mEventQueue.Dequeue())
                    Loop

                    ' Wakes on any handle, or after mWakeupInterval ms with none signaled. A set
                    ' manual-reset event returns at once, which is what makes operations repeat.
                    wi = WaitHandle.WaitAny(WaitHandles, mWakeupInterval, True)

                    Select Case wi

                        ' The idle timeout doubles as a link check: a failed temperature query
                        ' raises Faulted and disconnects, and the next pass reconnects.
                        Case WaitHandle.WaitTimeout
                            'Wakeup Reader & Poll for Temperature Changes
                            If Not mMercuryComm.GetCurrentTemperature(mTempDegreesC) Then
                                RaiseEvent StatusChange(Me, CtrlState.Faulted)
                                DisconnectFromReader()
                            End If

                        Case 0 'Exit Thread

                        Case 1 'Event Queue
                            'Do nothing

                        Case 2 'Write Tag

                            ' One write attempt per start. The result is queued rather than raised
                            ' here, so the TagWritten or TagWriteFailed handler stops the write,
                            ' disarms the timer and raises WriteDataResponse in that order.
                            Dim ErrMsg As String = Nothing

                            If WriteEPCToTag(mEPCMemToWrite, ErrMsg) Then
                                mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.TagWritten, mEPCMemToWrite))
                            Else
                                mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.TagWriteFailed, ErrMsg))
                            End If
                            ' Reset right after the attempt, so the next pass does not write again
                            ' before the queued result is handled.
                            mWriteTagEvent.Reset()

                        Case 3 'Kill Tag
                            Dim ErrMsg As String = Nothing
                            Dim TagKilled As UInt16() = Nothing
                            ' The kill event is not reset here. The queued result causes
                            ' KillTagStop, which is handled in the next drain before any further
                            ' wait.
                            If KillTag(mTagToWrite, TagKilled, ErrMsg) Then
                                mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.TagKilled, TagKilled))
                            Else
                                mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.TagKillFailed, ErrMsg))
                            End If

                        Case 4 'Poll Reader
                            'Re-configure the power if it was changed
                            If mTxPowerWasChanged Then

                                ' The power, antenna and Gen2 settings are pushed only when
                                ' TxPower changed since the last push, sparing several commands on
                                ' each pass.
                                ConfigTxPower()

                                mTxPowerWasChanged = False

                            End If

                            ' Each pass reads for 500 ms and reports the tags; a read run is these
                            ' passes repeated while mPollReaderEvent stays set.
                            PollReader(CUShort(500))

                        Case 5 'Mass Tag Clear
                            ' One inventory-and-write round per pass; the state between passes is
                            ' kept in mMassTagMgr.
                            ReadMassTag()

                    End Select

                End If

            Catch ex As Exception

                ' Any exception in a pass raises Faulted and is logged, but the loop continues, so
                ' the next pass retries or reconnects.
                RaiseEvent StatusChange(Me, CtrlState.Faulted)
                Logger.Log(Logger.LogLevel.ERR, "Error processing Control: {0}", ex.Message)

            End Try

        Loop Until (Not RunThread)

        ' After the loop the link is closed and Stopped is raised once.
        DisconnectFromReader()

        RaiseEvent StatusChange(Me, CtrlState.Stopped)

    End Sub


    Private Sub ExecuteEvent(Evnt As CtrlEvent)

        Select Case Evnt.EventId

            Case CtrlEventId.FlashFirmware

                RaiseEvent FlashingFWStatus(0, Nothing)

                Dim brFirmware As ByteReader = New ByteReader(CType(Evnt.Data, Stream))

                ' The image starts with a 16-byte header: an 8-byte fill pattern that must be all
                ' ones, a start address that must be zero, and an end address that is read but not
                ' checked. If the header fails the test, the branch ends after the 0% report, with
                ' no error message.
                Dim FillPattern As UInt64 = brFirmware.ReadUInt64()
                Dim MemAddressStart As UInt32 = brFirmware.ReadUInt32()
                Dim MemAddressEnd As UInt32 = brFirmware.ReadUInt32()

                If (FillPattern = &HFFFFFFFFFFFFFFFFUL) AndAlso
                   (MemAddressStart = &H0UI) Then

                Else
                    'Corrupt file, we aren't going to update.
                    Exit Sub
                End If

                RaiseEvent FlashingFWStatus(0, Nothing)

                Thread.Sleep(1000)
                Dim Result As Boolean = mMercuryComm.StartBootloader()
                Thread.Sleep(1000)
                Dim BLVersionOk As Boolean = mMercuryComm.GetBootLoaderVersion()

                RaiseEvent FlashingFWStatus(0, Nothing)

                ' Each step runs only if the ones before it succeeded; a failure stops the update
                ' below, before 100% is reported.
                Result = Result AndAlso BLVersionOk AndAlso mMercuryComm.EraseFlashSector(CUInt(0), FlashMemorySector.FS_HI_Data)
                ' Writing starts at address &H100, after the FS_HI_Data sector is erased. Each
                ' chunk is up to &H1FF00 (130816) bytes, and Index advances by the chunk length,
                ' so a full first chunk moves it from 256 to 131072 (&H20000).
                Dim Index As UInt32 = &H100
                Dim Data() As Byte = New Byte(&H1FF00) {}
                Dim TotalBytesToFlash As Long = brFirmware.BytesRemaining

                RaiseEvent FlashingFWStatus(0, Nothing)

                Do While Result AndAlso Not brFirmware.IsEndOfStream()

                    Data = brFirmware.ReadBytes(&H1FF00)

                    ' An empty read ends the branch without a 100% report and without a reconnect.
                    If Data.Length = 0 Then
                        Exit Sub
                    End If

                    ' One frame carries at most 246 data bytes, so the chunk goes out as several writes.
                    For Offset As Integer = 0 To Data.Length - 1 Step 240
                        ' Each chunk goes out in 240-byte slices at Index plus the offset. A full
                        ' 130816-byte chunk takes 545 slices of 240 bytes and a last slice of 16.
                        ' Exit Do leaves both loops at the first failed write, with Result False.
                        Result = mMercuryComm.WriteFlashSector(CUInt(BootLoaderCommands.BOOT_WRITE_FLASH), CUInt(Index + Offset), FlashMemorySector.FS_HI_Data, ArrayEx.GetSubset(Data, Offset, Math.Min(240, Data.Length - Offset)))
                        If Not Result Then Exit Do
                    Next

                    Index = CUInt(Index + Data.Length)

                    ' The percentage is bytes consumed over the bytes after the header. With
                    ' 200000 to flash and 69184 left, 130816 / 200000 * 100 = 65.4, which CInt
                    ' rounds to 65.
                    RaiseEvent FlashingFWStatus(CInt((TotalBytesToFlash - brFirmware.BytesRemaining) / TotalBytesToFlash * 100), Nothing)

                Loop

                ' A failed step reports 0% with the reader's last status code and returns without
                ' reconnecting.
                If Not Result Then
                    RaiseEvent FlashingFWStatus(0, "Flashing failed, Error Code: " & mMercuryComm.LastStatusCode)
                    Exit Sub
                End If

                RaiseEvent FlashingFWStatus(100, Nothing)

                ' After success the link is closed and reopened, so ConnectToReader runs its full
                ' configuration sequence again.
                DisconnectFromReader()

                ConnectToReader()

        '*******************************************************************************
        '* Poll And Send Tag EPC
        '*******************************************************************************
            Case CtrlEventId.ReadTagStart

                ' The settings are pushed before the poll event is set, so the first poll pass
                ' already uses them. The timer then limits the whole read run.
                ConfigTxPower()

                mPollReaderEvent.Set()
                mIsIdle = False

                Me.SetState(CtrlState.ReadingTag)

                mProcessTimeOutTimer.Change(mProcessTimeOut_ms, Timeout.Infinite)

            Case CtrlEventId.ReadTag

                ConfigTxPower()

                ' Data is the UInt16 timeout queued by ReadTag.
                PollReader(CUShort(Evnt.Data))

            Case CtrlEventId.ReadTagStop

                ' Disarms the timer and ends polling, and signals mReadTagStopped last, so a
                ' waiter sees the state already updated.
                mProcessTimeOutTimer.Change(Timeout.Infinite, Timeout.Infinite)

                mPollReaderEvent.Reset()
                Me.SetState(CtrlState.Stopped)
                mIsIdle = True
                mReadTagStopped.Set()

                '*******************************************************************************
                '* Write Tag Start Stop
                '*******************************************************************************
            Case CtrlEventId.WriteTagStart, CtrlEventId.ReWriteTagStart
                ' Both start events share this branch; mTagRewrite tells them apart later.
                mEPCMemToWrite = CType(Evnt.Data, EPCMemory)
                mTagRewrite = (Evnt.EventId = CtrlEventId.ReWriteTagStart)
                mIsIdle = False

                ' Raises StatusChange directly instead of calling SetState, so mCurrentState is
                ' not set to WritingTag.
                RaiseEvent StatusChange(Me, CtrlState.WritingTag)

                ConfigTxPower()

                mWriteTagEvent.Set()
                mProcessTimeOutTimer.Change(mProcessTimeOut_ms, Timeout.Infinite)

            Case CtrlEventId.KillTagStart
                mTagToWrite = CType(Evnt.Data, String)
                mIsIdle = False
                SetState(CtrlState.KillingTag)
                ConfigTxPower()
                mKillTagEvent.Set()
                mProcessTimeOutTimer.Change(mProcessTimeOut_ms, Timeout.Infinite)

            Case CtrlEventId.TagKilled
                StopKillTag()

                ' TryCast gives Nothing instead of throwing when Data is not a UInt16 array.
                RaiseEvent KillTagResponse(Me, TryCast(Evnt.Data, UInt16()), True, Nothing)
            Case CtrlEventId.TagKillFailed
                StopKillTag()

                RaiseEvent KillTagResponse(Me, Nothing, False, CStr(Evnt.Data))

            Case CtrlEventId.TagWritten

                StopWriteTag()

                RaiseEvent WriteDataResponse(Me, True, TryCast(Evnt.Data, EPCMemory), Nothing)

            Case CtrlEventId.TagWriteFailed

                StopWriteTag()

                RaiseEvent WriteDataResponse(Me, False, Nothing, CStr(Evnt.Data))

            Case CtrlEventId.WriteTagStop, CtrlEventId.ReWriteTagStop
                mProcessTimeOutTimer.Change(Timeout.Infinite, Timeout.Infinite)
                mWriteTagEvent.Reset()

                ' Ending a write returns to ReadingTag if a continuous read is still set,
                ' otherwise to Idle; mIsIdle is set only in the idle case.
                If Not mPollReaderEvent.WaitOne(0, False) Then

                    mIsIdle = True
                    RaiseEvent StatusChange(Me, CtrlState.Idle)

                Else
                    RaiseEvent StatusChange(Me, CtrlState.ReadingTag)
                End If
                mWriteTagStopped.Set()

            Case CtrlEventId.KillTagStop
                mProcessTimeOutTimer.Change(Timeout.Infinite, Timeout.Infinite)
                mKillTagEvent.Reset()
                If Not mPollReaderEvent.WaitOne(0, False) Then

                    mIsIdle = True
                    SetState(CtrlState.Idle)
                Else
                    SetState(CtrlState.ReadingTag)
                End If
                mKillTagStopped.Set()


                '*******************************************************************************
                '* Mass Tag Read Event
                '*******************************************************************************
            Case CtrlEventId.MassTagClearStart
                ConfigTxPower()
                ' A new manager on each start, so tags seen in an earlier run are treated as new.
                mMassTagMgr = New MassTagWriteManager(CBool(Evnt.Data))
                mMassTagClearEvent.Set()
                mIsIdle = False
                SetState(CtrlState.MassTagClear)

            ' Does not touch the timer, which a mass clear never arms.
            Case CtrlEventId.MassTagClearStop
                mMassTagClearEvent.Reset()
                SetState(CtrlState.Idle)
                mIsIdle = True
                mMassTagClearStopped.Set()

            ' Resets the poll, write and mass-clear events but not the kill event. None of the
            ' ...Stopped events is set here, so a Stop...WithWait call still depends on its own
            ' stop event.
            Case CtrlEventId.ProcessTimeout

                mIsIdle = True

                mPollReaderEvent.Reset()
                mWriteTagEvent.Reset()
                mMassTagClearEvent.Reset()
                RaiseEvent StatusChange(Me, CtrlState.Idle)
                RaiseEvent RFIDProcessTimeout(Me)

            Case CtrlEventId.ReadTagWithTID

            Case CtrlEventId.TagRead

            Case CtrlEventId.GetReaderStatus

        End Select

    End Sub

    ''' <summary>
    ''' The comparison knows only states set through this method. Direct StatusChange raises
    ''' elsewhere do not update mCurrentState, so listeners can see a state reported twice, or miss
    ''' a change this method judges unchanged.
    ''' </summary>
    Protected Sub SetState(NewState As CtrlState)

        'Only update the state if it has changed
        If (mCurrentState <> NewState) Then

            RaiseEvent StatusChange(Me, NewState)

        End If

        mCurrentState = NewState

    End Sub

    '*******************************************************************************
    '* Functions - Private Functions
    '*******************************************************************************
    Private Sub ConnectToReader()
        ' Uses the serial number before the COM port, probes the baud rates, then configures the
        ' reader. On a failed open it raises Faulted and sleeps a second. If any configuration
        ' step fails it disconnects, so the next ThreadMain pass starts over.
        Dim ErrMsg As String = Nothing
        ' A marker value. The connect helper overwrites it only when a rate connects, and it is
        ' copied to mBaudRate only when no error came back.
        Dim BaudRate As UInt32 = &HFFFFFFFFUI
        Dim Result As Boolean

        RaiseEvent StatusChange(Me, CtrlState.Initializing)

        If Not String.IsNullOrWhiteSpace(mSerialNumber) Then
            ErrMsg = ConnectToReaderBySerialNumber(mSerialNumber, BaudRate)
        ElseIf Not String.IsNullOrWhiteSpace(mComPort) Then
            ErrMsg = ConnectToReaderByComPort(mComPort, BaudRate)
        Else
            ErrMsg = "Com Port or SerialNumber Not Selected"
        End If

        If Not String.IsNullOrWhiteSpace(ErrMsg) Then
            RaiseEvent StatusChange(Me, CtrlState.Faulted)
            Thread.Sleep(1000)
            Exit Sub
        End If

        'We are connected, configure the reader.
        mBaudRate = BaudRate
        Result = False

        If (mMercuryComm.IsConnected) Then
            ' Each later setting runs only if every earlier one succeeded. The order is tag
            ' protocol, region, antenna ports, uniqueness by antenna, link profile and temperature
            ' hopping, each written with the value shown.
            Result = mMercuryComm.SetCurrentTagProtocol(&H5US)

            Dim ReaderRegion As RegionCodes
            mMercuryComm.GetCurrentRegion(ReaderRegion)

            If Result Then
                Result = mMercuryComm.SetCurrentRegion(mOperatingRegion)
            End If

            ' All four antenna ports are enabled here; the port used for single-tag commands comes
            ' from mAntenna in ConfigTxPower.
            If Result Then
                'set valid antennas
                Result = mMercuryComm.SetReaderConfiguration(ReaderConfigCode.GEN2_ANTENNA_PORTS, CType(Antennas.Antenna_1 Or Antennas.Antenna_2 Or Antennas.Antenna_3 Or Antennas.Antenna_4, Byte))
            End If

            If Result Then
                Result = mMercuryComm.SetReaderConfiguration(ReaderConfigCode.UNIQUE_BY_ANTENNA, CType(0, Byte))
            End If

            If Result Then
                Result = mMercuryComm.SetReaderConfiguration(ReaderConfigCode.LINK_PROFILE, CType(0, Byte))
            End If

            If Result Then
                Result = mMercuryComm.SetReaderConfiguration(ReaderConfigCode.IS_HOP_ON_TEMP, CType(0, Byte))
            End If

            If (Result) Then
                'Set Worked, We are good to continue.
                'Send the reader connected and the serial number
                RaiseEvent ConnectionStatusChanged(True)
                ' The reader is reported and marked idle only after full configuration; the serial
                ' number is read from MercuryComm at this point.
                RaiseEvent ReaderInformationChange(Me, mMercuryComm.ReaderInfo, mMercuryComm.ReaderSerialNumber)

                mIsIdle = True
                Exit Sub
            End If

            'Set Failed, we are broken.
            If mMercuryComm.IsConnected Then
                ' Closing here leaves IsConnected False, so ThreadMain's next pass calls
                ' ConnectToReader again.
                mMercuryComm.Disconnect()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Disconnects any existing link first, so the port can be reopened. Returns Nothing on success
    ''' or an error message otherwise, and leaves BaudRate as passed when no rate works.
    ''' </summary>
    Private Function ConnectToReaderByComPort(DevComPort As String, ByRef BaudRate As UInt32) As String

        If mMercuryComm Is Nothing Then
            mMercuryComm = New MercuryComm()
        Else 'This function will close everything before opening.
            mMercuryComm.Disconnect()
        End If

        If Not String.IsNullOrWhiteSpace(DevComPort) Then
            'Tries to Open
            For Each TestBaudRate As Integer In BaudRateList
                mMercuryComm.Connect(DevComPort, TestBaudRate)

                If (mMercuryComm.IsConnected) Then
                    BaudRate = CUInt(TestBaudRate)
                    Exit For
                End If
            Next
        End If

        ' Raised on both success and failure; ConnectToReader raises it again with True once
        ' configuration succeeds.
        RaiseEvent ConnectionStatusChanged(mMercuryComm.IsConnected)

        'Return Nothing if we connected, or an error message if we failed
        If mMercuryComm.IsConnected Then
            Return Nothing
        Else
            Return "Failed to Open Port"
        End If

    End Function

    Private Function ConnectToReaderBySerialNumber(DevSerialNumber As String, ByRef BaudRate As UInt32) As String

        If mMercuryComm Is Nothing Then
            mMercuryComm = New MercuryComm()
        Else 'This function will close everything before opening.
            mMercuryComm.Disconnect()
        End If

        Dim device As FTDIUSBConnection

        If Not String.IsNullOrWhiteSpace(DevSerialNumber) Then
            'Tries to Open
            For Each TestBaudRate As Integer In BaudRateList
                ' A new FTDI connection object is built for each rate tried. The chip ID is read
                ' from the one that connected and is reported before the helper returns.
                device = New FTDIUSBConnection(DevSerialNumber, TestBaudRate, RenleTro.FTDI.FTDI.Data_Bits.BITS_8, RenleTro.FTDI.FTDI.Parity.NONE, RenleTro.FTDI.FTDI.Stop_Bits.STOP_BITS_1)
                mMercuryComm.Connect(device)

                If (mMercuryComm.IsConnected) Then
                    Dim ChipInfo As UInt32 = 0
                    ' If GetChipID fails, the connect still goes ahead; only the
                    ' ReaderChipIdChange event is skipped.
                    If (device.Port.GetChipID(ChipInfo)) Then
                        RaiseEvent ReaderChipIdChange(Me, ChipInfo)
                    End If
                    BaudRate = CUInt(TestBaudRate)
                    Exit For
                End If
            Next
        End If

        RaiseEvent ConnectionStatusChanged(mMercuryComm.IsConnected)

        'Return Nothing if we connected, or an error message if we failed
        If mMercuryComm.IsConnected Then
            Return Nothing
        Else
            Return "Failed to Open Port"
        End If

    End Function

    ''' <summary>
    ''' Raises ConnectionStatusChanged(False) even if the link was already down, and returns 0 in
    ''' every case.
    ''' </summary>
    Private Function DisconnectFromReader() As Integer

        If mMercuryComm IsNot Nothing Then
            If mMercuryComm.IsConnected Then
                mMercuryComm.Disconnect()
            End If
        End If

        RaiseEvent ConnectionStatusChanged(False)

        Return 0

    End Function

    ''' <summary>
    ''' Sends, in order, the read power, write power, the single-tag antenna pair, session, a fixed
    ''' Q setting, target and starting Q. It stops at the first failure and returns False. Power
    ''' goes in hundredths of a dBm, so 27.5 becomes 2750.
    ''' </summary>
    Private Function ConfigTxPower() As Boolean
        Dim Result As Boolean = False

        Result = mMercuryComm.SetReadTxPower(CUShort(mTxPower_dBm * 100))

        If Result Then
            Result = mMercuryComm.SetWriteTxPower(CUShort(mTxPower_dBm * 100))
        End If

        If Result Then
            Result = mMercuryComm.SetSingleTagAntennaPort(mAntenna, mAntenna)
        End If

        If Result Then
            'Set the session based on what is configured
            Result = mMercuryComm.SetProtocolConfiguration(ProtocolValue.Session, CByte(&H0), Nothing, CByte(mGen2Session))
        End If

        If (Result) Then
            Result = mMercuryComm.SetProtocolConfiguration(ProtocolValue.Q, CByte(&H1), CByte(4), Nothing)
        End If

        If Result Then
            'Set the starting target (A or B) based on what is configured
            Result = mMercuryComm.SetProtocolConfiguration(ProtocolValue.Target, CByte(&H2), CByte(0), CByte(mGen2Target))
        End If

        If Result Then
            Result = mMercuryComm.SetProtocolConfiguration(ProtocolValue.InitialQ, CByte(&H3), Nothing, mGen2StartingQ)
        End If

        Return Result

    End Function

    ''' <summary>
    ''' One timed inventory: reads for WakeupInterval ms and fetches the buffered tags only if the
    ''' reader counted any. Faulted is raised only when a call failed with a nonzero status code.
    ''' RFIDTagsRead is raised on every call, with an empty list after no reads or an exception.
    ''' </summary>
    Private Sub PollReader(Optional WakeupInterval As UShort = 500)
        'Clear Results Once and Add to it Several Times for Reporting
        Dim Results As List(Of C1G2.RFIDTag) = New List(Of C1G2.RFIDTag)
        ' Receives the list filled by GetTagsInBuffer; no filtering is applied on the way.
        Dim ResultsFiltered As List(Of C1G2.RFIDTag) = New List(Of C1G2.RFIDTag)
        Dim TagsRead As Byte
        Dim Result As Boolean = False

        Try

            Result = mMercuryComm.IsConnected

            Result = mMercuryComm.ReadTagMultiple(WakeupInterval, TagsRead)

            If Result Then
                If TagsRead > 0 Then
                    Result = mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, Results)
                End If
            End If

            'Stop if we have errors
            If Not Result Then
                If (mMercuryComm.LastStatusCode <> 0) Then
                    RaiseEvent StatusChange(Me, CtrlState.Faulted)
                End If
            End If
            ResultsFiltered.AddRange(Results)

        Catch ex As Exception

            Logger.Log(Logger.LogLevel.ERR, "Exception Reading EPC: {0}", ex.Message)

            'Raise an event
            RaiseEvent StatusChange(Me, CtrlState.Faulted)

        End Try

        'Inform someone that we have a tag list available
        RaiseEvent RFIDTagsRead(Me, ResultsFiltered)
    End Sub

    ''' <summary>
    ''' Reads six units of the TID bank from address 0 on tags that match a partial select on two
    ''' bytes at bit address &amp;H20. It then empties the reader buffer batch by batch, asking for
    ''' the remaining count after each batch, and reports everything through RFIDTagsRead.
    ''' </summary>
    Private Sub PollReaderWithFilter(WakeupInterval As UShort)
        Dim TagsRead As Byte
        'Clear Results Once and Add to it Several Times for Reporting
        Dim Results As List(Of C1G2.RFIDTag) = New List(Of C1G2.RFIDTag)
        Dim TagBatch As List(Of C1G2.RFIDTag) = New List(Of C1G2.RFIDTag)
        Dim TotalTagsRead As Int32 = 0
        Dim Result As Boolean = False
        Dim TagsInBuffer As Integer = 0
        ' Static, so its value persists between calls.
        Static ReadAntenna As AntennaSelection = AntennaSelection.Antenna_1
        Dim Filter As SelectFilter

        If (mMercuryComm.GetCurrentTemperature(mTempDegreesC)) Then
            Logger.Log(Logger.LogLevel.TRACE, "Reader Temperature: {0} °C", mTempDegreesC)
        End If

        Dim FilterData() As Byte = {&H30, &H0}

        Filter = New SelectFilter(SelectContents.Partial, True, False, &H20UI, 0US, FilterData)

        Try

            Result = mMercuryComm.IsConnected

            Result = mMercuryComm.ReadTagMultipleWithTagFilterWithData(ReadAntenna, Filter, 0UI, C1G2.MemoryBank.TID, 0UI, CByte(6), WakeupInterval, TagsRead)

            TotalTagsRead += TagsRead

            If (TotalTagsRead > 0) Then
                Do
                    Result = mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, TagBatch)
                    ' Fetching continues while the reader reports buffered tags; Result after the
                    ' loop reflects only the last count query.
                    Result = mMercuryComm.GetNumberTagsInBuffer(TagsInBuffer)
                    Results.AddRange(TagBatch)
                Loop While TagsInBuffer > 0
            End If

            'Stop if we have errors
            If Not Result AndAlso mMercuryComm.LastStatusCode <> 0 Then
                RaiseEvent StatusChange(Me, CtrlState.Faulted)
            End If

        Catch ex As Exception

            Logger.Log(Logger.LogLevel.ERR, "Exception Reading Filtered EPC: {0}", ex.Message)

            'Raise an event
            RaiseEvent StatusChange(Me, CtrlState.Faulted)

        End Try

        'Inform someone that we have a tag list available
        RaiseEvent RFIDTagsRead(Me, Results)
    End Sub

    ''' <summary>
    ''' Builds an EPC image from EpcData behind a fixed first word and writes it to the single tag
    ''' in the field. In rewrite mode it keeps three of the tag's current words.
    ''' </summary>
    Private Function WriteEPCToTag(EpcData() As UInt16, ByRef NewEpcData() As UInt16, ByRef ErrMsg As String) As Boolean
        Dim NumTagsFound As Byte
        Dim Result As Boolean

        Try
            ' VB array bounds are inclusive, so this holds Length + 1 words: slot 0 for the fixed
            ' word and slots 1 to Length for EpcData. Six words in give seven out.
            NewEpcData = New UInt16(EpcData.Length) {}
            ErrMsg = Nothing

            If Not mMercuryComm.ReadTagMultiple(CUShort(500), NumTagsFound) Then
                ErrMsg = "Failed to Read Tags"
                Return False
            End If

            ' The inventory count and the fetched records must each show exactly one tag, so the
            ' write goes ahead only when a single tag is in the field.
            If NumTagsFound = 0 Then
                ErrMsg = "No Tags Detected"
                Return False
            End If

            If NumTagsFound > 1 Then
                ErrMsg = "More Than 1 Tag Detected"
                Return False
            End If

            Dim TagInventory As List(Of C1G2.RFIDTag) = Nothing

            If Not mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, TagInventory) Then
                ErrMsg = "Failed to Obtain Tag Records"
                Return False
            End If

            If (TagInventory Is Nothing) OrElse (TagInventory.Count = 0) Then
                ErrMsg = "No Tag Records Present, Is Tag Still On"
                Return False
            End If

            If TagInventory.Count > 1 Then
                ErrMsg = "More Than 1 Tag Records Present, Is Tag Still On"
                Return False
            End If

            ' Word 0 is fixed to &H3000 whatever EpcData holds.
            NewEpcData(0) = &H3000US

            For i As Integer = 1 To EpcData.Length
                NewEpcData(i) = EpcData(i - 1)
            Next

            ' A rewrite puts the tag's own EPCWords 3 to 5 into slots 4 to 6, over the copies of
            ' EpcData(3) to EpcData(5). Both EpcData and the read tag's EPC need at least six
            ' words; otherwise the index throws and the catch reports "Exception Writing EPC".
            If mTagRewrite Then
                NewEpcData(4) = TagInventory(0).EPCWords(3)
                NewEpcData(5) = TagInventory(0).EPCWords(4)
                NewEpcData(6) = TagInventory(0).EPCWords(5)
            End If

            ' Writes from word 0 of the EPC bank, so slot 0 lands first.
            If Not mMercuryComm.C1G2WriteMemoryBank(1UI, C1G2.MemoryBank.EPC, 0UI, NewEpcData) Then
                ErrMsg = "Failed to Write EPC to Tag"
                Return False
            End If

            Result = True

        Catch ex As Exception

            ErrMsg = "Exception Writing EPC"

            Result = False

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Runs the same single-tag checks as the array overload, then writes EPCMem.Words unchanged
    ''' from EPC word 0; mTagRewrite is not read here.
    ''' </summary>
    Private Function WriteEPCToTag(EPCMem As EPCMemory, ByRef ErrMsg As String) As Boolean
        Dim NumTagsFound As Byte
        Dim Result As Boolean

        Try
            ErrMsg = Nothing

            If Not mMercuryComm.ReadTagMultiple(CUShort(500), NumTagsFound) Then
                ErrMsg = "Failed to Read Tags"
                Return False
            End If

            If NumTagsFound = 0 Then
                ErrMsg = "No Tags Detected"
                Return False
            End If

            If NumTagsFound > 1 Then
                ErrMsg = "More Than 1 Tag Detected"
                Return False
            End If

            Dim TagInventory As List(Of C1G2.RFIDTag) = Nothing

            If Not mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, TagInventory) Then
                ErrMsg = "Failed to Obtain Tag Records"
                Return False
            End If

            If (TagInventory Is Nothing) OrElse (TagInventory.Count = 0) Then
                ErrMsg = "No Tag Records Present, Is Tag Still On"
                Return False
            End If

            If TagInventory.Count > 1 Then
                ErrMsg = "More Than 1 Tag Records Present, Is Tag Still On"
                Return False
            End If

            If Not mMercuryComm.C1G2WriteMemoryBank(1UI, C1G2.MemoryBank.EPC, 0UI, EPCMem.Words) Then
                ErrMsg = "Failed to Write EPC to Tag"
                Return False
            End If

            Result = True

        Catch ex As Exception

            ErrMsg = "Exception Writing EPC"

            Result = False

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Requires a single tag whose EPC string equals TagToKill. It addresses that tag with a
    ''' whole-EPC select at bit &amp;H20 in two steps: it writes the kill password to reserved-bank
    ''' word 0, then kills with that password. TagKilled stays Nothing on any failure and gets the
    ''' tag's EPC words only after the kill succeeds.
    ''' </summary>
    Private Function KillTag(TagToKill As String, ByRef TagKilled() As UInt16, ByRef ErrMsg As String) As Boolean
        Dim NumTagsFound As Byte
        Dim Result As Boolean

        Try
            TagKilled = Nothing
            ErrMsg = Nothing

            If Not mMercuryComm.ReadTagMultiple(CUShort(500), NumTagsFound) Then
                ErrMsg = "Failed to Read Tags"
                Return False
            End If

            If NumTagsFound = 0 Then
                ErrMsg = "No Tags Detected"
                Return False
            End If

            If NumTagsFound > 1 Then
                ErrMsg = "More Than 1 Tag Detected"
                Return False
            End If

            Dim TagInventory As List(Of C1G2.RFIDTag) = Nothing

            If Not mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, TagInventory) Then
                ErrMsg = "Failed to Obtain Tag Records"
                Return False
            End If

            If (TagInventory Is Nothing) OrElse (TagInventory.Count = 0) Then
                ErrMsg = "No Tag Records Present, Is Tag Still On"
                Return False
            End If

            If TagInventory.Count > 1 Then
                ErrMsg = "More Than 1 Tag Records Present, Is Tag Still On"
                Return False
            End If

            Dim Filter As SelectFilter = Nothing
            Dim TagToKillProperties As C1G2.RFIDTag = TagInventory(0)

            If TagToKillProperties.EPCString <> TagToKill Then
                ErrMsg = "Tag Detected Does Not Match Tag To Kill"
                Return False
            End If

            Filter = New SelectFilter(SelectContents.Whole, True, False, &H20UI, 0US, TagToKillProperties.EPCData)

            ' The password write must come before the kill, and the kill passes the same value, so
            ' the two match.
            If Not mMercuryComm.C1G2WriteMemoryBank(0UI, C1G2.MemoryBank.RESERVED, 0UI, Filter, KILL_PASSWORD_ARRAY, CUShort(500)) Then
                ErrMsg = "Failed to Write Kill Password, Error Code: " & mMercuryComm.LastStatusCode
                Return False
            End If

            If Not mMercuryComm.C1G2KillTag(KILL_PASSWORD, Filter) Then
                ErrMsg = "Failed to Kill Tag, Error Code: " & mMercuryComm.LastStatusCode
                Return False
            End If

            TagKilled = TagToKillProperties.EPCWords

            Result = True

        Catch ex As Exception

            ErrMsg = "Exception Killing Gen2 Tag"

            Result = False

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' One pass: an inventory with TID data on antenna 1 for 700 ms, keeping only tags whose TID
    ''' came back, then a report of those tags. Each tag then moves through its record states in
    ''' mMassTagMgr. New tags get the next ID and are written unless they already hold it; Pending
    ''' and Error_ReadFailed are retried; Wrote is checked against the expected EPC;
    ''' Error_WriteError is left alone.
    ''' </summary>
    Private Sub ReadMassTag()
        Dim Results As New List(Of C1G2.RFIDTag)
        Dim TagBatch As New List(Of C1G2.RFIDTag)
        Dim TagsRead As Byte
        Dim TotalTagsRead As Integer = 0
        Dim Result As Boolean = False
        Dim TagsInBuffer As Integer = 0
        Dim ErrMsg As String

        Try

            Result = mMercuryComm.IsConnected

            Result = mMercuryComm.ReadTagMultipleWithData(AntennaSelection.Antenna_1, C1G2.MemoryBank.TID, 0UI, CByte(6), CUShort(700), TagsRead)

            TotalTagsRead += TagsRead

            ' The buffer is drained in batches until the reader reports none left.
            If TotalTagsRead > 0 Then
                Do
                    Result = mMercuryComm.GetTagsInBuffer(MetaDataFlags.DEFAULT, TagBatch)

                    For Each BatchTag As C1G2.RFIDTag In TagBatch
                        ' Tags without TID data are dropped before the report and before any
                        ' write.
                        If IsValidTagData(BatchTag.TagData) Then
                            Results.Add(BatchTag)
                        End If
                    Next

                    Result = mMercuryComm.GetNumberTagsInBuffer(TagsInBuffer)
                Loop While TagsInBuffer > 0
            End If

            'Stop if we have errors
            If Not Result Then
                If (mMercuryComm.LastStatusCode <> 0) Then
                    RaiseEvent StatusChange(Me, CtrlState.Faulted)
                End If
            End If

        Catch ex As Exception

            Logger.Log(Logger.LogLevel.ERR, "Exception Reading Mass Tags: {0}", ex.Message)

            RaiseEvent StatusChange(Me, CtrlState.Faulted)

        End Try

        'Inform someone that we have a tag list available
        RaiseEvent RFIDTagsRead(Me, Results)

        ErrMsg = Nothing

        For Each Tag As C1G2.RFIDTag In Results
            If Not mMassTagMgr.ContainsKey(Tag.GetUniqueTagId()) Then
                ' GetValidTagProperties asks the manager for the next ID here, before the
                ' comparison, so it is called for every new tag, including one that already
                ' matches.
                Dim NewTagRecord As TagRecord = New TagRecord(Tag, GetValidTagProperties())

                If NewTagRecord.PreviousEpcMem.EPCString = NewTagRecord.ExpectedEpcMem.EPCString Then
                    NewTagRecord.Status = TagRecord.TagStatus.Verified 'Already holds the expected value
                Else
                    NewTagRecord.Status = TagRecord.TagStatus.Pending

                    ' The write addresses the tag by a select on its current EPC bytes. A failed
                    ' first write marks Error_WriteError, which later passes skip.
                    If WriteMassTag(NewTagRecord.PreviousEpcMem.EPCData, NewTagRecord.ExpectedEpcMem.EPCWords, ErrMsg) Then
                        NewTagRecord.Status = TagRecord.TagStatus.Wrote
                    Else
                        NewTagRecord.Status = TagRecord.TagStatus.Error_WriteError
                    End If
                End If

                ' MassTagRead fires for every new tag, whatever its status, before the record is
                ' stored.
                FireMassTagRead(NewTagRecord)

                mMassTagMgr.UpsertTagRecord(NewTagRecord)
            Else
                Dim TagInList As TagRecord = mMassTagMgr.Item(Tag.GetUniqueTagId())
                Select Case TagInList.Status
                    Case TagRecord.TagStatus.Error_WriteError
                        ' Continue For also skips the upsert below, so the record stays unchanged.
                        Continue For

                    Case TagRecord.TagStatus.Pending,
                            TagRecord.TagStatus.Error_ReadFailed
                        ' A failed retry sets Error_ReadFailed rather than Error_WriteError, so
                        ' the tag is tried again on the next pass.
                        If WriteMassTag(TagInList.PreviousEpcMem.EPCData, TagInList.ExpectedEpcMem.EPCWords, ErrMsg) Then
                            TagInList.Status = TagRecord.TagStatus.Wrote
                            FireMassTagWriteResult(TagInList)
                        Else
                            TagInList.Status = TagRecord.TagStatus.Error_ReadFailed
                        End If

                    Case TagRecord.TagStatus.Wrote
                        'Set this tag to VERIFIED if it now holds what we expected
                        If Tag.EPCData.SequenceEqual(TagInList.ExpectedEpcMem.EPCData) Then
                            ' Becomes Verified once the EPC read in this pass equals the expected
                            ' bytes. A mismatch is rewritten, and this time a failure sets
                            ' Error_WriteError.
                            TagInList.Status = TagRecord.TagStatus.Verified
                            FireMassTagVerifiedResult(TagInList)
                        Else
                            TagInList.Status = TagRecord.TagStatus.Pending

                            If WriteMassTag(TagInList.PreviousEpcMem.EPCData, TagInList.ExpectedEpcMem.EPCWords, ErrMsg) Then
                                TagInList.Status = TagRecord.TagStatus.Wrote
                                FireMassTagWriteResult(TagInList)
                            Else
                                TagInList.Status = TagRecord.TagStatus.Error_WriteError
                            End If
                        End If

                End Select
                ' Verified records match no case in the Select and are only stored again.
                mMassTagMgr.UpsertTagRecord(TagInList)
            End If
        Next
    End Sub

    ''' <summary>A mass-clear tag counts only when its TID came back with it.</summary>
    Private Function IsValidTagData(TagData As UInt16()) As Boolean
        ' An empty array counts as missing, the same as Nothing.
        Return TagData IsNot Nothing AndAlso TagData.Length > 0
    End Function

    Private Function GetValidTagProperties() As C1G2.RFIDTag
        Dim TagProperties As C1G2.RFIDTag = New C1G2.RFIDTag()

        ' The manager's next ID is passed through AsString and ParseHex8 to become the EPC byte
        ' data that the tag is expected to hold.
        TagProperties.EPCData = mMassTagMgr.GetNextTagId().AsString("", "").ParseHex8()

        Return TagProperties
    End Function

    Private Function WriteMassTag(FilterData() As Byte, WriteData() As UInt16, ByRef ErrMsg As String) As Boolean

        Dim Result As Boolean = False

        Try
            ErrMsg = Nothing

            ' The select matches the whole EPC against FilterData starting at bit &H20, the same
            ' addressing KillTag uses.
            Dim Filter As New SelectFilter(SelectContents.Whole, True, False, &H20UI, 0US, FilterData)

            Result = mMercuryComm.C1G2WriteMemoryBank(2UI, C1G2.MemoryBank.EPC, 0UI, Filter, WriteData, CUShort(500))

            If Not Result Then
                ' The failure text comes from the reader's last status message; ReadMassTag does
                ' not pass it on.
                ErrMsg = mMercuryComm.LastStatusMessage
            End If

        Catch ex As Exception

            ErrMsg = "Exception Writing EPC"

            Result = False

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Reports the stored mReaderSerialNumber, whereas ConnectToReader reports
    ''' MercuryComm.ReaderSerialNumber.
    ''' </summary>
    Private Sub UpdateReaderInformation()
        If Not mMercuryComm.IsConnected Then
            RaiseEvent StatusChange(Me, CtrlState.Faulted)
        Else
            RaiseEvent ReaderInformationChange(Me, mMercuryComm.ReaderInfo, mReaderSerialNumber)
        End If
    End Sub

    Private Sub GenericTimeoutCallback(state As Object)
        ' Runs on a timer thread; queuing the event keeps all state changes on the worker.
        mEventQueue.Enqueue(New CtrlEvent(CtrlEventId.ProcessTimeout))
    End Sub

    Private Sub FireMassTagRead(TagRec As TagRecord)
        RaiseEvent MassTagRead(Me, TagRec)

    End Sub

    Private Sub FireMassTagWriteResult(TagRec As TagRecord)
        ' Always reports success with no message; failed writes are not raised through this
        ' method.
        RaiseEvent MassTagWriteResult(Me, TagRec, True, Nothing)

    End Sub

    Private Sub FireMassTagVerifiedResult(TagRec As TagRecord)
        RaiseEvent MassTagVerified(Me, TagRec)

    End Sub

    Public Shared Function DetectUSBReader(ByRef SerialNumber As String) As Boolean
        Dim devInfo As RenleTro.FTDI.FTDI.DeviceInfo = Nothing
        ' Asks only for device index 0; SerialNumber is left unchanged when no device is found.
        FTDIUSBConnection.GetConnectedDevices(0UI, devInfo)

        If devInfo IsNot Nothing Then
            SerialNumber = devInfo.SerialNumber
        End If

        Return (devInfo IsNot Nothing)

    End Function

    ''' <summary>
    ''' Probes the port with a separate MercuryComm, using the same baud order as the connects, then
    ''' disconnects so the port is free again. BaudRate is set only on success, and any exception
    ''' returns False.
    ''' </summary>
    Public Shared Function DetectReader(ComPort As String, ByRef BaudRate As Integer) As Boolean

        Dim fResult As Boolean = False

        Dim TestMC As New MercuryComm

        Try

            For Each TestBaudRate As Integer In BaudRateList
                TestMC.Connect(ComPort, TestBaudRate)

                If TestMC.IsConnected Then
                    BaudRate = TestBaudRate
                    Exit For
                End If
            Next

            fResult = TestMC.IsConnected

            'Free up the comport
            TestMC.Disconnect()
            TestMC = Nothing

        Catch ex As Exception

            fResult = False

        End Try

        Return fResult

    End Function

End Class
