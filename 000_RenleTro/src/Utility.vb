Imports System.Collections.Generic
Imports System.Runtime.CompilerServices
Imports System.Threading

Namespace Utility

    ''' <summary>Array helpers.</summary>
    Public Module ArrayEx
        ''' <summary>Copies Length elements starting at Index.</summary>
        Public Function GetSubset(Of T)(Source As T(), Index As Integer, Length As Integer) As T()
            ' Length 0 gives an empty array. Array.Copy throws if Index plus Length runs past the
            ' end of Source.
            Dim result(Length - 1) As T
            Array.Copy(Source, Index, result, 0, Length)
            Return result
        End Function

        ''' <summary>The first FirstCount elements of First followed by the first SecondCount of Second.</summary>
        Public Function Concat(Of T)(First As T(), FirstCount As Integer, Second As T(), SecondCount As Integer) As T()
            ' Example: First {1,2,3} with FirstCount 2 and Second {9} with SecondCount 1 gives
            ' {1,2,9}.
            Dim result(FirstCount + SecondCount - 1) As T
            Array.Copy(First, 0, result, 0, FirstCount)
            Array.Copy(Second, 0, result, FirstCount, SecondCount)
            Return result
        End Function

        ''' <summary>Hex text of the values: Prefix, then each value joined by Separator.</summary>
        <Extension>
        Public Function AsString(Of T)(Values As T(), Optional Prefix As String = "", Optional Separator As String = " ") As String
            If Values Is Nothing Then Return Prefix
            Dim parts As New List(Of String)
            ' Each value is boxed, so its runtime type chooses the width: Byte gives 2 hex digits,
            ' UShort 4 and UInteger 8. Other types go through Convert.ToString, so signed integers
            ' come out in decimal.
            For Each v As Object In Values
                Select Case True
                    Case TypeOf v Is Byte : parts.Add(CByte(v).ToString("X2"))
                    Case TypeOf v Is UShort : parts.Add(CUShort(v).ToString("X4"))
                    Case TypeOf v Is UInteger : parts.Add(CUInt(v).ToString("X8"))
                    Case Else : parts.Add(Convert.ToString(v))
                End Select
            Next
            ' Example: UShort {&H12, &HAB} with Prefix "0x" and Separator "," gives "0x0012,00AB".
            Return Prefix & String.Join(Separator, parts)
        End Function
    End Module

    ''' <summary>Builds a byte sequence; multi-byte values go most significant byte first.</summary>
    Public Class ByteWriter
        ''' <summary>
        ''' Bytes build up here in call order; the Get methods copy them out without clearing them.
        ''' </summary>
        Private ReadOnly mStream As New IO.MemoryStream

        ''' <param name="BigEndian">Wire values are big-endian in every case.</param>
        Public Sub New(Optional BigEndian As Boolean = True)
        End Sub

        Private Sub Put(value As ULong, size As Integer)
            ' Writes the lowest size bytes from most to least significant and drops any higher
            ' bits. For example, &H1234 with size 2 writes 12 and then 34.
            For i As Integer = size - 1 To 0 Step -1
                mStream.WriteByte(CByte((value >> (8 * i)) And &HFFUL))
            Next
        End Sub

        Public Sub Write(Value As Byte)
            mStream.WriteByte(Value)
        End Sub

        Public Sub Write(Value As UShort)
            Put(Value, 2)
        End Sub

        Public Sub Write(Value As Byte())
            WriteBytes(Value)
        End Sub

        Public Sub WriteUInt8(Value As Byte)
            mStream.WriteByte(Value)
        End Sub

        Public Sub WriteUInt16(Value As UShort)
            Put(Value, 2)
        End Sub

        Public Sub WriteUInt32(Value As UInteger)
            Put(Value, 4)
        End Sub

        Public Sub WriteUInt64(Value As ULong)
            Put(Value, 8)
        End Sub

        Public Sub WriteInt32(Value As Integer)
            ' Widening to Long and masking keeps the two's-complement bit pattern, so -1 is
            ' written as FF FF FF FF.
            Put(CUInt(Value And &HFFFFFFFFL), 4)
        End Sub

        Public Sub WriteBoolean(Value As Boolean)
            mStream.WriteByte(If(Value, CByte(1), CByte(0)))
        End Sub

        Public Sub WriteBytes(Value As Byte())
            ' A null array writes nothing.
            If Value IsNot Nothing Then mStream.Write(Value, 0, Value.Length)
        End Sub

        Public Sub WriteUInt16Array(Values As UShort())
            ' Each value takes exactly two bytes, so n words add 2n bytes. Values must not be
            ' null.
            For Each v In Values
                Put(v, 2)
            Next
        End Sub

        Public Sub WriteUInt32Array(Values As UInteger())
            For Each v In Values
                Put(v, 4)
            Next
        End Sub

        Public Function GetBytes() As Byte()
            ' GetBytes, AsByteArray and ToArray act the same: each returns a new copy of
            ' everything written so far, and writing can go on afterwards.
            Return mStream.ToArray()
        End Function

        Public Function AsByteArray() As Byte()
            Return mStream.ToArray()
        End Function

        Public Function ToArray() As Byte()
            Return mStream.ToArray()
        End Function
    End Class

    ''' <summary>Reads values written by ByteWriter, most significant byte first.</summary>
    Public Class ByteReader
        Private ReadOnly mStream As IO.Stream
        ''' <summary>
        ''' The stream position when the reader was created. Length and Offset are measured from it,
        ''' so bytes before that point are ignored; for a byte array it stays 0.
        ''' </summary>
        Private ReadOnly mStart As Long

        Public Sub New(Data As Byte(), Optional BigEndian As Boolean = True)
            ' A read-only view over Data. BigEndian is not used; values are always read most
            ' significant byte first.
            mStream = New IO.MemoryStream(Data, False)
        End Sub

        Public Sub New(Stream As IO.Stream, Optional BigEndian As Boolean = True)
            mStream = Stream
            mStart = Stream.Position
        End Sub

        Public ReadOnly Property Length As Long
            Get
                Return mStream.Length - mStart
            End Get
        End Property

        ''' <summary>Bytes consumed so far.</summary>
        Public ReadOnly Property Offset As Long
            Get
                Return mStream.Position - mStart
            End Get
        End Property

        Public ReadOnly Property BytesRemaining As Long
            Get
                Return Length - Offset
            End Get
        End Property

        Public Function EndOfBuffer() As Boolean
            Return BytesRemaining <= 0
        End Function

        Public Function IsEndOfStream() As Boolean
            Return BytesRemaining <= 0
        End Function

        ''' <summary>
        ''' Builds the value most significant byte first: bytes 01 02 give &amp;H0102. Running out
        ''' of data throws EndOfStreamException, and the bytes read before that stay consumed.
        ''' </summary>
        Private Function Take(size As Integer) As ULong
            Dim value As ULong = 0
            For i As Integer = 1 To size
                Dim b = mStream.ReadByte()
                If b < 0 Then Throw New IO.EndOfStreamException()
                value = (value << 8) Or CULng(b)
            Next
            Return value
        End Function

        Public Function ReadByte() As Byte
            Return CByte(Take(1))
        End Function

        Public Function ReadUInt8() As Byte
            Return CByte(Take(1))
        End Function

        Public Function ReadSInt8() As SByte
            Dim b = CInt(Take(1))
            ' Maps the unsigned byte to two's complement: &HFF gives -1 and &H80 gives -128.
            Return CSByte(If(b > &H7F, b - &H100, b))
        End Function

        Public Function ReadBoolean() As Boolean
            Return Take(1) <> 0
        End Function

        Public Function ReadUInt16() As UShort
            Return CUShort(Take(2))
        End Function

        Public Function ReadUInt16(Count As Integer) As UShort()
            Return ReadUInt16Array(Count)
        End Function

        Public Function ReadSInt16() As Short
            Dim w = CInt(Take(2))
            ' The same mapping for 16 bits: &HFFFE gives -2.
            Return CShort(If(w > &H7FFF, w - &H10000, w))
        End Function

        Public Function ReadUInt32() As UInteger
            Return CUInt(Take(4))
        End Function

        Public Function ReadUInt64() As ULong
            Return Take(8)
        End Function

        ''' <summary>Up to Count bytes; fewer at the end of the data.</summary>
        Public Function ReadBytes(Count As Integer) As Byte()
            If Count < 0 Then Throw New ArgumentOutOfRangeException(NameOf(Count))
            Dim buffer(Count - 1) As Byte
            Dim total As Integer = 0
            ' Loops because Stream.Read may return fewer bytes than requested; a result of 0 means
            ' the data has ended.
            While total < Count
                Dim n = mStream.Read(buffer, total, Count - total)
                If n <= 0 Then Exit While
                total += n
            End While
            ' Shrinks the array to what was read; if nothing was read, the result is an empty
            ' array.
            If total < Count Then ReDim Preserve buffer(total - 1)
            Return buffer
        End Function

        Public Function ReadUInt16Array(Count As Integer) As UShort()
            If Count < 0 Then Throw New ArgumentOutOfRangeException(NameOf(Count))
            ' Count 0 gives an empty array. Too few bytes makes ReadUInt16 throw
            ' EndOfStreamException partway through.
            Dim values(Count - 1) As UShort
            For i As Integer = 0 To Count - 1
                values(i) = ReadUInt16()
            Next
            Return values
        End Function

        Public Function ReadUInt32Array(Count As Integer) As UInteger()
            If Count < 0 Then Throw New ArgumentOutOfRangeException(NameOf(Count))
            Dim values(Count - 1) As UInteger
            For i As Integer = 0 To Count - 1
                values(i) = ReadUInt32()
            Next
            Return values
        End Function
    End Class

    ''' <summary>A thread-safe FIFO with an optional capacity and a handle that is set while items wait.</summary>
    Public Class BlockingQueue(Of T)
        ''' <summary>
        ''' Also serves as the monitor: every access, and the Wait and PulseAll signalling between
        ''' Enqueue and Dequeue, go through its lock.
        ''' </summary>
        Private ReadOnly mQueue As New Queue(Of T)
        Private ReadOnly mCapacity As Integer
        ''' <summary>
        ''' Set while items are waiting and reset when the last one is taken, so callers can wait on
        ''' it together with other WaitHandles.
        ''' </summary>
        Private ReadOnly mNotEmpty As New ManualResetEvent(False)

        ''' <param name="Capacity">0 for no limit.</param>
        Public Sub New(Optional Capacity As Integer = 0)
            mCapacity = Capacity
        End Sub

        Public ReadOnly Property ItemAddedEvent As WaitHandle
            Get
                Return mNotEmpty
            End Get
        End Property

        Public ReadOnly Property NotEmptyEvent As WaitHandle
            Get
                Return mNotEmpty
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                SyncLock mQueue
                    Return mQueue.Count = 0
                End SyncLock
            End Get
        End Property

        ''' <summary>Adds an item, waiting up to timeout_ms for room; False if there was none.</summary>
        Public Function Enqueue(Item As T, Optional timeout_ms As Integer = Timeout.Infinite) As Boolean
            SyncLock mQueue
                ' One deadline covers the whole call. Each wake-up recomputes the time left, so
                ' repeated pulses cannot stretch the wait; with Timeout.Infinite the deadline is
                ' unused.
                Dim deadline = DateTime.UtcNow.AddMilliseconds(Math.Max(0, timeout_ms))
                ' Capacity 0 never blocks. When the queue is full, Monitor.Wait releases the lock
                ' until a Dequeue pulses, and a timed-out wait returns False only if the queue is
                ' still full.
                While mCapacity > 0 AndAlso mQueue.Count >= mCapacity
                    Dim left = If(timeout_ms = Timeout.Infinite, Timeout.Infinite, CInt(Math.Max(0, (deadline - DateTime.UtcNow).TotalMilliseconds)))
                    If left = 0 OrElse Not Monitor.Wait(mQueue, left) Then
                        If mQueue.Count >= mCapacity Then Return False
                    End If
                End While
                mQueue.Enqueue(Item)
                mNotEmpty.Set()
                ' Wakes waiting Dequeue callers. PulseAll is needed because both enqueuers and
                ' dequeuers wait on the same object.
                Monitor.PulseAll(mQueue)
                Return True
            End SyncLock
        End Function

        ''' <summary>Takes the oldest item, waiting up to timeout_ms (-1 = forever); False on timeout.</summary>
        Public Function Dequeue(ByRef Item As T, timeout_ms As Integer) As Boolean
            SyncLock mQueue
                ' Uses the same deadline scheme as Enqueue. A timeout of 0 returns at once when
                ' the queue is empty, with Item set to Nothing.
                Dim deadline = DateTime.UtcNow.AddMilliseconds(Math.Max(0, timeout_ms))
                While mQueue.Count = 0
                    Dim left = If(timeout_ms = Timeout.Infinite, Timeout.Infinite, CInt(Math.Max(0, (deadline - DateTime.UtcNow).TotalMilliseconds)))
                    If left = 0 OrElse Not Monitor.Wait(mQueue, left) Then
                        If mQueue.Count = 0 Then
                            Item = Nothing
                            Return False
                        End If
                    End If
                End While
                Item = mQueue.Dequeue()
                ' Reset only when the last item leaves, so the handle keeps showing that items are
                ' waiting.
                If mQueue.Count = 0 Then mNotEmpty.Reset()
                ' Wakes enqueuers that are waiting for room.
                Monitor.PulseAll(mQueue)
                Return True
            End SyncLock
        End Function

        ''' <summary>Takes the oldest item, waiting for one.</summary>
        Public Function Dequeue() As T
            Dim item As T
            ' With an infinite wait this returns only once an item has arrived, so the Boolean
            ' result is not checked.
            Dequeue(item, Timeout.Infinite)
            Return item
        End Function
    End Class

    ''' <summary>Bytes seen as big-endian 16-bit words.</summary>
    Public Class WordBuffer
        Private ReadOnly mBytes As Byte()

        Public Sub New(Bytes As Byte())
            mBytes = Bytes
        End Sub

        Public Function ToUShortArray(Count As Integer) As UShort()
            ' Reads Count words from the start of the bytes: 12 34 56 78 gives &H1234 and &H5678.
            ' Fewer than 2*Count bytes throws EndOfStreamException.
            Return New ByteReader(mBytes).ReadUInt16Array(Count)
        End Function
    End Class

    ''' <summary>Hex text to bytes and words; spaces and '-' are ignored, an odd length is padded with a leading 0.</summary>
    Public Module AddressExtensions
        Public Function HexToByteArray(Hex As String) As Byte()
            ' Example: "A-BC" becomes "ABC", is padded to "0ABC" and gives 0A BC. An empty string
            ' gives an empty array, and a pair that is not hex makes Byte.Parse throw
            ' FormatException.
            Dim digits = Hex.Replace(" ", "").Replace("-", "")
            If digits.Length Mod 2 = 1 Then digits = "0" & digits
            Dim bytes(digits.Length \ 2 - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                bytes(i) = Byte.Parse(digits.Substring(2 * i, 2), Globalization.NumberStyles.AllowHexSpecifier)
            Next
            Return bytes
        End Function

        Public Function HexToUshortArray(Hex As String) As UShort()
            Dim bytes = HexToByteArray(Hex)
            ' An odd byte count gets a leading zero byte so the words divide evenly. For example,
            ' "123456" gives 12 34 56, then 00 12 34 56, which makes the words &H0012 and &H3456.
            If bytes.Length Mod 2 = 1 Then bytes = Concat(New Byte() {0}, 1, bytes, bytes.Length)
            Return New WordBuffer(bytes).ToUShortArray(bytes.Length \ 2)
        End Function

        <Extension>
        Public Function ParseHex8(Hex As String) As Byte()
            Return HexToByteArray(Hex)
        End Function
    End Module
End Namespace
