''' <summary>
''' Result message that adds an optional data payload. Only the three-argument constructor sets
''' Data, passing it through ObjectExt.SafeClone, and ToString appends the payload in parentheses
''' only when it is not Nothing.
''' </summary>
Public Class DBResponse
  Inherits CoreMessage
  Public Data As Object

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    MyBase.New(ErrCode, ErrMsg)
  End Sub

  Public Sub New(ErrCode As ErrorCode, ErrMsg As String, Data As Object)
    MyBase.New(ErrCode, ErrMsg)
    Me.Data = ObjectExt.SafeClone(Data)
  End Sub

  Public Overrides Function ToString() As String
    Dim RetStr As String = String.Format("{0}: {1}", ErrCode.ToString(), ErrMsg)
    If Data IsNot Nothing Then
      RetStr &= String.Format(" ({0})", Data.ToString())
    End If
    Return RetStr
  End Function
End Class
