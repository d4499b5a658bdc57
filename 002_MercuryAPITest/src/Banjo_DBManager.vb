' Reads and writes tag observation records in a SQL Server database through table-valued functions
' and a stored procedure, and tracks whether that database can be reached. Each public query opens
' its own connection from GetConnectionString through TryOpenConnection, runs one command, catches
' exceptions from the query and reports the outcome as a DBResponse carrying an ErrorCode.
' TryOpenConnection also updates the shared service status: each open attempt against the
' configured catalog sets the status to Open or Closed and raises DBConnectionStateChange when the
' state flips. IsServiceOnline reads that same shared status, so it reflects the most recent
' connection attempt rather than a live probe.
Option Explicit On
Option Strict On
Option Infer Off
Imports RenleTro
Imports RenleTro.Banjo
Imports RenleTro.Logger
Imports System.Data.SqlClient
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Public Class Banjo_DBManager

#Region "Service Status"
    ''' <summary>
    ''' Server and catalog used by GetConnectionString; DatabaseName is also compared with the
    ''' catalog of each opened connection to decide whether that attempt updates _serviceStatus.
    ''' </summary>
    Private Const SERVER_NAME As String = "server03"
    Private Const DatabaseName As String = "Banjo_GalaxyTrack"
    ''' <summary>
    ''' This is the only name IsServiceOnline recognizes; any other name is reported offline.
    ''' </summary>
    Public Const GalaxyTrackDB_ServiceName As String = "GlxyTrk DB"
    ''' <summary>
    ''' Raised from Set_ServiceState only when the state actually changes, with the shared
    ''' ServiceStatus as its argument.
    ''' </summary>
    Public Shared Event DBConnectionStateChange As ServiceStateChangedDelegate
    ''' <summary>
    ''' Shared across all calls and written by every TryOpenConnection on the configured catalog.
    ''' </summary>
    Friend Shared _serviceStatus As ServiceStatus = New ServiceStatus(GalaxyTrackDB_ServiceName)

#End Region

    ''' <summary>
    ''' Reads the first row of GetLastInitializedTag for the manufacturer and station and parses its
    ''' tag column from JSON into ActTag. ActTag is cleared first, so callers see Nothing on every
    ''' failure path. The outcomes are SUCCESS, NO_DATA when no row comes back, EXCEPTION_THROWN
    ''' with the message, or NOT_CONNECTED.
    ''' </summary>
    Public Shared Function GetLastInitializedTag(MfrCode As Integer, StationId As Integer, ByRef ActTag As ACTUATOR128) As DBResponse
        Dim S As New Stopwatch
        Dim resp As New DBResponse(ErrorCode.SUCCESS, "")

        ActTag = Nothing
        Using conn As New SqlConnection(GetConnectionString())
            If TryOpenConnection(conn) Then
                Try
                    Using cmd As SqlCommand = conn.CreateCommand
                        cmd.CommandText = "SELECT * from GetLastInitializedTag(@MfrCode,@StationId)"

                        cmd.Parameters.AddWithValue("@MfrCode", MfrCode)
                        cmd.Parameters.AddWithValue("@StationId", StationId)

                        Using rdr As SqlDataReader = cmd.ExecuteReader()
                            If rdr.Read = True Then
                                ' Only the first row is used. SafeString is given Nothing as its
                                ' default, and the result goes straight to the JSON parser.
                                ActTag = JSONParser.ParseACT_JSON(SafeString(rdr("tag"), Nothing, False))
                                resp.ClearError()
                            Else
                                resp.SetError(ErrorCode.NO_DATA, "No Records Returned")
                            End If
                        End Using
                    End Using


                Catch ex As Exception
                    resp.SetError(ErrorCode.EXCEPTION_THROWN, ex.Message)
                    ' Breaks into the debugger in debug builds so failures get noticed; in release
                    ' builds only the error code is returned.
                    Debug.Assert(False)
                End Try
            Else
                ' The open failure has already been logged and the service status updated inside
                ' TryOpenConnection.
                resp.SetError(ErrorCode.NOT_CONNECTED)
            End If
        End Using
        Return resp
    End Function
    ''' <summary>
    ''' Follows the same flow as GetLastInitializedTag, with the manufacturing date passed as a
    ''' third function argument; the response starts as UNDEFINED, but every path sets a final code.
    ''' </summary>
    Public Shared Function GetLastInitializedTagOnDate(MfrCode As Integer, StationId As Integer, MfrDate As DateTime, ByRef ActTag As ACTUATOR128) As DBResponse
        Dim S As New Stopwatch
        Dim resp As New DBResponse(ErrorCode.UNDEFINED, "")

        ActTag = Nothing
        Using conn As New SqlConnection(GetConnectionString())
            If TryOpenConnection(conn) Then
                Try
                    Using cmd As SqlCommand = conn.CreateCommand
                        cmd.CommandText = "SELECT * from GetLastInitializedTagOnDate(@MfrCode,@StationId,@MfrDate)"

                        cmd.Parameters.AddWithValue("@MfrCode", MfrCode)
                        cmd.Parameters.AddWithValue("@StationId", StationId)
                        ' AddWithValue infers the SQL type from the DateTime value.
                        cmd.Parameters.AddWithValue("@MfrDate", MfrDate)

                        Using rdr As SqlDataReader = cmd.ExecuteReader()
                            If rdr.Read = True Then
                                ActTag = JSONParser.ParseACT_JSON(SafeString(rdr("tag"), Nothing, False))
                                resp.ClearError()
                            Else
                                resp.SetError(ErrorCode.NO_DATA, "No Records Returned")
                            End If
                        End Using
                    End Using


                Catch ex As Exception
                    resp.SetError(ErrorCode.EXCEPTION_THROWN, ex.Message)
                    Debug.Assert(False)
                End Try
            Else
                resp.SetError(ErrorCode.NOT_CONNECTED)
            End If
        End Using
        Return resp
    End Function
    ''' <summary>
    ''' Returns the last Tag Init Record.
    ''' </summary>
    ''' <param name="ActTag">Actuator Object to get observation for.</param>
    Public Shared Function GetTagInitRecord(ActTag As ACTUATOR128, ByRef TagObs As TagObservation) As DBResponse
        Dim S As New Stopwatch
        Dim resp As New DBResponse(ErrorCode.UNDEFINED, "")
        ' TagObs stays Nothing unless a row is read.
        TagObs = Nothing
        Using conn As New SqlConnection(GetConnectionString())
            If TryOpenConnection(conn) Then
                Try
                    Using cmd As SqlCommand = conn.CreateCommand
                        cmd.CommandText = "SELECT * from GetTagInitializationByTag(@Tag)"

                        cmd.Parameters.AddWithValue("@Tag", ACTUATOR128.Serialize(ActTag))

                        Using rdr As SqlDataReader = cmd.ExecuteReader()
                            If rdr.Read = True Then
                                TagObs = New TagObservation
                                With TagObs
                                    .ObservationDate = SafeDate(rdr("obs_dt"), DateTime.MinValue)
                                    ' The stored tag comes back as JSON, while the lookup key was
                                    ' the ACTUATOR128.Serialize output.
                                    .Tag = JSONParser.ParseACT_JSON(SafeString(rdr("tag"), String.Empty, False))
                                    .RFIDTID = SafeString(rdr("rfid_tid"), String.Empty, False)
                                    .Antenna = SafeInt(rdr("in_ant"), 0)
                                    .StationName = SafeString(rdr("station_name"), String.Empty, False)
                                    .StationDesc = SafeString(rdr("station_desc"), "", False)
                                    .ErrorCode = SafeInt(rdr("error_code"), 0)
                                End With
                                resp.ClearError()
                            Else
                                resp.SetError(ErrorCode.NO_DATA, "No Records Returned")
                            End If
                        End Using
                    End Using


                Catch ex As Exception
                    resp.SetError(ErrorCode.EXCEPTION_THROWN, ex.Message)
                    Debug.Assert(False)
                End Try
            Else
                resp.SetError(ErrorCode.NOT_CONNECTED)
            End If
        End Using
        Return resp
    End Function


    ''' <summary>
    ''' Wraps LogTagObservation_Internal with its own connection and timing. A False result from the
    ''' internal call, whether from zero rows affected or a caught exception, is reported as
    ''' NO_DATA. The debug log line is written on every path, including NOT_CONNECTED.
    ''' </summary>
    Public Shared Function LogTagObservation(TagObs As TagObservation) As DBResponse
        Dim Stopper As Stopwatch = Stopwatch.StartNew
        Dim resp As DBResponse = New DBResponse(ErrorCode.UNDEFINED, "")
        Using conn As New SqlConnection(GetConnectionString())
            If TryOpenConnection(conn) Then
                If LogTagObservation_Internal(conn, TagObs) = True Then
                    resp.ClearError()
                Else
                    resp.SetError(ErrorCode.NO_DATA)
                End If
            Else
                resp.SetError(ErrorCode.NOT_CONNECTED)
            End If
        End Using
        Stopper.Stop()
        ' This runs after the connection is disposed, so the elapsed time covers opening, the
        ' insert and closing.
        LogImmediate(LogLevel.Debug, "Tag Observation Added to DB for {0}; Elapsed Time {1}MS", TagObs.ToString, Stopper.ElapsedMilliseconds.ToString)
        Return resp
    End Function
    ''' <summary>
    ''' Inserts one observation through InsertTagObservation on a connection the caller has already
    ''' opened. Returns True only when ExecuteNonQuery reports a nonzero count. Exceptions are
    ''' logged and turned into False so the caller can map them to a response code.
    ''' </summary>
    Private Shared Function LogTagObservation_Internal(CN As SqlConnection, TagObs As TagObservation) As Boolean
        Dim r As Boolean = False
        'GalaxyTrack.InsertTagObservation
        Try
            Using cmd As SqlCommand = CN.CreateCommand
                cmd.CommandText = "InsertTagObservation"
                cmd.CommandType = CommandType.StoredProcedure

                cmd.Parameters.AddWithValue("obs_dt", TagObs.ObservationDate)
                cmd.Parameters.AddWithValue("tag", ACTUATOR128.Serialize(TagObs.Tag))
                cmd.Parameters.AddWithValue("rfid_tid", TagObs.RFIDTID)
                ' Each type branch adds the same three parameters. Type and subtype are sent as
                ' the Unicode code of the returned character; for example, a character 'A' is sent
                ' as 65. dev_id repeats the serialized tag. If the tag matches none of the three
                ' type checks, these parameters are not added.
                If Not TagObs.Tag Is Nothing Then
                    If TypeOf (TagObs.Tag) Is ACTUATOR128 Then
                        cmd.Parameters.AddWithValue("tag_type_code", AscW(TagObs.Tag.ActuatorType(True)))
                        cmd.Parameters.AddWithValue("tag_subtype_code", AscW(TagObs.Tag.ObjectType))
                        cmd.Parameters.AddWithValue("dev_id", ACTUATOR128.Serialize(TagObs.Tag))
                    ElseIf TypeOf (TagObs.Tag) Is Epc96Data Then
                        cmd.Parameters.AddWithValue("tag_type_code", AscW(TagObs.Tag.ActuatorType(True)))
                        cmd.Parameters.AddWithValue("tag_subtype_code", AscW(TagObs.Tag.ObjectType))
                        cmd.Parameters.AddWithValue("dev_id", ACTUATOR128.Serialize(TagObs.Tag))
                    ElseIf TypeOf (TagObs.Tag) Is VALVE128 Then
                        cmd.Parameters.AddWithValue("tag_type_code", AscW(TagObs.Tag.ActuatorType(True)))
                        cmd.Parameters.AddWithValue("tag_subtype_code", AscW(TagObs.Tag.ObjectType))
                        cmd.Parameters.AddWithValue("dev_id", ACTUATOR128.Serialize(TagObs.Tag))
                    End If
                Else
                    ' With no tag, the three columns are passed explicitly as database NULL.
                    cmd.Parameters.AddWithValue("tag_type_code", DBNull.Value)
                    cmd.Parameters.AddWithValue("tag_subtype_code", DBNull.Value)
                    cmd.Parameters.AddWithValue("dev_id", DBNull.Value)
                End If
                cmd.Parameters.AddWithValue("in_ant", TagObs.Antenna)
                cmd.Parameters.AddWithValue("station_name", TagObs.StationName)
                cmd.Parameters.AddWithValue("error_code", TagObs.ErrorCode)
                ' Any nonzero count counts as success, including the -1 that ExecuteNonQuery
                ' returns when the procedure runs with SET NOCOUNT ON.
                r = (cmd.ExecuteNonQuery <> 0)
            End Using
        Catch ex As Exception
            r = False
            LogImmediate(LogLevel.Error, "Error logging Tag Observation: {0}: {1}", TagObs.ToString, ex.Message)
            Debug.Assert(False)
        End Try
        Return r
    End Function

    ''' <summary>
    ''' Opens and disposes a connection for any given string; if that string targets the configured
    ''' catalog, the result also updates the shared status.
    ''' </summary>
    Friend Shared Function TestConnection(connString As String) As Boolean
        Dim r As Boolean = False
        Using conn As New SqlConnection(connString)
            r = TryOpenConnection(conn)
        End Using
        Return r
    End Function
    ''' <summary>
    ''' ErrMsg is overwritten on every call, but the event fires only on an Open/Closed transition;
    ''' for example, two failures in a row raise it once. Listeners receive the shared object
    ''' itself.
    ''' </summary>
    Private Shared Sub Set_ServiceState(ss As ServiceStatus, CN_Good As Boolean, MSG As String)
        Dim s As ServiceStatus.ServiceState = ServiceStatus.ServiceState.Closed
        ss.ErrMsg = MSG
        If CN_Good = True Then
            s = ServiceStatus.ServiceState.Open
        Else
            s = ServiceStatus.ServiceState.Closed
        End If
        If ss.State <> s Then
            ss.State = s
            RaiseEvent DBConnectionStateChange(ss)
        End If
    End Sub
    ''' <summary>
    ''' Opens CN and reports whether it reached Open. Exceptions are caught and logged, and their
    ''' message is returned through MSG, so callers only need the Boolean. On success MSG keeps its
    ''' incoming value, normally empty, and that value becomes the status ErrMsg.
    ''' </summary>
    Friend Shared Function TryOpenConnection(CN As SqlConnection, Optional ByRef MSG As String = "") As Boolean
        Dim res As Boolean = False
        Dim ex0 As Exception
        Try
            CN.Open()
            res = (CN.State = ConnectionState.Open)
        Catch ex As Exception
            res = False
            ex0 = ex
            MSG = ex.Message
            LogImmediate(LogLevel.Error, "Error in connection to database: {0}", ex.Message)
            Debug.Assert(False)
        End Try
        ' CN.Database gives the catalog named in the connection string even when opening failed,
        ' so failures on the configured catalog still mark the service Closed.
        Dim ServerName As String = CN.Database
        If ServerName = DatabaseName Then
            Set_ServiceState(_serviceStatus, res, MSG)
        End If
        Return res
    End Function
    Friend Shared Function IsServiceOnline(ServiceName As String) As Boolean
        Dim res As Boolean
        Select Case ServiceName
            Case GalaxyTrackDB_ServiceName
                ' Reflects the last recorded open attempt; before any attempt it is whatever state
                ' ServiceStatus starts with.
                res = (Banjo_DBManager._serviceStatus.State = ServiceStatus.ServiceState.Open)
            Case Else
                res = False
        End Select
        Return res
    End Function
    Friend Shared Function GetConnectionString() As String
        ' Uses integrated Windows security, so no user or password is placed in the string.
        Return CreateDB_ConnectionString(SERVER_NAME, DatabaseName, True, Nothing, Nothing)
    End Function
    ''' <summary>
    ''' SqlConnectionStringBuilder handles the quoting of values. UserID and Password are set only
    ''' when integrated security is off.
    ''' </summary>
    Private Shared Function CreateDB_ConnectionString(ServerName As String, DatabaseNm As String,
                                                    IntegratedSecurity As Boolean, UserId As String, UserPassword As String) As String
        Dim sb As New SqlClient.SqlConnectionStringBuilder()
        sb.DataSource = ServerName
        sb.InitialCatalog = DatabaseNm
        sb.IntegratedSecurity = IntegratedSecurity
        If IntegratedSecurity = False Then
            sb.UserID = UserId
            sb.Password = UserPassword
        End If
        Return sb.ToString
    End Function

End Class 'Banjo_Datamanager
