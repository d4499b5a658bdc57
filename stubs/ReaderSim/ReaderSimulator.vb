' STAND-IN for the UHF RFID reader module (a device that can't be had here). It listens on 127.0.0.1 and
' answers the module's serial protocol as the driver in 001_RenleTroRFIDThingMagic builds and parses it:
'   command  FF LEN OPCODE PAYLOAD CRC16          reply  FF LEN OPCODE STATUS16 PAYLOAD CRC16
' CRC-CCITT (0x1021, start 0xFFFF) over everything after FF, multi-byte values most significant byte first.
' Tags come from a text file (one tag a line: EPC TID [USER|-] [KILLPWD] [ACCESSPWD], hex); the file is the
' reader's field: edit it and the next command sees the new field, while each tag (known by its TID) keeps
' what was written to it.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class SimTag
    Public Tid As Byte()
    Public EpcBank As New List(Of UShort)          ' word 0 CRC, word 1 PC, then the EPC
    Public User As Byte() = New Byte() {}
    Public Reserved As Byte() = New Byte(7) {}     ' kill password, access password
    Public Killed As Boolean
    Public LockMask As UShort
    Public LockAction As UShort

    Public ReadOnly Property Epc As UShort()
        Get
            Dim words = Math.Min(EpcBank(1) >> 11, EpcBank.Count - 2)
            Return EpcBank.GetRange(2, words).ToArray()
        End Get
    End Property

    Public Sub SetEpc(words As UShort())
        EpcBank = New List(Of UShort) From {0, CUShort((words.Length << 11) Or (EpcBank.ElementAtOrDefault(1) And &H7FF))}
        EpcBank.AddRange(words)
        UpdateCrc()
    End Sub

    Public Sub UpdateCrc()
        Dim bytes As New List(Of Byte)
        For i = 1 To EpcBank.Count - 1
            bytes.Add(CByte(EpcBank(i) >> 8)) : bytes.Add(CByte(EpcBank(i) And &HFF))
        Next
        EpcBank(0) = CUShort(ReaderSimulator.Crc(bytes.ToArray(), 0, bytes.Count) Xor &HFFFF)
    End Sub

    Public Function KillPassword() As UInteger
        Return ReaderSimulator.GetU32(Reserved, 0)
    End Function

    Public Function AccessPassword() As UInteger
        Return ReaderSimulator.GetU32(Reserved, 4)
    End Function

    Public Function ReadWords(bank As Byte, ptr As Integer, count As Integer) As UShort()
        Dim mem = BankWords(bank)
        If ptr < 0 OrElse ptr + count > mem.Count Then Return Nothing
        Return mem.GetRange(ptr, count).ToArray()
    End Function

    Public Function WriteWords(bank As Byte, ptr As Integer, data As UShort()) As Boolean
        Dim mem = BankWords(bank)
        ' A write may start at the end of a bank or run past it, and the bank simply grows
        ' (pointer 4 with 3 words on a 4-word User bank leaves 7 words); a real Gen2 tag has fixed
        ' memory and rejects such a write.
        If ptr < 0 OrElse ptr > mem.Count Then Return False
        While mem.Count < ptr + data.Length
            mem.Add(0)
        End While
        For i = 0 To data.Length - 1
            mem(ptr + i) = data(i)
        Next
        Select Case bank
            Case 0 : Reserved = ToBytes(mem)
            Case 1
                EpcBank = mem
                If ptr >= 2 AndAlso ptr + data.Length - 2 > (EpcBank(1) >> 11) Then
                    EpcBank(1) = CUShort(((ptr + data.Length - 2) << 11) Or (EpcBank(1) And &H7FF))
                End If
                UpdateCrc()
            ' The TID bank is writable here, whereas a real tag's TID is written at the factory
            ' and normally permalocked, so the same write fails there.
            Case 2 : Tid = ToBytes(mem)
            Case 3 : User = ToBytes(mem)
        End Select
        Return True
    End Function

    Private Function BankWords(bank As Byte) As List(Of UShort)
        Select Case bank
            Case 0 : Return ToWords(Reserved)
            Case 1 : Return New List(Of UShort)(EpcBank)
            Case 2 : Return ToWords(Tid)
            Case Else : Return ToWords(User)
        End Select
    End Function

    Private Shared Function ToWords(b As Byte()) As List(Of UShort)
        Dim words As New List(Of UShort)
        For i = 0 To b.Length - 2 Step 2
            words.Add(CUShort((CInt(b(i)) << 8) Or b(i + 1)))
        Next
        Return words
    End Function

    Private Shared Function ToBytes(words As List(Of UShort)) As Byte()
        Return words.SelectMany(Function(w) New Byte() {CByte(w >> 8), CByte(w And &HFF)}).ToArray()
    End Function
End Class

'' <summary>A TCP listener on 127.0.0.1 that serves each client on its own thread.</summary>
Public MustInherit Class LoopbackServer
    Private mListener As TcpListener

    ''' <summary>Listens on 127.0.0.1 (0 = any free port); returns the port.</summary>
    Public Function Start(port As Integer) As Integer
        mListener = New TcpListener(IPAddress.Loopback, port)
        mListener.Start()
        Dim t As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
        t.Start()
        Return CType(mListener.LocalEndpoint, IPEndPoint).Port
    End Function

    Public Sub [Stop]()
        mListener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Do
            Dim client As TcpClient
            Try
                client = mListener.AcceptTcpClient()
            Catch
                Return
            End Try
            Dim t As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Protected MustOverride Sub Serve(client As TcpClient)
End Class

Public Class ReaderSimulator : Inherits LoopbackServer
    Public Const APP As Byte = &H12, BOOTLOADER As Byte = &H11
    Const ST_OK As UShort = 0, ST_WRONG_LENGTH As UShort = &H100, ST_BAD_OPCODE As UShort = &H101
    Const ST_BAD_VALUE As UShort = &H105, ST_BAD_CRC As UShort = &H10B, ST_NO_TAGS As UShort = &H400
    Const ST_WRITE_FAILED As UShort = &H406, ST_BAD_KILL_PASSWORD As UShort = &H40C

    Private ReadOnly mTagFile As String
    Private mTagFileStamp As DateTime
    Private ReadOnly mTags As New Dictionary(Of String, SimTag)
    Private mField As New List(Of SimTag)
    Private ReadOnly mBuffer As New List(Of BufferedTag)
    Private mBufferRead As Integer
    Private ReadOnly mLock As New Object

    Public Property SerialNumber As String = "SIM00001"
    Public Property HardwareVersion As UInteger = &H230UI
    Public Property FirmwareVersion As UInteger = &H1070503UI
    Public Property Program As Byte = APP
    Public Property BaudRate As Integer = 115200
    Public Property Region As Byte = 8
    Public ReadOnly Regions As Byte() = {1, 6, 8, &H10, &H11, &H12}
    Public Property TagProtocol As UShort = 5
    Public Property ReadPower As Short = 3000
    Public Property WritePower As Short = 3000
    Public ReadOnly MinPower As Short = 500, MaxPower As Short = 3000
    Public ReadOnly Flash As New Dictionary(Of Byte, Byte())
    Private ReadOnly mReaderConfig As New Dictionary(Of Byte, UInteger)
    Private ReadOnly mProtocolConfig As New Dictionary(Of Integer, Byte)
    Private mHopTable As UInteger() = {915250}
    Private mGpo As Boolean() = {False, False}
    Private mPowerMode As Byte, mUserMode As Byte = 1, mTxPort As Byte = 1, mRxPort As Byte = 1

    Private Class BufferedTag
        Public Tag As SimTag
        Public Epc As UShort()
        Public PC As UShort
        Public ReadCount As Byte
        Public Rssi As SByte
        Public Data As UShort() = New UShort() {}
    End Class

    Public Sub New(tagFile As String)
        mTagFile = tagFile
        LoadField()
    End Sub

    Protected Overrides Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Dim pending As New List(Of Byte)
            Dim buf(4095) As Byte
            Do
                Dim n As Integer
                Try
                    n = stream.Read(buf, 0, buf.Length)
                Catch
                    Exit Do
                End Try
                If n <= 0 Then Exit Do
                pending.AddRange(buf.Take(n))
                Do
                    Dim start = pending.IndexOf(&HFF)
                    If start < 0 Then pending.Clear() : Exit Do
                    If start > 0 Then pending.RemoveRange(0, start)
                    If pending.Count < 5 OrElse pending.Count < pending(1) + 5 Then Exit Do
                    Dim frame = pending.GetRange(0, pending(1) + 5).ToArray()
                    pending.RemoveRange(0, frame.Length)
                    Dim reply As Byte()
                    SyncLock mLock
                        reply = Handle(frame)
                    End SyncLock
                    Try
                        stream.Write(reply, 0, reply.Length)
                    Catch
                        Exit Do
                    End Try
                Loop
            Loop
        End Using
    End Sub

    Public Shared Function Crc(bytes As Byte(), offset As Integer, count As Integer) As UShort
        Dim reg As Integer = &HFFFF
        For i = offset To offset + count - 1
            For bit = 7 To 0 Step -1
                Dim carry = (reg And &H8000) <> 0
                reg = ((reg << 1) And &HFFFF) Or ((bytes(i) >> bit) And 1)
                If carry Then reg = reg Xor &H1021
            Next
        Next
        Return CUShort(reg)
    End Function

    Public Shared Function GetU16(b As Byte(), i As Integer) As UShort
        Return CUShort((CInt(b(i)) << 8) Or b(i + 1))
    End Function

    Public Shared Function GetU32(b As Byte(), i As Integer) As UInteger
        Return (CUInt(GetU16(b, i)) << 16) Or GetU16(b, i + 2)
    End Function

    Private Shared Function Reply(opcode As Byte, status As UShort, payload As IEnumerable(Of Byte)) As Byte()
        Dim body As New List(Of Byte) From {CByte(payload.Count()), opcode, CByte(status >> 8), CByte(status And &HFF)}
        body.AddRange(payload)
        Dim c = Crc(body.ToArray(), 0, body.Count)
        body.Insert(0, &HFF)
        body.Add(CByte(c >> 8)) : body.Add(CByte(c And &HFF))
        Return body.ToArray()
    End Function

    Private Class Out
        Inherits List(Of Byte)
        Sub U8(v As Integer)
            Add(CByte(v And &HFF))
        End Sub
        Sub U16(v As Integer)
            U8(v >> 8) : U8(v)
        End Sub
        Sub U32(v As UInteger)
            U16(CInt(v >> 16)) : U16(CInt(v And &HFFFF))
        End Sub
    End Class

    Private Sub LoadField()
        If mTagFile Is Nothing OrElse Not File.Exists(mTagFile) Then Return
        Dim stamp = File.GetLastWriteTimeUtc(mTagFile)
        If stamp = mTagFileStamp Then Return
        mTagFileStamp = stamp
        Dim field As New List(Of SimTag)
        For Each raw In File.ReadAllLines(mTagFile)
            Dim line = raw.Split("#"c)(0).Trim()
            If line = "" Then Continue For
            Dim parts = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Dim tid = Hex(parts(1))
            Dim key = BitConverter.ToString(tid)
            Dim tag As SimTag = Nothing
            If Not mTags.TryGetValue(key, tag) Then
                tag = New SimTag With {.Tid = tid}
                Dim epcBytes = Hex(parts(0))
                Dim words(epcBytes.Length \ 2 - 1) As UShort
                For i = 0 To words.Length - 1
                    words(i) = GetU16(epcBytes, 2 * i)
                Next
                tag.SetEpc(words)
                If parts.Length > 2 AndAlso parts(2) <> "-" Then tag.User = Hex(parts(2))
                If parts.Length > 3 Then Array.Copy(Hex(parts(3).PadLeft(8, "0"c)), 0, tag.Reserved, 0, 4)
                If parts.Length > 4 Then Array.Copy(Hex(parts(4).PadLeft(8, "0"c)), 0, tag.Reserved, 4, 4)
                mTags(key) = tag
            End If
            field.Add(tag)
        Next
        mField = field
    End Sub

    Private Shared Function Hex(text As String) As Byte()
        Dim b(text.Length \ 2 - 1) As Byte
        For i = 0 To b.Length - 1
            b(i) = Convert.ToByte(text.Substring(2 * i, 2), 16)
        Next
        Return b
    End Function

    ''' <summary>The live tags in the field that a select (option byte, then optional pattern at p) picks.</summary>
    Private Function Selected(option_ As Byte, data As Byte(), p As Integer, ByRef patternLength As Integer) As List(Of SimTag)
        Dim live = mField.Where(Function(t) Not t.Killed).ToList()
        patternLength = 0
        If (option_ And &H10) = 0 Then Return live.Take(1).ToList()
        Dim bitPtr = CInt(GetU32(data, p))
        Dim bitLen = CInt(data(p + 4))
        Dim byteLen = (bitLen + 7) \ 8
        patternLength = 5 + byteLen
        Dim pattern = data.Skip(p + 5).Take(byteLen).ToArray()
        Dim invert = (option_ And &H8) <> 0
        ' A UII select (contents 1) names a whole EPC; its bit pointer is not used.
        If (option_ And &H7) = 1 Then Return live.Where(Function(t) (MatchesBits(t, &H20, bitLen, pattern) AndAlso bitLen = t.Epc.Length * 16) <> invert).ToList()
        Return live.Where(Function(t) MatchesBits(t, bitPtr, bitLen, pattern) <> invert).ToList()
    End Function

    Private Shared Function MatchesBits(t As SimTag, bitPtr As Integer, bitLen As Integer, pattern As Byte()) As Boolean
        Dim words = t.EpcBank
        For i = 0 To bitLen - 1
            Dim bitIndex = bitPtr + i
            If bitIndex \ 16 >= words.Count Then Return False
            Dim tagBit = (words(bitIndex \ 16) >> (15 - bitIndex Mod 16)) And 1
            Dim patBit = (pattern(i \ 8) >> (7 - i Mod 8)) And 1
            If tagBit <> patBit Then Return False
        Next
        Return True
    End Function

    ''' <summary>One inventory round: every live tag goes into the tag buffer (or is counted again there).</summary>
    Private Function Inventory(tags As List(Of SimTag), bank As Integer, ptr As Integer, count As Integer) As Integer
        For Each t In tags
            Dim epc = t.Epc
            Dim entry = mBuffer.Skip(mBufferRead).FirstOrDefault(Function(b) b.Tag Is t AndAlso b.Epc.SequenceEqual(epc))
            If entry Is Nothing Then
                ' RSSI is not measured here: a tag gets -45 minus 4 per place in the field file,
                ' so the third line's tag always reports -53, while a real reader reports the
                ' strength of the reply it actually received.
                entry = New BufferedTag With {.Tag = t, .Epc = epc, .PC = t.EpcBank(1), .Rssi = CSByte(-45 - 4 * mField.IndexOf(t))}
                mBuffer.Add(entry)
            End If
            entry.ReadCount = CByte(Math.Min(255, entry.ReadCount + 1))
            If bank >= 0 Then entry.Data = If(t.ReadWords(CByte(bank), ptr, count), New UShort() {})
        Next
        Return tags.Count
    End Function

    Private Sub Metadata(o As Out, flags As Integer, tag As BufferedTag, withStatus As Boolean)
        If (flags And &H1) <> 0 Then o.U8(tag.ReadCount)
        If (flags And &H2) <> 0 Then o.U8(tag.Rssi)
        If (flags And &H4) <> 0 Then o.U8(mTxPort)
        If (flags And &H8) <> 0 Then o.U8(CInt(mHopTable(0) >> 16)) : o.U16(CInt(mHopTable(0) And &HFFFF))
        If (flags And &H10) <> 0 Then o.U32(CUInt(Environment.TickCount And &H7FFFFFFF))
        If (flags And &H20) <> 0 Then o.U16(0)
        If (flags And &H40) <> 0 Then o.U8(5)
        If (flags And &H80) <> 0 Then
            o.U16(tag.Data.Length * 2)
            For Each w In tag.Data : o.U16(w) : Next
        End If
        If withStatus AndAlso (flags And &H100) <> 0 Then o.U8(0)
    End Sub

    Public Function Handle(frame As Byte()) As Byte()
        Dim len = frame(1), op = frame(2)
        If Crc(frame, 1, len + 2) <> GetU16(frame, len + 3) Then Return Reply(op, ST_BAD_CRC, {})
        LoadField()
        Dim d = frame.Skip(3).Take(len).ToArray()
        Dim o As New Out
        Dim status As UShort = ST_OK
        Try
            Select Case op
                Case &H3 ' version
                    o.U32(&H12060400UI) : o.U32(HardwareVersion) : o.U32(&H20120315UI) : o.U32(FirmwareVersion) : o.U32(&H10UI)
                Case &HC : o.U8(Program)
                Case &H4 : Program = APP
                Case &H9 : Program = BOOTLOADER
                Case &H6
                    Dim rate = CInt(GetU32(d, 0))
                    ' The new rate is only stored in BaudRate; the loopback TCP link has no line
                    ' rate, so later frames arrive exactly as before, whereas a real module
                    ' changes its serial rate and the host has to follow.
                    If {9600, 19200, 38400, 57600, 115200, 230400, 460800, 921600}.Contains(rate) Then BaudRate = rate Else status = ST_BAD_VALUE
                ' This command does nothing here and always answers OK, whatever Flash holds,
                ' whereas a real bootloader checks the stored image against its CRC and reports a
                ' mismatch.
                Case &H8 ' verify image CRC
                Case &H7 ' erase sector
                    If Program <> BOOTLOADER Then status = ST_BAD_OPCODE Else Flash(d(4)) = New Byte() {}
                Case &HD, &HF ' write / modify sector
                    If Program <> BOOTLOADER Then
                        status = ST_BAD_OPCODE
                    Else
                        Dim address = CInt(GetU32(d, 4)), sector = d(8)
                        Dim image As Byte() = Nothing
                        If Not Flash.TryGetValue(sector, image) Then image = New Byte() {}
                        If image.Length < address + len - 9 Then Array.Resize(image, address + len - 9)
                        Array.Copy(d, 9, image, address, len - 9)
                        Flash(sector) = image
                    End If
                Case &HE : o.U32(&H40000UI)
                Case &H2 ' read flash
                    Dim address = CInt(GetU32(d, 0))
                    Dim image As Byte() = Nothing
                    If Not Flash.TryGetValue(d(4), image) Then image = New Byte() {}
                    For i = 0 To 2 * d(5) - 1
                        o.U8(If(address + i < image.Length, image(address + i), &HFF))
                    Next
                Case &H10
                    If d(1) = 1 Then
                        o.U8(SerialNumber.Length) : o.AddRange(Text.Encoding.ASCII.GetBytes(SerialNumber))
                    Else
                        o.U32(HardwareVersion)
                    End If
                Case &H72 : o.U8(31)
                Case &H67 : o.U8(Region)
                Case &H97 : If Regions.Contains(d(0)) Then Region = d(0) Else status = ST_BAD_VALUE
                Case &H71 : o.AddRange(Regions)
                Case &H63 : o.U16(TagProtocol)
                Case &H93 : If GetU16(d, 0) = 5 Then TagProtocol = 5 Else status = ST_BAD_VALUE
                Case &H70 : o.U16(5)
                Case &H91
                    If d(0) = 1 Then mTxPort = d(1) : mRxPort = d(2)
                Case &H61 : o.U8(mTxPort) : o.U8(mRxPort)
                Case &H92, &H94
                    Dim p = CShort(GetU16(d, 0))
                    If p < MinPower OrElse p > MaxPower Then
                        status = ST_BAD_VALUE
                    ElseIf op = &H92 Then
                        ReadPower = p
                    Else
                        WritePower = p
                    End If
                Case &H62, &H64
                    o.U8(d(0)) : o.U16(If(op = &H62, ReadPower, WritePower))
                    If d(0) = 1 Then o.U16(MaxPower) : o.U16(MinPower)
                Case &H95
                    mHopTable = Enumerable.Range(0, len \ 4).Select(Function(i) GetU32(d, 4 * i)).ToArray()
                Case &H65 : For Each f In mHopTable : o.U32(f) : Next
                Case &H9A
                    If len = 5 Then mReaderConfig(d(0)) = GetU32(d, 1) Else mReaderConfig(d(1)) = d(2)
                Case &H6A
                    Dim value As UInteger = 0
                    If len = 1 Then
                        mReaderConfig.TryGetValue(d(0), value) : o.U8(d(0)) : o.U32(value)
                    Else
                        mReaderConfig.TryGetValue(d(1), value) : o.U8(d(0)) : o.U8(d(1)) : o.U8(CInt(value))
                    End If
                Case &H9B : mProtocolConfig(d(1)) = d(len - 1)
                Case &H6B
                    Dim value As Byte = 0
                    mProtocolConfig.TryGetValue(d(1), value) : o.U8(d(0)) : o.U8(d(1)) : o.U8(value)
                Case &H96 : mGpo(Math.Max(0, Math.Min(1, d(0) - 1))) = d(1) <> 0
                Case &H6D : o.U8(If(mGpo(0), 1, 0)) : o.U8(If(mGpo(1), 1, 0))
                Case &H66 : o.U8(0) : o.U8(0)
                Case &H98 : mPowerMode = d(0)
                Case &H68 : o.U8(mPowerMode)
                Case &H99 : mUserMode = d(0)
                Case &H69 : o.U8(mUserMode)
                Case &H6C : o.U8(d(1)) : o.U32(0)
                Case &H2A : mBuffer.Clear() : mBufferRead = 0
                Case &H29
                    If len = 0 Then
                        o.U16(mBufferRead) : o.U16(mBuffer.Count)
                    Else
                        Dim flags = GetU16(d, 0)
                        Dim records As New List(Of Out)
                        Dim size = 4
                        While mBufferRead < mBuffer.Count
                            Dim rec As New Out, tag = mBuffer(mBufferRead)
                            Metadata(rec, flags, tag, False)
                            rec.U16((tag.Epc.Length + 2) * 16) : rec.U16(tag.PC)
                            For Each w In tag.Epc : rec.U16(w) : Next
                            rec.U16(tag.Tag.EpcBank(0))
                            If size + rec.Count > 250 Then Exit While
                            size += rec.Count : records.Add(rec) : mBufferRead += 1
                        End While
                        o.U16(flags) : o.U8(0) : o.U8(records.Count)
                        For Each r In records : o.AddRange(r) : Next
                    End If
                Case &H22
                    Dim tags As List(Of SimTag)
                    Dim count As Integer
                    ' The module searches for the whole timeout before it answers.
                    Thread.Sleep(CInt(GetU16(d, If(len = 4, 2, 3))))
                    If len = 4 Then
                        tags = mField.Where(Function(t) Not t.Killed).ToList()
                        count = Inventory(tags, -1, 0, 0)
                    Else
                        Dim p = 5, patternLength = 0
                        If len >= 21 Then
                            tags = Selected(d(0), d, 9, patternLength)
                            p = 9 + patternLength
                        Else
                            tags = mField.Where(Function(t) Not t.Killed).ToList()
                        End If
                        Dim bank = d(p + 6), ptr = CInt(GetU32(d, p + 7)), words = d(p + 11)
                        count = Inventory(tags, bank, ptr, words)
                    End If
                    o.U8(count)
                    If count = 0 Then status = ST_NO_TAGS
                Case &H21 ' read single
                    Dim t = mField.FirstOrDefault(Function(x) Not x.Killed)
                    If t Is Nothing Then
                        status = ST_NO_TAGS
                    Else
                        Dim flags = GetU16(d, 3)
                        Dim entry As New BufferedTag With {.Tag = t, .Epc = t.Epc, .PC = t.EpcBank(1), .ReadCount = 1, .Rssi = CSByte(-45 - 4 * mField.IndexOf(t))}
                        o.U8(0)
                        Metadata(o, flags, entry, True)
                        For Each w In entry.Epc : o.U16(w) : Next
                        o.U16(t.EpcBank(0))
                    End If
                Case &H28 ' read tag data
                    Dim t = mField.FirstOrDefault(Function(x) Not x.Killed)
                    Dim words = If(t Is Nothing, Nothing, t.ReadWords(d(3), CInt(GetU32(d, 4)), d(8)))
                    If t Is Nothing Then
                        status = ST_NO_TAGS
                    ElseIf words Is Nothing Then
                        status = ST_BAD_VALUE
                    Else
                        o.U8(t.Epc.Length * 2)
                        For Each w In words : o.U16(w) : Next
                        o.AddRange(New Byte(10) {})
                    End If
                Case &H24 ' write tag data
                    Dim patternLength = 0
                    Dim tags = Selected(d(2), d, 12, patternLength)
                    Dim data = Enumerable.Range(0, (len - 12 - patternLength) \ 2).Select(Function(i) GetU16(d, 12 + patternLength + 2 * i)).ToArray()
                    If tags.Count = 0 Then
                        status = ST_NO_TAGS
                    ElseIf Not tags(0).WriteWords(d(7), CInt(GetU32(d, 3)), data) Then
                        status = ST_WRITE_FAILED
                    End If
                Case &H23 ' write EPC
                    Dim t = mField.FirstOrDefault(Function(x) Not x.Killed)
                    If t Is Nothing Then
                        status = ST_NO_TAGS
                    Else
                        t.SetEpc(Enumerable.Range(0, (len - 4) \ 2).Select(Function(i) GetU16(d, 4 + 2 * i)).ToArray())
                    End If
                Case &H26 ' kill
                    Dim patternLength = 0
                    Dim tags = Selected(d(2), d, 8, patternLength)
                    If tags.Count = 0 Then
                        status = ST_NO_TAGS
                    ElseIf tags(0).KillPassword = 0 OrElse tags(0).KillPassword <> GetU32(d, 3) Then
                        status = ST_BAD_KILL_PASSWORD
                    Else
                        tags(0).Killed = True
                    End If
                Case &H25 ' lock
                    Dim patternLength = 0
                    Dim tags = Selected(d(2), d, 11, patternLength)
                    If tags.Count = 0 Then
                        status = ST_NO_TAGS
                    ElseIf tags(0).AccessPassword <> GetU32(d, 3) Then
                        status = ST_WRITE_FAILED
                    Else
                        ' The lock is only recorded: nothing here reads LockMask or LockAction, so
                        ' later writes still change a locked bank, while a real Gen2 tag refuses
                        ' writes to a bank locked against them unless the access password has been
                        ' given.
                        tags(0).LockMask = GetU16(d, 7) : tags(0).LockAction = GetU16(d, 9)
                    End If
                Case Else
                    status = ST_BAD_OPCODE
            End Select
        Catch ex As IndexOutOfRangeException
            Return Reply(op, ST_WRONG_LENGTH, {})
        Catch ex As ArgumentException
            Return Reply(op, ST_WRONG_LENGTH, {})
        End Try
        Return Reply(op, status, If(status = ST_OK, o, New List(Of Byte)))
    End Function
End Class

Module Program
    ''' <summary>ReaderSim.exe PORT TAGFILE [SERIAL [FIRMWARE [HARDWARE]]] (versions in hex, "-" keeps the default), or
    ''' ReaderSim.exe --programmer PORT [FIRMWARE-TEXT]</summary>
    Sub Main(args As String())
        If args.Length >= 2 AndAlso args(0) = "--programmer" Then
            Dim programmer As New ProgrammerSimulator()
            If args.Length > 2 Then programmer.FirmwareText = args(2)
            Console.WriteLine("Programmer stand-in listening on 127.0.0.1:{0}", programmer.Start(Integer.Parse(args(1))))
            Thread.Sleep(Timeout.Infinite)
        End If
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ReaderSim.exe PORT TAGFILE [SERIAL [FIRMWARE [HARDWARE]]] | ReaderSim.exe --programmer PORT [FIRMWARE-TEXT]")
            Environment.Exit(2)
        End If
        Dim sim As New ReaderSimulator(args(1))
        If args.Length > 2 AndAlso args(2) <> "-" Then sim.SerialNumber = args(2)
        If args.Length > 3 AndAlso args(3) <> "-" Then sim.FirmwareVersion = Convert.ToUInt32(args(3), 16)
        If args.Length > 4 AndAlso args(4) <> "-" Then sim.HardwareVersion = Convert.ToUInt32(args(4), 16)
        Dim port = sim.Start(Integer.Parse(args(0)))
        Console.WriteLine("Reader simulator listening on 127.0.0.1:{0}", port)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
