Public Class MercuryRspFrame : Inherits MercuryFrame
    ''' <summary>
    ''' The status flag is set, so GetFrameBytes writes Status after the command.
    ''' </summary>
    Public Sub New(ByVal Cmd As Byte, ByVal Status As UInt16)
        MyBase.New(Cmd, Status)
    End Sub

    Public Sub New(ByVal Cmd As Byte, ByVal Status As UInt16, ByVal Data As Byte())
        MyBase.New(Cmd, Status, Data)
    End Sub

    Public Sub New(ByVal Frame As MercuryFrame)
        MyBase.New(Frame)
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Command Code
    ''' </summary>
    Public ReadOnly Property Command() As Byte
        Get
            Command = mCmdCode
        End Get
    End Property

    ''' <summary>
    ''' Status Code
    ''' </summary>
    Public ReadOnly Property Status() As UInt16
        Get
            Status = mStatus
        End Get
    End Property
#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' Convert the Frame object to a RspFrame, returning Nothing when no Frame is given.
    ''' </summary>
    ''' <param name="Frame">The MercuryFrame to be converted.</param>
    ''' <returns>The converted MercuryRspFrame or Nothing.</returns>
    Public Shared Function TryCreate(ByVal Frame As MercuryFrame) As MercuryRspFrame
        If Frame IsNot Nothing Then
            ' Fields are copied as they stand. A frame without status keeps the flag off, and
            ' Status still reads whatever the source held.
            Return New MercuryRspFrame(Frame)
        End If

        Return Nothing
    End Function
#End Region

End Class
