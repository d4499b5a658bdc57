' Builds successive ACTUATOR128 tag identifiers from a manufacture date and a 16-bit serial
' counter, plus filter, part number, manufacturer and station values set when the object is
' created. PeekNextTag and GetNextTag both call GetNextTagId, which gets the candidate date and
' serial back from Build through ByRef arguments. Only GetNextTag writes them back into the stored
' state. Build can throw IndexOutOfRangeException, so a peek can fail just as a fetch can.
Option Explicit On
Option Strict On

Imports RenleTro.Banjo
Imports RenleTro.RFID.EPCglobal
Imports App.Holders

Public Class TagManager
    Protected mFilterValue As ACTUATOR128.FilterValues = CType(ResourceReader.ReadInt32(616), ACTUATOR128.FilterValues)
    Protected mPartNumber As String = StringTable.ReadString(4512)
    Protected mMfrCode As Byte = CByte(ResourceReader.ReadInt32(620))
    Protected mStationId As Byte = CByte(ResourceReader.ReadInt32(624))
    ''' <summary>
    ''' Starts at construction time rather than at a passed-in date, so the first Build compares
    ''' today's date with today's date.
    ''' </summary>
    Protected mLastMfrDateTime As DateTime = DateTime.UtcNow
    Protected mLastSerialNumber As UInt16

    Public Sub New(LastSerialNumber As UInt16)
        mLastSerialNumber = LastSerialNumber
    End Sub

    Public Property PartNumber As String
        Get
            Return mPartNumber
        End Get
        Set(value As String)
            mPartNumber = value
        End Set
    End Property

    Public ReadOnly Property SerialNumberLimitReached As Boolean
        Get
            Return mLastSerialNumber = ResourceReader.ReadInt32(584)
        End Get
    End Property

    Public Function PeekNextTag() As ACTUATOR128
        Return GetNextTagId(False)
    End Function

    Public Function GetNextTag() As ACTUATOR128
        Return GetNextTagId(True)
    End Function

    ''' <summary>
    ''' Works on local copies so that peeking leaves the stored date and serial untouched.
    ''' </summary>
    Protected Function GetNextTagId(Advance As Boolean) As ACTUATOR128
        Try
            Dim CurMfrDateTime As DateTime = mLastMfrDateTime
            Dim CurMfrSerialNumber As UInt16 = mLastSerialNumber

            Dim RetTag As ACTUATOR128 = Build(CurMfrDateTime, CurMfrSerialNumber)

            If (Advance) Then
                If (RetTag Is Nothing) Then
                Else
                    mLastMfrDateTime = CurMfrDateTime
                    mLastSerialNumber = CurMfrSerialNumber
                End If
            End If

            Return RetTag
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Protected Function Build(ByRef CurMfrDateTime As DateTime, ByRef CurSerialNumber As UInt16) As ACTUATOR128
        Dim CurDateTime As DateTime = DateTime.UtcNow
        Dim CurDate As DateTime = CurDateTime.Date

        ' The candidate starts from the stored date cut to midnight and the stored serial.
        CurMfrDateTime = mLastMfrDateTime.Date
        CurSerialNumber = mLastSerialNumber

        If (CurDate.Date.CompareTo(CurMfrDateTime) = ResourceReader.ReadInt32(596)) Then
            Throw New IndexOutOfRangeException(StringTable.ReadString(4342))
        Else
            ' When this comparison matches, the date moves to now and the serial restarts from a
            ' configured value before the increment below.
            If (CurDate.Date.CompareTo(CurMfrDateTime) = ResourceReader.ReadInt32(600)) Then
                CurMfrDateTime = DateTime.UtcNow
                CurSerialNumber = CUShort(ResourceReader.ReadInt32(604))
            End If

            If (CurSerialNumber = ResourceReader.ReadInt32(608)) Then
                Throw New IndexOutOfRangeException(StringTable.ReadString(4455))
            End If

            ' CUShort throws OverflowException if the sum goes above 65535.
            CurSerialNumber = CUShort(CurSerialNumber + ResourceReader.ReadInt32(612))
        End If

        Return New ACTUATOR128(mFilterValue, PartNumber, mMfrCode, mStationId, CurMfrDateTime.Date, CurSerialNumber)
    End Function
End Class
