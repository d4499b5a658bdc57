Imports System.Threading

''' <summary>Base of a class that runs its work on one background thread until told to stop.</summary>
Public MustInherit Class ThreadManager
    ''' <summary>
    ''' ExitEvent and ShutdownEvent both return this same object. Stop and JoinThreads set it, and
    ''' Start resets it.
    ''' </summary>
    Private ReadOnly mExitEvent As New ManualResetEvent(False)
    Private mThread As Thread

    Protected Sub New()
    End Sub

    Public Overridable ReadOnly Property Name As String
        Get
            Return Me.GetType().Name
        End Get
    End Property

    ''' <summary>
    ''' Runs on the worker thread. Stop only sets ExitEvent and waits, so ThreadMain has to return
    ''' once that event is set.
    ''' </summary>
    Protected MustOverride Sub ThreadMain()

    Protected ReadOnly Property ExitEvent As ManualResetEvent
        Get
            Return mExitEvent
        End Get
    End Property

    Protected ReadOnly Property ShutdownEvent As ManualResetEvent
        Get
            Return mExitEvent
        End Get
    End Property

    Public Overridable Sub Start()
        ' Calling Start while the thread is alive does nothing; once the thread has ended, a new
        ' one is created.
        If mThread IsNot Nothing AndAlso mThread.IsAlive Then Return
        ' Reset so that a signal left by an earlier Stop does not make the new thread exit at
        ' once.
        mExitEvent.Reset()
        mThread = New Thread(AddressOf Run) With {.IsBackground = True, .Name = Name}
        mThread.Start()
    End Sub

    Private Sub Run()
        Try
            ThreadMain()
        Catch ex As Exception
            ' Logged here because an exception left unhandled on a thread ends the whole process.
            Logger.Log(Logger.LogLevel.Error, "{0} thread failed: {1}", Name, ex.Message)
        End Try
    End Sub

    Public Overridable Function [Stop](Optional timeout_ms As Integer = Timeout.Infinite) As Boolean
        mExitEvent.Set()
        Dim t = mThread
        ' No thread yet, or a Stop called from the worker itself, counts as stopped without
        ' waiting, since a thread cannot join itself.
        If t Is Nothing OrElse t Is Thread.CurrentThread Then Return True
        Return t.Join(timeout_ms)
    End Function

    ''' <summary>Signals every manager to exit, then waits for all of them within one deadline.</summary>
    Public Shared Function JoinThreads(timeout_ms As Integer, ParamArray managers() As ThreadManager) As Boolean
        Dim live = Array.FindAll(managers, Function(m) m IsNot Nothing)
        ' Every manager is signalled before any join so all shut down in parallel, and one
        ' deadline bounds the total wait. For example, with 1000 ms, a first join that takes 700
        ' ms leaves at most 300 ms for the rest.
        For Each m In live
            m.mExitEvent.Set()
        Next
        Dim deadline = DateTime.UtcNow.AddMilliseconds(timeout_ms)
        Dim allJoined = True
        For Each m In live
            Dim t = m.mThread
            If t Is Nothing OrElse t Is Thread.CurrentThread Then Continue For
            Dim left = CInt(Math.Max(0, (deadline - DateTime.UtcNow).TotalMilliseconds))
            If Not t.Join(left) Then allJoined = False
        Next
        Return allJoined
    End Function
End Class
