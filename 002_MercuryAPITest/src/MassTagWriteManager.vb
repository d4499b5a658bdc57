' Keeps a sorted collection of tag records keyed by EPC string and hands out successive tag
' identities for bulk writing. GetNextEPCMem and GetNextGRAI96 share one EPC value: each builds
' the next value from it, stores it back and returns it, so calls to either advance one common
' sequence. GetNextTagId builds a separate six-word ID from a fixed prefix and a serial counter.
Imports RenleTro

Public Class MassTagWriteManager
    Inherits SortedDictionary(Of String, TagRecord)


    Dim _NextTagEPC As RenleTro.RFID.EPCglobal.TDS.EPCMemory
    Dim _CurSerialNumber As ULong = 1000UL
    Dim _IsUnique As Boolean = 1

    ''' <summary>
    ''' Tag memory starts at PC &amp;H60 with five words. Non-unique mode starts the serial at
    ''' 999.
    ''' </summary>
    Sub New(Unique As Boolean)
        MyBase.New()
        _IsUnique = Unique
        _NextTagEPC = New RenleTro.RFID.EPCglobal.TDS.EPCMemory(&H60, New UInt16(4) {0, 0, 0, 0, &H1234US})
        If Not _IsUnique Then
            _CurSerialNumber = 999UL
        End If

    End Sub

    Public Sub UpsertTagRecord(TagRec As TagRecord)
        Try
            ' An existing entry keeps its own object, and only Status is copied from the incoming
            ' record. Failures such as a Nothing record or EPC are logged, not rethrown.
            If ContainsKey(TagRec.EPC) Then
                Item(TagRec.EPC).Status = TagRec.Status
            Else
                Add(TagRec.EPC, TagRec)
            End If

        Catch ex As Exception
            Logger.Log(RenleTro.Logger.LogLevel.ERR, "Error in upsert: {0}", ex.Message)
        End Try
    End Sub

    Private Function CreateSerialNumber() As ULong
        Dim HighU32 As UInt32 = &H0
        Dim LowU32 As UInt32 = &H5
        ' Always returns 5, since the high half is zero.
        Return (CType(HighU32, ULong) << 32) + LowU32
    End Function

    Private Function GetNextSerial() As ULong
        Dim rand As Random = New Random()
        ' Random.Next excludes its upper bound, so each half lies from 50000000 to 99999998 and
        ' fits in UInt32.
        Dim HighU32 As UInt32 = rand.Next(50000000, 99999999)
        Dim LowU32 As UInt32 = rand.Next(50000000, 99999999)
        Return (CType(HighU32, ULong) << 32) + LowU32
    End Function

    ''' <summary>
    ''' Treats the EPC bytes as a counter, adds one at the last byte and carries leftward through at
    ''' most four bytes, so trailing bytes &amp;H12,&amp;HFF become &amp;H13,&amp;H00. asDecimal
    ''' only decides whether 10 or 16 is printed.
    ''' </summary>
    Public Function GetNextEPCMem(Optional asDecimal As Boolean = False) As RenleTro.RFID.EPCglobal.TDS.EPCMemory
        Dim tempEPCBytes As Byte() = _NextTagEPC.ToByteArray
        Dim curIndex As Integer = tempEPCBytes.Length - 1
        Console.WriteLine(If(asDecimal, 10, 16))
        If (tempEPCBytes(curIndex) And &HFF) = &HFF Then
            If tempEPCBytes(curIndex) = &HFF Then
                tempEPCBytes(curIndex) = &H0
                If (tempEPCBytes(curIndex - 1) And &HFF) = &HFF Then
                    If tempEPCBytes(curIndex - 1) = &HFF Then
                        tempEPCBytes(curIndex - 1) = &H0
                        ' Only a third-from-last byte of &HFF passes its carry on to the fourth.
                        If (tempEPCBytes(curIndex - 2) And &HFF) > &H7F Then
                            If tempEPCBytes(curIndex - 2) = &HFF Then
                                tempEPCBytes(curIndex - 2) = &H0
                                tempEPCBytes(curIndex - 3) += &H1
                            Else
                                tempEPCBytes(curIndex - 2) += &H1
                            End If
                        Else
                            tempEPCBytes(curIndex - 2) += &H1
                        End If
                    Else
                        tempEPCBytes(curIndex - 1) = tempEPCBytes(curIndex - 1) And &H1FF
                    End If
                Else
                    tempEPCBytes(curIndex - 1) += &H1
                End If
            Else
                tempEPCBytes(curIndex) = (tempEPCBytes(curIndex) And &HFF) + &H1
            End If
        Else
            tempEPCBytes(curIndex) += &H1
        End If
        Dim tempEPCBytesReader As RenleTro.Utility.ByteReader = New RenleTro.Utility.ByteReader(tempEPCBytes)
        ' bitSize is a word count, not a bit count: ten bytes give five UInt16 words, which are
        ' paired with the old PC.
        Dim bitSize As Integer = tempEPCBytes.Length \ 2
        _NextTagEPC = New RenleTro.RFID.EPCglobal.TDS.EPCMemory(_NextTagEPC.PC, tempEPCBytesReader.ReadUInt16(bitSize))
        Return _NextTagEPC
    End Function

    Public Function GetNextGRAI96() As RenleTro.RFID.EPCglobal.TDS.GRAI96
        ' The other fields are copied unchanged, and only the serial is advanced.
        Dim mytag As RenleTro.RFID.EPCglobal.TDS.GRAI96 = CType(_NextTagEPC, RenleTro.RFID.EPCglobal.TDS.GRAI96)
        _NextTagEPC = New RenleTro.RFID.EPCglobal.TDS.GRAI96(mytag.Header, _
                                                                 mytag.Filter, _
                                                                 mytag.CompanyPrefix, _
                                                                 mytag.AssetType, _
                                                                 mytag.SerialNumber + 1)
        Return CType(_NextTagEPC, RenleTro.RFID.EPCglobal.TDS.GRAI96)
    End Function

    Public Function GetNextTagId() As UInt16()
        Dim buf As RenleTro.Utility.ByteWriter = New RenleTro.Utility.ByteWriter()

        ' A UInt32 of decimal 60 and then the UInt64 serial make twelve bytes, which are read back
        ' as six words.
        buf.WriteUInt32(CUInt(60))
        buf.WriteUInt64(_CurSerialNumber)

        ' The serial is written before it advances, so unique mode yields 1000, 1001 and so on,
        ' while non-unique mode yields 999 on every call.
        If _IsUnique Then
            _CurSerialNumber += 1
        End If
        Return (New RenleTro.Utility.ByteReader(buf.ToArray)).ReadUInt16(6)
    End Function

End Class
