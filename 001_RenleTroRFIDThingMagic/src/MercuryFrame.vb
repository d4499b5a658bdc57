''' <summary>
''' Holds one frame: command code, optional status word and data. The address is always written as
''' &amp;HFF and skipped when parsing.
''' </summary>
Public Class MercuryFrame
    Private Const mnByteLenCRC As Byte = 255
    Private Const mnByteLenAddress As Byte = 5
    Private Const mnOverheadBytes As Byte = 7
    Private Const mnByteLenStatus As Byte = 255
    Protected mStatusAvailable As Boolean
    Protected mCmdCode As Byte
    Protected mStatus As UInt16
    Protected mData() As Byte

#Region "Constructors"
    Protected Sub New()
        Me.New(Mercury.muNoCmd, Mercury.muErrSuccess)
    End Sub

    Protected Sub New(ByVal CmdCode As Byte)
        Me.New(CmdCode, New Byte() {})
    End Sub

    Protected Sub New(ByVal CmdCode As Byte, ByVal Data() As Byte)
        Initialize(False, CmdCode, Mercury.muErrSuccess, Data)
    End Sub

    Protected Sub New(ByVal CmdCode As Byte, ByVal Status As UInt16)
        Me.New(CmdCode, Status, New Byte() {})
    End Sub

    Protected Sub New(ByVal CmdCode As Byte, ByVal Status As UInt16, ByVal Data() As Byte)
        Initialize(True, CmdCode, Status, Data)
    End Sub

    Protected Sub New(ByVal Frame As MercuryFrame)
        ' Frame must not be Nothing. All of its fields, including the status flag, are carried
        ' over.
        Initialize(Frame.mStatusAvailable, Frame.mCmdCode, Frame.mStatus, Frame.mData)
    End Sub

    ''' <summary>
    ''' Data must not be Nothing, because SetData reads its Length.
    ''' </summary>
    Protected Sub Initialize(ByVal StatusCodeAvailable As Boolean, ByVal CmdCode As Byte, ByVal Status As UInt16, ByVal Data() As Byte)
        mStatusAvailable = StatusCodeAvailable
        mCmdCode = CmdCode
        mStatus = Status
        Me.SetData(Data)
    End Sub
#End Region

#Region "Methods"
    Public Function GetFrameBytes() As Byte()
        ' Data must be at most 255 bytes, because the length field is a single byte written
        ' through CByte.
        Dim Writer As RenleTro.Utility.ByteWriter = New RenleTro.Utility.ByteWriter()

        ' Write length (number of data bytes)
        Writer.Write(CByte(mData.Length))
        ' Write command code.
        Writer.Write(mCmdCode)
        If mStatusAvailable Then
            Writer.Write(mStatus)
        End If
        Writer.Write(mData)
        ' Calculate CRC
        Dim Bytes() As Byte = Writer.GetBytes()
        ' The CRC covers the length, command, status and data, but not the &HFF address byte
        ' written below.
        Dim CRC As UInt16 = CalcCRC(Bytes)

        ' Construct bytes
        Writer = New RenleTro.Utility.ByteWriter()
        Writer.Write(CByte(&HFF))   ' Address
        Writer.Write(Bytes)
        Writer.Write(CRC)

        GetFrameBytes = Writer.GetBytes()
    End Function
#End Region

#Region "Framework Properties"
    Public ReadOnly Property Length() As Byte
        Get
            ' Example: 3 data bytes give 12 with status and 10 without. The Byte result caps data
            ' at 246 bytes with status and 248 without.
            If mStatusAvailable = True Then
                Length = 2 + mData.Length + mnOverheadBytes
            Else
                Length = mData.Length + mnOverheadBytes
            End If
        End Get
    End Property
#End Region

#Region "Data Properties"
    Public ReadOnly Property DataLength() As Integer
        Get
            DataLength = mData.Length
        End Get
    End Property

    Public ReadOnly Property Data() As Byte()
        Get
            Data = mData
        End Get
    End Property

    Public Sub SetData(ByVal Data() As Byte)
        Me.SetData(Data, Data.Length)
    End Sub

    Public Sub SetData(ByVal Data() As Byte, ByVal Length As Integer)
        Me.SetData(Data, 0, Length)
    End Sub

    Public Sub SetData(ByVal Data() As Byte, ByVal Index As Integer, ByVal Length As Integer)
        mData = RenleTro.Utility.ArrayEx.GetSubset(Of Byte)(Data, Index, Length)
    End Sub
#End Region

#Region "Utility Methods"
    Public Overrides Function ToString() As String
        Dim Result As String = Nothing

        Result = String.Format("{0,2:X} (""{1}"") with Command ""{2}"", ", CByte(&HFF), TypeName(Me), mCmdCode)
        If mStatusAvailable = True Then
            Result += Mercury.mstrStatus + " " + CStr(mStatus)
        End If
        If mData IsNot Nothing Then
            Result += RenleTro.Utility.ArrayEx.AsString(mData, " with Data ", "")
        End If
        Return Result
    End Function
#End Region

#Region " Shared Functions "
    Public Shared Function CalcCRC(ByVal Bytes() As Byte) As UInt16
        Return CalcCRC(Bytes, 0, Bytes.Length)
    End Function

    Public Shared Function CalcCRC(ByVal Bytes() As Byte, ByVal Count As Integer) As UInt16
        Return CalcCRC(Bytes, 0, Count)
    End Function

    Public Shared Function CalcCRC(ByVal Bytes() As Byte, ByVal Offset As Integer, ByVal Count As Integer) As UInt16
        ' Modified CRC-16 generator
        ' The bit order of calc is changed from the specification so that we can shift left (instead of right)
        ' as we calculate each bit.  This was done so we can use bit masking to get the carry bit w/o loss of
        ' data when checking to see if we should do the crc polynomial xor after the shift left operation.  The
        ' width of the crc polynomial is adjusted as well to compensate for the shift left operation.
        ' This mod results in a significant performance gain (Shift vs Rotate).
        Dim intOffset As Integer

        ' The register starts at &HFFFF, so Count 0 returns &HFFFF. Offset through Offset+Count-1
        ' must lie inside Bytes.
        Dim wRegister As UInt16 = &HFFFF
        ' Do while byte string not empty.
        For intOffset = Offset To Offset + Count - 1

            ' Bits are fed most significant first, from bit 7 down to bit 0.
            Dim bCurrentBitMask As UInt16 = &H80US
            ' Start with bit #7

            ' Calculate each byte...
            For intBitCount As Integer = 0 To 7

                Dim bitCarry As Boolean     ' Carry flag
                ' The carry is taken before the shift, which drops bit 15 without an overflow
                ' check.
                bitCarry = (wRegister And &H8000US) <> 0
                ' Get carry if bit 0x8000 high.
                wRegister = wRegister << 1US        ' Shift left

                ' Add next bit of byte string into bit position zero
                If ((Bytes(intOffset) And bCurrentBitMask) = bCurrentBitMask) Then wRegister = wRegister Or 1US

                ' The polynomial is applied after the new bit has entered bit 0.
                If bitCarry Then wRegister = wRegister Xor &H1021US    ' Apply CRC-CCITT polynomial x16 + x12 + x5 + x0 if carry
                bCurrentBitMask = bCurrentBitMask >> 1US
            Next

        Next
        CalcCRC = wRegister
    End Function

    Public Shared Function TryParse(ByRef Data() As Byte) As MercuryFrame
        Return MercuryFrame.TryParse(Data, False)
    End Function

    Public Shared Function TryParse(ByRef Data() As Byte, ByVal IsReply As Boolean) As MercuryFrame
        ' Any exception from Parse is swallowed and returned as Nothing. Data may already have
        ' been trimmed by then.
        Try
            Return MercuryFrame.Parse(Data, IsReply)
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    ''' <summary> Removes a frame from Bytes, or returns Nothing </summary>
    Public Shared Function Parse(ByRef Data() As Byte) As MercuryFrame
        Return MercuryFrame.Parse(Data, False)
    End Function

    Public Shared Function Parse(ByRef Data() As Byte, ByVal IsReply As Boolean) As MercuryFrame
        ' The smallest frame is 5 bytes: address, length, command and two CRC bytes. A reply adds
        ' two status bytes, giving 7.
        Dim MinimumMessageLength As Integer = If(IsReply, 7, 5)
        If Data Is Nothing OrElse Data.Length < MinimumMessageLength Then Return Nothing

        Dim Result As MercuryFrame = New MercuryFrame()
        Result.mStatusAvailable = IsReply

        '-- Find Start Byte.. (&HFF)
        Dim StartIndex As Integer = Array.IndexOf(Data, CByte(&HFF))
        ' With no &HFF anywhere, Data is left unchanged.
        If StartIndex = -1 Then Return Nothing

        '-- Trim Lead-In Bytes (&HFE &HFE etc.)
        If StartIndex > 0 Then
            ' Data is replaced through ByRef here. If the frame is then rejected, the caller still
            ' holds the trimmed array.
            Data = RenleTro.Utility.ArrayEx.GetSubset(Data, StartIndex, Data.Length - StartIndex)
            If Data.Length < MinimumMessageLength Then Return Nothing
        End If

        Dim Reader As New RenleTro.Utility.ByteReader(Data)

        '-- Skip the Address byte..
        Reader.ReadByte()

        Dim DataLength As Integer

        DataLength = Reader.ReadByte()
        Result.mCmdCode = Reader.ReadByte

        If IsReply = True Then
            Result.mStatus = Reader.ReadUInt16()
        End If

        ' Too few bytes for the declared data plus the CRC returns Nothing, leaving the partial
        ' frame to wait for more input.
        If DataLength > (Reader.Length - Reader.Offset - Mercury.muByteLenCRC) Then Return Nothing
        Result.mData = Reader.ReadBytes(DataLength)

        ' The CRC covers every byte after the address. A frame whose CRC does not match is
        ' removed below like any other, but Nothing is returned for it.
        Dim CRC As UInt16 = CalcCRC(Data, 1, CInt(Reader.Offset) - 1)
        If Reader.ReadUInt16() <> CRC Then Result = Nothing

        '-- Remove the frame from the Data Array..
        Dim FrameLength As Integer = CInt(Reader.Length - Reader.Offset)
        Dim BytesRemaining As Byte() = New Byte(FrameLength - 1) {}

        If FrameLength > 0 Then
            Buffer.BlockCopy(Data, CInt(Reader.Offset), BytesRemaining, 0, FrameLength)
        End If
        ' The caller's array becomes only the bytes after this frame, or an empty array when none
        ' remain.
        Data = BytesRemaining

        Return Result
    End Function
#End Region
End Class
