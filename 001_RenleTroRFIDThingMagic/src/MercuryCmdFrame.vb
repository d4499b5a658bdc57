Public Class MercuryCmdFrame : Inherits MercuryFrame
    Public Sub New(ByVal Cmd As Byte)
        MyBase.New(Cmd)
    End Sub

    ''' <summary>
    ''' Builds a frame without a status field, so GetFrameBytes writes only the length, command and
    ''' data between the address and the CRC.
    ''' </summary>
    Public Sub New(ByVal Cmd As Byte, ByVal Data As Byte())
        MyBase.New(Cmd, Data)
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
#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' Convert the Frame object to a CmdFrame, returning Nothing when no Frame is given.
    ''' </summary>
    ''' <param name="Frame">The MercuryFrame to be converted.</param>
    ''' <returns>The converted MercuryCmdFrame or Nothing.</returns>
    Public Shared Function TryCreate(ByVal Frame As MercuryFrame) As MercuryCmdFrame
        ' The copy keeps the source's status flag, so a frame taken from a parsed reply still
        ' writes its status word when serialized.
        If Frame IsNot Nothing Then
            Return New MercuryCmdFrame(Frame)
        End If

        Return Nothing
    End Function
#End Region

End Class
