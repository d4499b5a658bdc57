''' <summary>
''' Base class for result messages that carry an error code and its text. New instances start at
''' Success with an empty message, and SetError and ClearError always change both fields together.
''' IsError is true for any code other than Success, and IsTxError is true for codes at or above
''' RFID_ERROR in the enum's order.
''' </summary>
Public MustInherit Class CoreMessage
  Public ErrCode As ErrorCode
  Public ErrMsg As String

  Public Sub New()
    MyBase.New()
    ErrCode = ErrorCode.Success
    ErrMsg = ""
  End Sub

  Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
    Me.New()
    Me.ErrCode = ErrCode
    Me.ErrMsg = ErrMsg
  End Sub

  Public Sub New(Msg As CoreMessage)
    Me.ErrCode = Msg.ErrCode
    Me.ErrMsg = Msg.ErrMsg
  End Sub

  Public Sub SetError(ErrCode As ErrorCode, Optional ErrMsg As String = "")
    Me.ErrCode = ErrCode
    Me.ErrMsg = ErrMsg
  End Sub

  Public Sub ClearError()
    ErrCode = ErrorCode.Success
    ErrMsg = ""
  End Sub

  Public ReadOnly Property IsError As Boolean
    Get
      Return ErrCode <> ErrorCode.Success
    End Get
  End Property

  Public ReadOnly Property IsTxError As Boolean
    Get
      Return ErrCode >= ErrorCode.RFID_ERROR
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return (String.Format("{0}: {1}", ErrCode.ToString(), ErrMsg))
  End Function
End Class
