Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports RenleTro.Communications
Imports RenleTro.Utility
Imports Xunit

Public Class BaseLibraryTests

    <Fact>
    Public Sub ByteWriterValuesReadBackMostSignificantByteFirst()
        ' Every multi-byte value is written most significant byte first, so the expected array is
        ' each value's hex digits in order, with -2 as FF FF FF FE.
        Dim w As New ByteWriter()
        w.WriteUInt8(&HFF)
        w.WriteUInt16(&H1D0C)
        w.WriteUInt32(&H20120315UI)
        w.WriteInt32(-2)
        w.WriteUInt16Array(New UShort() {&HDEAD, &HBEEF})
        Dim bytes = w.AsByteArray()
        Assert.Equal(New Byte() {&HFF, &H1D, &HC, &H20, &H12, &H3, &H15, &HFF, &HFF, &HFF, &HFE, &HDE, &HAD, &HBE, &HEF}, bytes)
        Dim r As New ByteReader(bytes)
        Assert.Equal(CByte(&HFF), r.ReadUInt8())
        Assert.Equal(CUShort(&H1D0C), r.ReadUInt16())
        Assert.Equal(&H20120315UI, r.ReadUInt32())
        ' Reads need not follow the write layout: the first FF of -2 reads as signed byte -1, one
        ' FF is skipped, and FF FE then reads as signed 16-bit -2.
        Assert.Equal(CSByte(-1), r.ReadSInt8())
        r.ReadBytes(1)
        Assert.Equal(CShort(-2), r.ReadSInt16())
        Assert.Equal(New UShort() {&HDEAD, &HBEEF}, r.ReadUInt16Array(2))
        Assert.True(r.EndOfBuffer())
        ' Past the end, a fixed-size read throws EndOfStreamException, but ReadBytes returns an
        ' empty array instead.
        Assert.Throws(Of IO.EndOfStreamException)(Function() r.ReadUInt16())
        Assert.Empty(r.ReadBytes(4))
    End Sub

    <Fact>
    Public Sub BlockingQueueHandsItemsAcrossThreadsAndTimesOut()
        ' With capacity 1, a timed Dequeue on the empty queue fails after 50 ms, and a
        ' zero-timeout Enqueue succeeds only while the single slot is free.
        Dim q As New BlockingQueue(Of Integer)(1)
        Dim item As Integer
        Assert.False(q.Dequeue(item, 50))
        Assert.True(q.Enqueue(1, 0))
        Assert.False(q.Enqueue(2, 0))
        Assert.True(q.ItemAddedEvent.WaitOne(0))
        ' The producer calls Enqueue without a timeout, so each call waits until the consumer
        ' frees the slot, and the loop below checks that items still arrive in FIFO order.
        Dim producer As New Thread(Sub()
                                       For i = 2 To 5
                                           q.Enqueue(i)
                                       Next
                                   End Sub)
        producer.Start()
        For expected = 1 To 5
            Assert.True(q.Dequeue(item, 2000))
            Assert.Equal(expected, item)
        Next
        producer.Join()
        Assert.True(q.IsEmpty)
        ' Once drained, the queue must also have reset its not-empty signal.
        Assert.False(q.NotEmptyEvent.WaitOne(0))
    End Sub

    <Fact>
    Public Sub EthernetConnectionReceivesSendsAndReportsRemoteClose()
        ' Port 0 lets the system pick a free loopback port, which is then read back from
        ' LocalEndpoint.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim link As New EthernetConnection("127.0.0.1", port)
        Dim viaDataRx As New List(Of Byte)
        Dim viaEvent As New List(Of Byte)
        Dim got As New ManualResetEvent(False)
        Dim closed As New ManualResetEvent(False)
        AddHandler link.DataRx, Sub(s, d, n) viaDataRx.AddRange(d.Take(n))
        AddHandler link.DataRxEvent, Sub(s, d, n)
                                         SyncLock viaEvent : viaEvent.AddRange(d.Take(n)) : End SyncLock
                                         If viaEvent.Count >= 3 Then got.Set()
                                     End Sub
        AddHandler link.ConnectionStatusChanged, Sub(s, c) If Not c Then closed.Set()
        Assert.True(link.Connect())
        Using server = listener.AcceptTcpClient(), stream = server.GetStream()
            stream.Write(New Byte() {1, 2, 3}, 0, 3)
            ' The wait is on DataRxEvent, and the test expects DataRx to have delivered the same
            ' three bytes by then.
            Assert.True(got.WaitOne(3000))
            Assert.Equal(New Byte() {1, 2, 3}, viaDataRx.ToArray())
            Assert.True(link.Send("~HQES"))
            Dim buf(4) As Byte
            Dim total = 0
            ' A single Read may return fewer bytes than requested, so reading loops until all five
            ' sent characters have arrived.
            While total < 5
                total += stream.Read(buf, total, 5 - total)
            End While
            Assert.Equal("~HQES", Text.Encoding.ASCII.GetString(buf))
        End Using
        ' Leaving the Using block closes the server side, which must raise ConnectionStatusChanged
        ' with False.
        Assert.True(closed.WaitOne(3000))
        Assert.False(link.IsConnected)
        listener.Stop()
    End Sub
End Class
