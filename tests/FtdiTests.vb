Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports RenleTro.FTDI
Imports Xunit

''' <summary>The FTDI part over the D2XX stand-in, whose one device is wired to a listener on 127.0.0.1.</summary>
Public Class FtdiTests

    ''' <summary>Points the stand-in's device at an endpoint for the length of a test.</summary>
    Public Shared Function Device(port As Integer, Optional serial As String = "TMSIM001", Optional id As UInteger = &H403A629UI) As IDisposable
        ' These variables tell the simulated D2XX device where to connect and what to report, so
        ' they must be set before anything lists or opens a device; the address is sent as
        ' "host:port".
        Environment.SetEnvironmentVariable("FTD2XX_SIM_ADDR", "127.0.0.1:" & port)
        Environment.SetEnvironmentVariable("FTD2XX_SIM_SERIAL", serial)
        ' The ID is sent as hexadecimal with a 0x prefix, so 16383 becomes "0x3FFF".
        Environment.SetEnvironmentVariable("FTD2XX_SIM_ID", "0x" & id.ToString("X"))
        ' Disposing the returned object removes the device again, so a Using block limits the
        ' device to one test.
        Return New Unplug()
    End Function

    Private Class Unplug : Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only the address is cleared; the final assertion of the FTDI test expects no device
            ' to be listed once it is gone.
            Environment.SetEnvironmentVariable("FTD2XX_SIM_ADDR", Nothing)
        End Sub
    End Class

    <Fact>
    Public Sub DeviceIsListedOpenedAndCarriesBytesBothWays()
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint and
        ' passed to the device.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Using Device(CType(listener.LocalEndpoint, IPEndPoint).Port, "RDR12345")
            Dim devices As List(Of FTDI.DeviceInfo) = Nothing
            Assert.True(FTDIUSBPort.GetDeviceList(devices))
            Assert.Equal("RDR12345", devices.Single().SerialNumber)
            Assert.Equal(FTDIUSBPort.VIDPID_GEMINI200, devices(0).ID)

            Dim link As New FTDIUSBConnection("RDR12345", 115200, FTDI.Data_Bits.BITS_8, FTDI.Parity.NONE, FTDI.Stop_Bits.STOP_BITS_1)
            Dim received As New List(Of Byte)
            Dim got As New ManualResetEvent(False)
            ' Bytes can arrive in several DataRx calls, so they are gathered, and the event is set
            ' only once all three expected bytes are in.
            AddHandler link.DataRx, Sub(s, d, n)
                                        received.AddRange(d.Take(n))
                                        If received.Count >= 3 Then got.Set()
                                    End Sub
            ' Connect comes before AcceptTcpClient because opening the device makes the TCP
            ' connection that the accept then picks up.
            Assert.True(link.Connect())
            Using server = listener.AcceptTcpClient(), stream = server.GetStream()
                ' A TCP read can return fewer bytes than asked for, so the loop keeps reading
                ' until all five bytes have arrived.
                Assert.True(link.Write(New Byte() {&HFF, 0, 3, &H1D, &HC}, 5))
                ' In VB a bound of 4 gives five elements.
                Dim buf(4) As Byte
                Dim total = 0
                While total < 5
                    total += stream.Read(buf, total, 5 - total)
                End While
                Assert.Equal(New Byte() {&HFF, 0, 3, &H1D, &HC}, buf)
                stream.Write(New Byte() {7, 8, 9}, 0, 3)
                Assert.True(got.WaitOne(3000))
                Assert.Equal(New Byte() {7, 8, 9}, received.ToArray())

                Dim userArea As Byte() = {1, 2, 3, 4}
                ' The EEPROM user area must read back exactly as it was written through the same
                ' open port.
                Assert.True(link.Port.WriteEEPROMUserArea(userArea))
                Dim readBack(3) As Byte
                Dim count As UInteger
                Assert.True(link.Port.ReadEEPROMUserArea(readBack, count))
                Assert.Equal(userArea, readBack)
                Dim chip As UInteger
                Assert.True(link.Port.GetChipID(chip))
                Assert.NotEqual(0UI, chip)

                link.Disconnect()
                Assert.False(link.IsConnected)
                Assert.False(link.Port.IsConnected)
                link.Dispose()
                ' A Disconnect straight after Connect still stops the port's monitor thread.
                Dim port As New FTDIUSBPort()
                ' The cycles run on a task so that a stuck monitor thread makes the 20 second wait
                ' fail instead of blocking the test.
                Dim cycles = Tasks.Task.Run(Sub()
                                                For i = 1 To 10
                                                    port.Connect("RDR12345")
                                                    port.Disconnect()
                                                Next
                                            End Sub)
                Assert.True(cycles.Wait(20000))
            End Using
        End Using
        Environment.SetEnvironmentVariable("FTD2XX_SIM_ADDR", Nothing)
        Dim none As List(Of FTDI.DeviceInfo) = Nothing
        ' With the address cleared, the device list call must report failure.
        Assert.False(FTDIUSBPort.GetDeviceList(none))
        listener.Stop()
    End Sub
End Class
