Imports System.Net
Imports System.Net.Sockets
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.ThingMagic.C1G2
Imports Xunit

Public Class DriverTests
    ''' <summary>
    ''' This is the tag description passed to the simulated Field, and its first entry is the EPC
    ''' the tests expect back from reads.
    ''' </summary>
    Const Tag1 = "300833B2DDD9014000000001 E2801105200074A0A1B20001 - DEADC0DE 00000000"
    Const Tag2 = "300833B2DDD9014000000002 E2801105200074A0A1B20002 - DEADC0DE 00000000"

    <Fact>
    Public Sub ConnectReadsVersionAndSerialNumber()
        ' Field runs a simulated reader on a local port, and the reader is expected to have
        ' fetched version, serial and power data during the connection.
        Using f As New Field(Tag1), reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", f.Port)
            Assert.True(reader.IsConnected)
            Assert.Equal("12.06.04.00", reader.BootLoaderVersion)
            Assert.Equal("00000230", reader.HardwareVersion)
            Assert.Equal("2012/03/15", reader.ApplicationFWDate)
            Assert.Equal(New Version(1, 7, 5, 3), reader.ReaderInfo.FirmwareVersion)
            Assert.Equal("SIM00001", reader.ReaderSerialNumber)
            Assert.Equal(30D, reader.MaxTxPower_dBm)
        End Using
    End Sub

    <Fact>
    Public Sub BufferedReadReturnsEpcsReadCountsAndRssi()
        Using f As New Field(Tag1, Tag2), reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", f.Port)
            Dim count As Byte
            ' Two inventory rounds bring each tag's read count to 2, while count still reports 2
            ' distinct tags.
            Assert.True(reader.ReadTagMultiple(100, count))
            Assert.True(reader.ReadTagMultiple(100, count))
            Assert.Equal(2, count)
            Dim tags As List(Of RFIDTag) = Nothing
            Assert.True(reader.GetTagsInBuffer(MetaDataFlags.ReadCount Or MetaDataFlags.RSSI, tags))
            Assert.Equal({"300833B2DDD9014000000001", "300833B2DDD9014000000002"}, tags.Select(Function(t) t.EPCString))
            Assert.All(tags, Sub(t) Assert.Equal(2, t.ReadCount))
            Assert.Equal(-45, tags(0).RSSI)
            Assert.Equal(&H3000US, tags(0).PC)
            ' Emptying the field shows that a round finding nothing still returns True, with the
            ' no-tags status kept in LastStatusCode.
            f.Write()
            Assert.True(reader.ReadTagMultiple(100, count))
            Assert.Equal(0, count)
            Assert.Equal(MercuryComm.StatusCode.MSG_PROTOCOL_NO_TAGS_FOUND, CType(reader.LastStatusCode, MercuryComm.StatusCode))
            ' A reader-side search longer than the default reply time is still waited for.
            f.Write(Tag1)
            Assert.True(reader.ReadTagMultipleWithData(AntennaSelection.Antenna_1, MemoryBank.TID, 0, 6, 3000, count))
            Assert.Equal(1, count)
        End Using
    End Sub

    <Fact>
    Public Sub MemoryBankWriteIsSeenByTheNextRead()
        Using f As New Field(Tag1), reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", f.Port)
            Dim newEpc As UShort() = {&H1111, &H2222, &H3333, &H4444, &H5555, &H6666}
            ' Six 16-bit words are 96 bits, exactly the 24 hex digits of the EPC that the read
            ' below must return.
            Assert.True(reader.C1G2WriteMemoryBank(2UI, MemoryBank.EPC, 0UI, newEpc))
            Dim tag As RFIDTag = Nothing
            Assert.True(reader.ReadTagSingle(tag, MetaDataFlags.ReadCount Or MetaDataFlags.RSSI, 100))
            Assert.Equal("111122223333444455556666", tag.EPCString)
            Assert.Equal(1, tag.ReadCount)
        End Using
    End Sub

    <Fact>
    Public Sub UiiFilterWritesAndKillsOnlyTheTagItNames()
        Const Tag3 = "300833B2DDD9014000000003 E2801105200074A0A1B20003"
        Using f As New Field(Tag1, Tag2, Tag3), reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", f.Port)
            ' The filter matches the whole EPC of the third tag, so the write and kill below
            ' should affect only that tag.
            Dim filter As New SelectFilter(SelectContents.UII, False, False, 0, 0, RenleTro.Utility.AddressExtensions.HexToByteArray("300833B2DDD9014000000003"))
            ' The two words written into the selected tag's reserved bank are the same value later
            ' passed to C1G2KillTag as its password.
            Assert.True(reader.C1G2WriteMemoryBank(0, MemoryBank.RESERVED, 0, filter, New UShort() {&HDEAD, &HC0DE}, 500))
            Assert.True(reader.C1G2KillTag(&HDEADC0DEUI, filter))
            Dim count As Byte
            Dim tags As List(Of RFIDTag) = Nothing
            ' After the kill, an inventory finds only the first two tags.
            Assert.True(reader.ReadTagMultiple(100, count))
            Assert.True(reader.GetTagsInBuffer(MetaDataFlags.ReadCount, tags))
            Assert.Equal({"300833B2DDD9014000000001", "300833B2DDD9014000000002"}, tags.Select(Function(t) t.EPCString))
        End Using
    End Sub

    <Fact>
    Public Sub TwoRepliesInOneChunkAreBothTaken()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Using protocol As New MercuryProtocol()
            protocol.ConnectEthernet("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
            Using server = listener.AcceptTcpClient()
                ' Two reply frames arrive in one chunk. The first is seven bytes with its two CRC
                ' bytes already present, and the second starts at index 7 and gets its CRC
                ' appended below.
                Dim chunk As Byte() = {&HFF, 0, &H2A, 0, 0, &H1, &HE8, &HFF, 1, &H72, 0, 0, 31}
                ' The CRC covers the frame after the FF header byte. Here that is five bytes from
                ' index 8, matching CalcCRC(reply, 1, 4) in the fake module below.
                Dim crc = MercuryFrame.CalcCRC(chunk, 8, 5)
                chunk = chunk.Concat({CByte(crc >> 8), CByte(crc And &HFF)}).ToArray()
                server.GetStream().Write(chunk, 0, chunk.Length)
                ' Each RxResponse call yields one frame, so the second reply must be kept after
                ' the first one is taken.
                Dim first = MercuryRspFrame.TryCreate(protocol.RxResponse(2000))
                Dim second = MercuryRspFrame.TryCreate(protocol.RxResponse(2000))
                Assert.Equal(&H2A, first.Command)
                Assert.Equal(&H72, second.Command)
                Assert.Equal(New Byte() {31}, second.Data)
                ' A reply whose CRC does not match is dropped, and the next one still gets through.
                chunk(12) = 30
                ' The data byte now differs from what the CRC was computed over, so this frame
                ' alone must produce no response within 500 ms.
                server.GetStream().Write(chunk, 7, 8)
                Assert.Null(protocol.RxResponse(500))
                ' Sending the untouched seven-byte first frame afterwards checks that a valid
                ' reply is still returned after the bad one.
                server.GetStream().Write(chunk, 0, 7)
                Assert.Equal(&H2A, MercuryRspFrame.TryCreate(protocol.RxResponse(2000)).Command)
            End Using
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ErrorAndUnknownStatusesAreReported()
        Using f As New Field(Tag1), reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", f.Port)
            ' The simulator rejects region code 9, and the driver keeps the raw status &H105 along
            ' with its name.
            Assert.False(reader.SetCurrentRegion(CType(9, RegionCodes)))
            Assert.Equal(&H105US, reader.LastStatusCode)
            Assert.Equal("MSG_INVALID_PARAMETER_VALUE", reader.LastStatusMessage)
        End Using
        ' A module answering every command with a status the driver has no name for.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim server As New Threading.Thread(
            Sub()
                Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                    ' Requests are read as fixed five-byte frames, enough for commands with no
                    ' data, and the loop ends once a read returns fewer than five bytes, as on
                    ' close.
                    Dim request(4) As Byte
                    While stream.Read(request, 0, 5) = 5
                        ' Each reply echoes the request's command byte, carries no data and has
                        ' status &H0ABC, which the driver has no name for.
                        Dim reply As Byte() = {&HFF, 0, request(2), &HA, &HBC}
                        Dim crc = MercuryFrame.CalcCRC(reply, 1, 4)
                        reply = reply.Concat({CByte(crc >> 8), CByte(crc And &HFF)}).ToArray()
                        stream.Write(reply, 0, reply.Length)
                    End While
                End Using
            End Sub) With {.IsBackground = True}
        server.Start()
        Using reader As New MercuryComm()
            reader.ConnectEthernet("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
            ' Every command fails, so connecting does not leave the reader connected.
            Assert.False(reader.IsConnected)
            Dim temperature As Byte
            Assert.False(reader.GetCurrentTemperature(temperature))
            Assert.Equal(&HABCUS, reader.LastStatusCode)
            ' With no name for the status, the message is its decimal value: &HABC = 10 × 256 +
            ' 188 = 2748.
            Assert.Equal("2748", reader.LastStatusMessage)
        End Using
        listener.Stop()
    End Sub
End Class
