Imports RenleTro.Utility

Namespace Global.RenleTro.RFID.EPCglobal.TDS

    ''' <summary>A tag's EPC in one of the EPCglobal tag data encodings.</summary>
    Public MustInherit Class EPCEncoding
        Public Function Copy() As EPCEncoding
            ' MemberwiseClone makes a shallow copy, so arrays such as EPCMemory.Words are shared
            ' by the original and the copy.
            Return DirectCast(MemberwiseClone(), EPCEncoding)
        End Function
    End Class

    ''' <summary>The EPC bank as the reader sees it: the PC word and the EPC words.</summary>
    Public Class EPCMemory : Inherits EPCEncoding
        Public Sub New(PC As UInt16, Words As UInt16())
            Me.PC = PC
            Me.Words = Words
        End Sub

        ''' <summary>EPC words from hex text; the PC word gives their count.</summary>
        Public Sub New(Hex As String)
            ' The words are parsed first, then PC is rebuilt from their count; 24 hex digits give
            ' 6 words.
            Me.New(0, AddressExtensions.HexToUshortArray(Hex))
            PC = RenleTro.RFID.ThingMagic.C1G2.EPC.BuildPC(Words.Length, False, 0)
        End Sub

        Public ReadOnly Property PC As UInt16
        Public ReadOnly Property Words As UInt16()

        ''' <summary>The EPC words, most significant byte first.</summary>
        Public Function ToByteArray() As Byte()
            ' Two bytes per word, most significant first, so 6 words give 12 bytes.
            Dim w As New ByteWriter()
            w.WriteUInt16Array(Words)
            Return w.AsByteArray()
        End Function

        Public Overrides Function ToString() As String
            ' Each word prints as four uppercase hex digits with no separator: &H3312 and &H00AB
            ' give "331200AB".
            Return ArrayEx.AsString(Words, "", "")
        End Function
    End Class

    ''' <summary>GRAI-96: header, filter, partition, company prefix, asset type and a 38-bit serial.</summary>
    Public Class GRAI96 : Inherits EPCEncoding
        Public Const HeaderValue As Byte = &H33
        ''' <summary>Bits of the company prefix for each partition; the asset type takes the rest of 44.</summary>
        Friend Shared ReadOnly PrefixBits As Integer() = {40, 37, 34, 30, 27, 24, 20}

        Public Sub New(Header As Byte, Filter As Byte, CompanyPrefix As ULong, AssetType As ULong, SerialNumber As ULong)
            ' The partition is 12 minus the prefix's decimal digit count, kept within 0 to 6;
            ' ULong text has no leading zeros. For example, 1234567 has 7 digits, giving partition
            ' 5, with 24 prefix bits and 20 asset type bits.
            Me.New(Header, Filter, CByte(Math.Min(6, Math.Max(0, 12 - CompanyPrefix.ToString().Length))), CompanyPrefix, AssetType, SerialNumber)
        End Sub

        Private Sub New(Header As Byte, Filter As Byte, Partition As Byte, CompanyPrefix As ULong, AssetType As ULong, SerialNumber As ULong)
            Me.Header = Header
            Me.Filter = Filter
            Me.Partition = Partition
            Me.CompanyPrefix = CompanyPrefix
            Me.AssetType = AssetType
            Me.SerialNumber = SerialNumber
        End Sub

        Public ReadOnly Property Header As Byte
        Public ReadOnly Property Filter As Byte
        Public ReadOnly Property Partition As Byte
        Public ReadOnly Property CompanyPrefix As ULong
        Public ReadOnly Property AssetType As ULong
        Public ReadOnly Property SerialNumber As ULong

        Public Shared Narrowing Operator CType(Value As EPCMemory) As GRAI96
            ' Needs at least 12 bytes (six words). The first 8 bytes form high: header in bits
            ' 63-56, filter in 55-53 and partition in 52-50, then prefix, asset type and the top 6
            ' serial bits. Bytes 8 to 11 give the low 32 serial bits, and the header is taken as
            ' it is.
            Dim b = Value.ToByteArray()
            Dim high = (CULng(b(0)) << 56) Or (CULng(b(1)) << 48) Or (CULng(b(2)) << 40) Or (CULng(b(3)) << 32) Or
                       (CULng(b(4)) << 24) Or (CULng(b(5)) << 16) Or (CULng(b(6)) << 8) Or b(7)
            Dim low = (CULng(b(8)) << 24) Or (CULng(b(9)) << 16) Or (CULng(b(10)) << 8) Or b(11)
            Dim partition = CByte((high >> 50) And 7UL)
            ' Partition 7 has no table entry and is read with partition 6's widths.
            Dim prefixBits = GRAI96.PrefixBits(Math.Min(6, CInt(partition)))
            Dim assetBits = 44 - prefixBits
            Dim fields = (high And ((1UL << 50) - 1UL))                    ' company prefix and asset type: 44 bits, then 6 bits of serial
            Dim serial = ((fields And &H3FUL) << 32) Or low
            fields >>= 6
            ' Once the 6 serial bits are shifted out, fields holds 44 bits, with the prefix above
            ' assetBits and the asset type below. With partition 5 the prefix is fields >> 20 and
            ' the asset type is the low 20 bits.
            Return New GRAI96(b(0), CByte((high >> 53) And 7UL), partition, fields >> assetBits, fields And ((1UL << assetBits) - 1UL), serial)
        End Operator

        Public Shared Widening Operator CType(Value As GRAI96) As EPCMemory
            Dim prefixBits = GRAI96.PrefixBits(Math.Min(6, CInt(Value.Partition)))
            Dim assetBits = 44 - prefixBits
            ' Each field is masked to its width, so an oversize value loses its high bits instead
            ' of overwriting the next field. Serial bits 37-32 fill the bottom 6 bits of high.
            Dim high = (CULng(Value.Header) << 56) Or (CULng(Value.Filter And 7) << 53) Or (CULng(Value.Partition And 7) << 50) Or
                       ((Value.CompanyPrefix And ((1UL << prefixBits) - 1UL)) << (6 + assetBits)) Or
                       ((Value.AssetType And ((1UL << assetBits) - 1UL)) << 6) Or ((Value.SerialNumber >> 32) And &H3FUL)
            Dim w As New ByteWriter()
            w.WriteUInt64(high)
            ' The low 32 serial bits follow the 8 bytes of high, making 12 bytes that are read
            ' back as six words with a PC for six words.
            w.WriteUInt32(CUInt(Value.SerialNumber And &HFFFFFFFFUL))
            Dim words = New WordBuffer(w.AsByteArray()).ToUShortArray(6)
            Return New EPCMemory(RenleTro.RFID.ThingMagic.C1G2.EPC.BuildPC(6, False, 0), words)
        End Operator
    End Class
End Namespace
