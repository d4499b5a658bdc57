Imports Newtonsoft.Json
Imports RenleTro.Utility
Imports RenleTro.RFID.EPCglobal.TDS

Namespace Global.RenleTro.Banjo

    ''' <summary>A Banjo tag encoding: the EPC words it is written as and its type codes.</summary>
    Public MustInherit Class BanjoTag : Inherits EPCEncoding
        ''' <summary>The EPC words, without the PC word.</summary>
        Public MustOverride Function ToWords() As UShort()
        Public MustOverride Function ActuatorType(AsCode As Boolean) As Char
        <JsonIgnore> Public MustOverride ReadOnly Property ObjectType As Char

        ''' <summary>The EPC bank from the PC word on (PC, then the EPC words), as a write at EPC word 1 takes it.</summary>
        Public Function ToEPCMemory() As EPCMemory
            Dim words = ToWords()
            Return New EPCMemory(RenleTro.RFID.ThingMagic.C1G2.EPC.BuildPC(words.Length, False, 0).ToString("X4") & ToHex())
        End Function

        Public Function ToHex() As String
            Return ArrayEx.AsString(ToWords(), "", "")
        End Function

        ''' <summary>Reads the fields of an encoding from its EPC words.</summary>
        Protected Shared Function WordReader(Words As UShort()) As ByteReader
            Dim w As New ByteWriter()
            w.WriteUInt16Array(Words)
            Return New ByteReader(w.ToArray())
        End Function
    End Class

    ''' <summary>
    ''' The 128-bit actuator tag: header A1, filter, model number (32 bits), model-specific number (16), maker code,
    ''' station, manufacture date (days since 2000-01-01, 16 bits), serial (16), generation and hardware code.
    ''' </summary>
    Public Class ACTUATOR128 : Inherits BanjoTag
        Public Const Header As Byte = &HA1
        Private Shared ReadOnly DateBase As New Date(2000, 1, 1)

        Public Enum FilterValues As Byte
            vAll = 0
            Actuator = 1
            Valve = 2
        End Enum

        Public Class ActuatorEPC
            Public boardNumber As UShort
        End Class

        Public Property Filter As FilterValues
        Public Property Model_Number As String
        Public Property Model_Specific_Number As UShort
        Public Property MfrCode As Byte
        Public Property StationId As Byte
        Public Property MfrDate As Date
        Public Property SerialNumber As UShort
        Public Property ActuatorGeneration As Byte
        Public Property Hardware_Code As Byte

        Public Sub New()
        End Sub

        Public Sub New(Filter As FilterValues, PartNumber As String, MfrCode As Byte, StationId As Byte, MfrDate As Date, SerialNumber As UShort)
            Me.Filter = Filter
            Model_Number = PartNumber
            Me.MfrCode = MfrCode
            Me.StationId = StationId
            Me.MfrDate = MfrDate.Date
            Me.SerialNumber = SerialNumber
        End Sub

        ''' <summary>The new encoding of an old 96-bit tag: its SKU becomes the model, its VAPID the model-specific number.</summary>
        Public Shared Function create(Filter As FilterValues, Vapid As UShort, Sku As UInteger, BatchLot As UShort, SerialNumber As UInteger, Count As Byte) As ACTUATOR128
            Return New ACTUATOR128(Filter, Sku.ToString(), CByte(SerialNumber >> 16), Count, DateBase.AddDays(BatchLot), CUShort(SerialNumber And &HFFFFUI)) With {.Model_Specific_Number = Vapid}
        End Function

        ''' <summary>The tag's unique number: maker code, station, manufacture day and serial.</summary>
        <JsonIgnore> Public ReadOnly Property SerNum As ULong
            Get
                Return (CULng(MfrCode) << 40) Or (CULng(StationId) << 32) Or (CULng(DayNumber) << 16) Or SerialNumber
            End Get
        End Property

        <JsonIgnore> Public ReadOnly Property EPC As ActuatorEPC
            Get
                Return New ActuatorEPC With {.boardNumber = SerialNumber}
            End Get
        End Property

        Private ReadOnly Property DayNumber As UShort
            Get
                Return CUShort(Math.Max(0, Math.Min(&HFFFF, (MfrDate.Date - DateBase).TotalDays)))
            End Get
        End Property

        Public Overrides Function ToWords() As UShort()
            Dim model As UInteger = 0
            UInteger.TryParse(Model_Number, model)
            Dim w As New ByteWriter()
            w.WriteUInt8(Header)
            w.WriteUInt8(CByte(Filter))
            w.WriteUInt32(model)
            w.WriteUInt16(Model_Specific_Number)
            w.WriteUInt8(MfrCode)
            w.WriteUInt8(StationId)
            w.WriteUInt16(DayNumber)
            w.WriteUInt16(SerialNumber)
            w.WriteUInt8(ActuatorGeneration)
            w.WriteUInt8(Hardware_Code)
            Return New WordBuffer(w.ToArray()).ToUShortArray(8)
        End Function

        Friend Shared Function FromWords(words As UShort()) As ACTUATOR128
            Dim r = WordReader(words)
            r.ReadUInt8()
            Return New ACTUATOR128 With {.Filter = CType(r.ReadUInt8(), FilterValues), .Model_Number = r.ReadUInt32().ToString(),
                .Model_Specific_Number = r.ReadUInt16(), .MfrCode = r.ReadUInt8(), .StationId = r.ReadUInt8(),
                .MfrDate = DateBase.AddDays(r.ReadUInt16()), .SerialNumber = r.ReadUInt16(), .ActuatorGeneration = r.ReadUInt8(), .Hardware_Code = r.ReadUInt8()}
        End Function

        Public Overrides Function ActuatorType(AsCode As Boolean) As Char
            Return "A"c
        End Function

        Public Overrides ReadOnly Property ObjectType As Char
            Get
                Return "8"c
            End Get
        End Property

        ''' <summary>The tag as JSON, the form the database keeps it in ("null" for no tag).</summary>
        Public Shared Function Serialize(Tag As BanjoTag) As String
            Return JsonConvert.SerializeObject(Tag)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0}-{1} {2}/{3} {4:yyyy-MM-dd} #{5}", Model_Number, Model_Specific_Number, MfrCode, StationId, MfrDate, SerialNumber)
        End Function
    End Class

    ''' <summary>The old 96-bit tag: VAPID (16 bits), SKU (32), batch/lot (16), serial (24) and count (8).</summary>
    Public Class Epc96Data : Inherits BanjoTag
        Public Property Vapid As UShort
        Public Property Sku As UInteger
        Public Property BatchLot As UShort
        Public Property SerialNumber As UInteger
        Public Property Count As Byte

        Public Overrides Function ToWords() As UShort()
            Dim w As New ByteWriter()
            w.WriteUInt16(Vapid)
            w.WriteUInt32(Sku)
            w.WriteUInt16(BatchLot)
            w.WriteUInt32((SerialNumber << 8) Or Count)
            Return New WordBuffer(w.ToArray()).ToUShortArray(6)
        End Function

        Friend Shared Function FromWords(words As UShort()) As Epc96Data
            Dim r = WordReader(words)
            Dim e As New Epc96Data With {.Vapid = r.ReadUInt16(), .Sku = r.ReadUInt32(), .BatchLot = r.ReadUInt16()}
            Dim last = r.ReadUInt32()
            e.SerialNumber = last >> 8
            e.Count = CByte(last And &HFFUI)
            Return e
        End Function

        Public Overrides Function ActuatorType(AsCode As Boolean) As Char
            Return "E"c
        End Function

        Public Overrides ReadOnly Property ObjectType As Char
            Get
                Return "6"c
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return ToHex()
        End Function
    End Class

    ''' <summary>The 128-bit valve tag (header A2); its fields past the header are kept as they are.</summary>
    Public Class VALVE128 : Inherits BanjoTag
        Public Const Header As Byte = &HA2
        Public Property Words As UShort()

        Public Overrides Function ToWords() As UShort()
            Return Words
        End Function

        Public Overrides Function ActuatorType(AsCode As Boolean) As Char
            Return "V"c
        End Function

        Public Overrides ReadOnly Property ObjectType As Char
            Get
                Return "8"c
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return ToHex()
        End Function
    End Class

    Public Module JSONParser
        ''' <summary>The tag that ACTUATOR128.Serialize wrote.</summary>
        Public Function ParseACT_JSON(Json As String) As ACTUATOR128
            If Json Is Nothing Then Throw New ArgumentNullException(NameOf(Json))
            Return JsonConvert.DeserializeObject(Of ACTUATOR128)(Json)
        End Function
    End Module
End Namespace

Namespace Global.RenleTro.RFID.EPCglobal.TDS
    Public Module EPCParser
        ''' <summary>The encoding of an EPC given as hex: a 96-bit EPC is an old tag, a 128-bit one by its header.</summary>
        Public Function TryParse(Hex As String, ByRef Encoding As EPCEncoding) As Boolean
            Dim words As UShort()
            Try
                words = AddressExtensions.HexToUshortArray(Hex)
            Catch ex As FormatException
                Return False
            End Try
            If words.Length = 6 Then
                Encoding = RenleTro.Banjo.Epc96Data.FromWords(words)
            ElseIf words.Length = 8 AndAlso (words(0) >> 8) = RenleTro.Banjo.ACTUATOR128.Header Then
                Encoding = RenleTro.Banjo.ACTUATOR128.FromWords(words)
            ElseIf words.Length = 8 AndAlso (words(0) >> 8) = RenleTro.Banjo.VALVE128.Header Then
                Encoding = New RenleTro.Banjo.VALVE128 With {.Words = words}
            Else
                Return False
            End If
            Return True
        End Function
    End Module
End Namespace
