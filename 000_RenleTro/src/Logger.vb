Imports System.Collections.Generic

''' <summary>Process-wide logging: messages go to every registered handler whose level admits them.</summary>
Public NotInheritable Class Logger

    ''' <summary>Levels in ascending severity.</summary>
    Public Enum LogLevel As Integer
        ''' <summary>
        ''' Each value is a bit position in the level mask; only values from 0 to 30 can be
        ''' filtered.
        ''' </summary>
        Verbose
        Trace
        Debug
        Info
        Warning
        [Error]
        ''' <summary>
        ''' ERR has the same value as Error, so both share one mask bit.
        ''' </summary>
        ERR = [Error]
    End Enum

    Private Shared ReadOnly mLock As New Object
    Private Shared ReadOnly mHandlers As New List(Of LogHandler)
    ''' <summary>
    ''' -1 has every bit set, so every level is admitted until SetLogLevel narrows the mask.
    ''' </summary>
    Private Shared mLevelMask As Integer = -1
    ''' <summary>
    ''' Remembered so that OpenLog adds a file handler only once.
    ''' </summary>
    Private Shared mFileHandler As FileLogHandler

    Private Sub New()
    End Sub

    Public Shared Sub AddLogHandler(handler As LogHandler)
        SyncLock mLock
            ' Null handlers and ones already registered are ignored, so registering twice does not
            ' duplicate output.
            If handler IsNot Nothing AndAlso Not mHandlers.Contains(handler) Then mHandlers.Add(handler)
        End SyncLock
    End Sub

    ''' <summary>Adds a file handler writing to the application's log file (once).</summary>
    Public Shared Sub OpenLog(Optional fileName As String = Nothing)
        SyncLock mLock
            If mFileHandler IsNot Nothing Then Return
            If String.IsNullOrEmpty(fileName) Then
                ' Without a name, the log goes to a RenleTro folder under the local application
                ' data folder, named after the application domain's friendly name plus .log.
                Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "RenleTro")
                IO.Directory.CreateDirectory(folder)
                fileName = IO.Path.Combine(folder, AppDomain.CurrentDomain.FriendlyName & ".log")
            End If
            ' The file handler takes every level, so only the global mask limits what reaches it.
            mFileHandler = New FileLogHandler(LogLevel.Verbose, fileName)
            mHandlers.Add(mFileHandler)
        End SyncLock
    End Sub

    ''' <summary>Mask admitting the given level and every more severe one.</summary>
    Public Shared Function GetLogLevelMask(minimum As LogLevel) As Integer
        Dim mask As Integer = 0
        ' Example: minimum Info (3) sets bits 3, 4 and 5, giving &H38 (56). A negative minimum is
        ' treated as Verbose.
        For level As Integer = Math.Max(0, CInt(minimum)) To CInt(LogLevel.Error)
            mask = mask Or (1 << level)
        Next
        Return mask
    End Function

    Public Shared Sub SetLogLevel(mask As Integer)
        mLevelMask = mask
    End Sub

    Public Shared Sub Log(level As LogLevel, format As String, ParamArray args() As Object)
        Dispatch(level, format, args, False)
    End Sub

    Public Shared Sub LogDebug(format As String, ParamArray args() As Object)
        Dispatch(LogLevel.Debug, format, args, False)
    End Sub

    Public Shared Sub LogMsg(level As LogLevel, format As String, ParamArray args() As Object)
        Dispatch(level, format, args, False)
    End Sub

    Public Shared Sub LogMessage(level As LogLevel, format As String, ParamArray args() As Object)
        Dispatch(level, format, args, False)
    End Sub

    ''' <summary>Logs and flushes the handlers at once.</summary>
    Public Shared Sub LogImmediate(level As LogLevel, format As String, ParamArray args() As Object)
        Dispatch(level, format, args, True)
    End Sub

    Private Shared Function Admitted(level As LogLevel) As Boolean
        Dim bit = CInt(level)
        ' Levels outside 0 to 30 have no bit in an Integer mask, so they are always admitted.
        If bit < 0 OrElse bit > 30 Then Return True
        Return (mLevelMask And (1 << bit)) <> 0
    End Function

    Private Shared Sub Dispatch(level As LogLevel, format As String, args() As Object, flush As Boolean)
        ' There are two filters: first the global mask, then each handler's MinimumLevel.
        If Not Admitted(level) Then Return
        Dim targets As LogHandler()
        SyncLock mLock
            ' Handlers are copied under the list lock, and writing happens outside it, so a slow
            ' handler does not hold up registration or other threads.
            targets = mHandlers.FindAll(Function(h) level >= h.MinimumLevel).ToArray()
        End SyncLock
        If targets.Length = 0 Then Return
        Dim text = FormatText(format, args)
        ' One timestamp is taken, so every handler shows the same time for the message.
        Dim now = DateTime.Now
        For Each handler In targets
            Try
                ' Locking each handler keeps lines from concurrent threads from mixing inside one
                ' writer. A handler's exception is dropped, so logging never throws to the caller.
                SyncLock handler
                    handler.Write(level, now, text)
                    If flush Then handler.Flush()
                End SyncLock
            Catch
            End Try
        Next
    End Sub

    Private Shared Function FormatText(format As String, args() As Object) As String
        If format Is Nothing Then format = String.Empty
        ' Without arguments the format is returned as it is, so braces in a plain message need no
        ' escaping.
        If args Is Nothing OrElse args.Length = 0 Then Return format
        Try
            Return String.Format(format, args)
        Catch ex As FormatException
            ' A format that does not match its arguments is logged as raw text instead of
            ' throwing.
            Return format
        End Try
    End Function
End Class

''' <summary>A destination for log messages at or above MinimumLevel.</summary>
Public MustInherit Class LogHandler
    Protected Sub New(minimumLevel As Logger.LogLevel)
        Me.MinimumLevel = minimumLevel
    End Sub

    Public Property MinimumLevel As Logger.LogLevel

    Public MustOverride Sub Write(level As Logger.LogLevel, time As DateTime, message As String)

    Public Overridable Sub Flush()
    End Sub
End Class

''' <summary>Writes to the attached debugger and the trace listeners.</summary>
Public Class DebugLogHandler : Inherits LogHandler
    Public Sub New(minimumLevel As Logger.LogLevel)
        MyBase.New(minimumLevel)
    End Sub

    Public Overrides Sub Write(level As Logger.LogLevel, time As DateTime, message As String)
        Dim line = String.Format("{0:HH:mm:ss.fff} [{1}] {2}", time, level, message)
        Diagnostics.Trace.WriteLine(line)
        ' Debugger.Log is called only when a debugger is logging, and the level's number is passed
        ' as its level.
        If Diagnostics.Debugger.IsLogging Then Diagnostics.Debugger.Log(CInt(level), "RenleTro", line & Environment.NewLine)
    End Sub
End Class

''' <summary>Appends to a text file.</summary>
Friend Class FileLogHandler : Inherits LogHandler
    Private ReadOnly mWriter As IO.StreamWriter

    Public Sub New(minimumLevel As Logger.LogLevel, fileName As String)
        MyBase.New(minimumLevel)
        ' The file is opened for appending, so entries from earlier runs are kept. Lines stay in
        ' the writer's buffer until Flush, which LogImmediate triggers.
        mWriter = New IO.StreamWriter(fileName, True)
    End Sub

    Public Overrides Sub Write(level As Logger.LogLevel, time As DateTime, message As String)
        mWriter.WriteLine("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}", time, level, message)
    End Sub

    Public Overrides Sub Flush()
        mWriter.Flush()
    End Sub
End Class
