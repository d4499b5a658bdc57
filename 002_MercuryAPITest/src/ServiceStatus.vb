''' <summary>
''' Holds a named service's state and error text. The one-argument constructor converts the name
''' with CStr and starts the service Closed with no message. SetState replaces the state and message
''' together, and IsOpen is true only for Open.
''' </summary>
Public Class ServiceStatus
  Public ServiceName As String
  Public State As ServiceState
  Public ErrMsg As String

  Public Enum ServiceState
    Unknown
    Open
    Closed
  End Enum

  Public Sub New()
  End Sub

  Public Sub New(ServiceName As Object)
    Me.New(CStr(ServiceName), ServiceState.Closed, Nothing)
  End Sub

  Public Sub New(ServiceName As String, State As ServiceState, ErrMsg As String)
    Me.ServiceName = ServiceName
    Me.State = State
    Me.ErrMsg = ErrMsg
  End Sub

  Public Sub SetState(State As ServiceState, ErrMsg As String)
    Me.State = State
    Me.ErrMsg = ErrMsg
  End Sub

  Public Function IsOpen() As Boolean
    Return (State = ServiceState.Open)
  End Function
End Class
