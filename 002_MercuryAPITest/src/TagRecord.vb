Imports RenleTro.RFID.ThingMagic

''' <summary>One tag of a mass clear: the EPC it was read with, the EPC it is to hold, and how far it got.</summary>
Public Class TagRecord
    Public Enum TagStatus
        Pending
        Wrote
        Verified
        Error_WriteError
        Error_ReadFailed
    End Enum

    ''' <param name="Read">The tag as it was first read (its unique id is taken from it).</param>
    ''' <param name="Expected">The EPC the tag is to hold.</param>
    Public Sub New(Read As C1G2.RFIDTag, Expected As C1G2.RFIDTag)
        PreviousEpcMem = Read
        ExpectedEpcMem = Expected
        TID = Read.GetUniqueTagId()
    End Sub

    Public ReadOnly Property PreviousEpcMem As C1G2.RFIDTag
    Public ReadOnly Property ExpectedEpcMem As C1G2.RFIDTag
    Public Property Status As TagStatus

    ''' <summary>The tag's unique id, which an EPC rewrite leaves unchanged: the record's key.</summary>
    Public ReadOnly Property TID As String

    Public ReadOnly Property EPC As String
        Get
            Return TID
        End Get
    End Property

    ''' <summary>The tag as it is to be.</summary>
    Public ReadOnly Property Tag As C1G2.RFIDTag
        Get
            Return ExpectedEpcMem
        End Get
    End Property
End Class
