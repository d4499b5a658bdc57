Imports System.Threading
Imports MercuryAPITest
Imports RenleTro.RFID.ThingMagic
Imports Xunit

''' <summary>The reader simulator behind the FTDI stand-in: the USB reader as the program finds it.</summary>
Public Class UsbReader : Implements IDisposable
    Public Const Serial As String = "RDRSIM01"
    Public ReadOnly Field As Field
    Private ReadOnly mPlug As IDisposable

    Public Sub New(ParamArray tagLines As String())
        ' The simulator starts first because the plugged-in device needs its port.
        Field = New Field(tagLines)
        mPlug = FtdiTests.Device(Field.Port, Serial)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mPlug.Dispose()
        Field.Dispose()
    End Sub
End Class

Public Class ProgramTests
    ''' <summary>
    ''' The first token of each line is the EPC that reads are expected to report.
    ''' </summary>
    Public Const Tag1 = "300833B2DDD9014000000001 E2801105200074A0A1B20001 - DEADC0DE 00000000"
    Public Const Tag2 = "300833B2DDD9014000000002 E2801105200074A0A1B20002 - DEADC0DE 00000000"

    <Fact>
    Public Sub ReaderManagerConnectsBySerialAndReadsContinuously()
        Using usb As New UsbReader(Tag1, Tag2)
            Dim manager As New M5eControl()
            Dim info As ReaderInformation = Nothing
            Dim serial As String = Nothing
            Dim seen As New List(Of String)
            Dim gotInfo As New ManualResetEvent(False), gotTags As New ManualResetEvent(False)
            ' The name passed here is the serial reported by the reader; the test expects
            ' SIM00001, not the USB serial RDRSIM01.
            AddHandler manager.ReaderInformationChange, Sub(s, i, n)
                                                             info = i : serial = n : gotInfo.Set()
                                                         End Sub
            AddHandler manager.RFIDTagsRead, Sub(s, tags)
                                                  ' Batches holding fewer than both tags are ignored,
                                                  ' so the event fires only once a single read reports
                                                  ' the two tags together.
                                                  If tags.Count = 2 Then seen = tags.Select(Function(t) t.EPCString).ToList() : gotTags.Set()
                                              End Sub
            Dim found As String = Nothing
            Assert.True(M5eControl.DetectUSBReader(found))
            manager.SerialNumber = found
            ' The starting Q is set before Start, and the probe below checks that the reader
            ' actually received it.
            manager.Gen2StartingQ = 5
            manager.Start()
            Assert.True(gotInfo.WaitOne(10000))
            Assert.Equal(New Version(1, 7, 5, 3), info.FirmwareVersion)
            Assert.Equal("SIM00001", serial)
            manager.StartReadTag(Timeout.Infinite)
            Assert.True(gotTags.WaitOne(10000))
            ' The order of tags in a batch is not fixed, so both lists are compared sorted.
            Assert.Equal({"300833B2DDD9014000000001", "300833B2DDD9014000000002"}, seen.OrderBy(Function(x) x))
            Assert.True(manager.StopReadTagWithWait(5000))
            Using probe As New MercuryComm()
                ' The probe connects to the simulator over TCP on the same port, so it reads the
                ' reader's state directly and does not go through the FTDI path.
                probe.ConnectEthernet("127.0.0.1", usb.Field.Port)
                Dim startingQ As Byte
                Assert.True(probe.GetProtocolConfiguration(ProtocolValue.InitialQ, 3, startingQ))
                Assert.Equal(5, startingQ)
            End Using
            ' A kill sets the kill password that it then uses.
            usb.Field.Write(Tag1)
            ' With only the first tag left in the field, the kill can only act on that EPC.
            Dim killed As Boolean = False, gotKill As New ManualResetEvent(False)
            AddHandler manager.KillTagResponse, Sub(s, t, ok, msg)
                                                    killed = ok : gotKill.Set()
                                                End Sub
            manager.StartKillTag(5000, "300833B2DDD9014000000001")
            Assert.True(gotKill.WaitOne(10000))
            Assert.True(killed)
            ' Stop must succeed within five seconds and leave the manager disconnected.
            Assert.True(manager.Stop(5000))
            Assert.False(manager.IsConnected)
        End Using
    End Sub

    <Fact>
    Public Sub StandaloneReadWritesTheEpcOfTheTagInTheField()
        Using usb As New UsbReader(Tag1), form As New Form1()
            form.Show()
            form.cboPort.SelectedItem = UsbReader.Serial
            form.btnConnect.PerformClick()
            ' Form1 connects within the click handler, so the result is checked straight away with
            ' no wait.
            Assert.Equal("Disconnect", form.btnConnect.Text)
            Assert.Equal("12.06.04.00", form.lblBLVersion.Text)
            form.txtTagID.Text = "1234-5678"
            form.btnWriteID.PerformClick()
            ' A light green background is how the form marks a successful write.
            Assert.Equal(Drawing.Color.LightGreen, form.txtTagID.BackColor)
            form.btnReadTagSingle.PerformClick()
            ' The dash is dropped and the ID is padded on the left with zeros to 24 hex digits:
            ' "1234-5678" gives 000000000000000012345678.
            Assert.Equal("000000000000000012345678", form.lsvTags.Items(0).Text)
            form.Close()
        End Using
    End Sub
End Class
