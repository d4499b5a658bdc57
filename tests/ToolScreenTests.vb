Imports System.Threading
Imports MercuryAPITest
Imports Xunit

Public Class ToolScreenTests

    ''' <summary>Pumps the form's messages until the condition holds or the time is up.</summary>
    Public Shared Function WaitFor(condition As Func(Of Boolean), Optional timeout_ms As Integer = 10000) As Boolean
        Dim deadline = DateTime.UtcNow.AddMilliseconds(timeout_ms)
        ' The condition is tested before the deadline, so a condition that already holds returns
        ' True even with a zero timeout.
        While Not condition()
            If DateTime.UtcNow > deadline Then Return False
            ' The form lives on the test thread, so its queued messages and invoked updates only
            ' run while this loop pumps them.
            Windows.Forms.Application.DoEvents()
            ' The loop can overrun the deadline by one sleep of about 20 ms.
            Thread.Sleep(20)
        End While
        Return True
    End Function

    <Fact>
    Public Sub ResetCodesSendsTheDatedCodeAndNothingOutOfRange()
        Dim programmer As New ReaderSim.ProgrammerSimulator() With {.FirmwareText = "PROG FW 2.3"}
        ' Port 0 lets the simulator take a free port, and Start returns the port it chose.
        Dim port = programmer.Start(0)
        Using plug = FtdiTests.Device(port, "FT2KQ7K7", 16383), form As New frmResetCALVENEXCodes()
            form.Show()
            ' The panel is enabled only after the form has connected to the programmer and logged
            ' its firmware text.
            Assert.True(WaitFor(Function() form.pnlResetCode.Enabled))
            Assert.Contains("Reader FW: PROG FW 2.3", form.lbStatus.Items.Cast(Of String)())
            ' The first click uses 16384 and the second uses 1; the equality check below lets only
            ' the second send anything.
            form.txtStartingSN.Text = "16384"
            form.btnResetCodes.PerformClick()
            form.txtStartingSN.Text = "1"
            form.btnResetCodes.PerformClick()
            Assert.True(WaitFor(Function() programmer.Commands.Count > 0))
            ' The extra pause lets any further command arrive, so the equality check below would
            ' see a second command if one was sent.
            Thread.Sleep(200)
            ' Exactly one command is expected, and it carries the current local date formatted as
            ' year-month-day.
            Assert.Equal({"CALVENEX,105," & Now.ToString("yyyy-MM-dd") & ",0"}, programmer.Commands)
            form.Close()
        End Using
        programmer.Stop()
    End Sub

    <Fact>
    Public Sub SearchHighlightsTheTagDoubleClickedInTheList()
        Using usb As New UsbReader(ProgramTests.Tag1, ProgramTests.Tag2), form As New frmSearch()
            form.Show()
            Assert.True(WaitFor(Function() form.dgvTagList.Rows.Count = 2, 20000))
            ' CellDoubleClick has no public way to be raised, so the protected OnCellDoubleClick
            ' is invoked through reflection.
            Dim doubleClick = GetType(Windows.Forms.DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Column 0 and row 1 double-click the second row of the list.
            doubleClick.Invoke(form.dgvTagList, {New Windows.Forms.DataGridViewCellEventArgs(0, 1)})
            Assert.True(WaitFor(Function() form.dgvTagList.SelectedRows.Count = 1 AndAlso CStr(form.dgvTagList.SelectedRows(0).Cells(0).Value) = "300833B2DDD9014000000002"))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FlashFirmwareWritesTheWholeImageToTheReader()
        Using usb As New UsbReader(ProgramTests.Tag1)
            ' A reader older than the model's minimum can be flashed from the screen.
            usb.Field.Sim.FirmwareVersion = &H1010400UI
            Using form As New frmFlashFirmware()
                form.Show()
                ' The button is enabled only once the form has connected and read the reader's
                ' version, which can take up to 20 seconds.
                Assert.True(WaitFor(Function() form.btnFlashFirmware.Enabled, 20000))
                form.Close()
            End Using
            Dim manager As New M5eControl() With {.SerialNumber = UsbReader.Serial}
            Dim done As New ManualResetEvent(False)
            ' Only the 100 percent report counts as finished.
            AddHandler manager.FlashingFWStatus, Sub(percent, message) If percent = 100 Then done.Set()
            manager.Start()
            ' The bytes cycle through 0 to 250, so the payload does not repeat at any multiple of
            ' 256 bytes, and a shifted copy would not match.
            Dim payload = Enumerable.Range(0, 1000).Select(Function(i) CByte(i Mod 251)).ToArray()
            Dim image As New IO.MemoryStream()
            Dim header As New RenleTro.Utility.ByteWriter()
            ' The 16-byte header is eight bytes of all ones, a zero word and then the payload
            ' length, which here is 1000.
            header.WriteUInt64(&HFFFFFFFFFFFFFFFFUL)
            header.WriteUInt32(0UI)
            header.WriteUInt32(CUInt(payload.Length))
            image.Write(header.ToArray(), 0, 16)
            image.Write(payload, 0, payload.Length)
            ' The stream is rewound so that FlashFirmware reads the image from its header.
            image.Position = 0
            manager.FlashFirmware(image)
            Assert.True(done.WaitOne(20000))
            Dim flash = usb.Field.Sim.Flash(RenleTro.RFID.ThingMagic.FlashMemorySector.APP)
            ' The payload is expected in the application sector starting at offset 0x100 (256).
            Assert.Equal(payload, flash.Skip(&H100).ToArray())
            manager.Stop(5000)
        End Using
    End Sub
End Class

Public Class MassClearTests
    <Fact>
    Public Sub MassClearWritesEachTagOnceAndCountsItVerified()
        Using usb As New UsbReader(ProgramTests.Tag1, ProgramTests.Tag2), form As New frmMassTagClear()
            form.Show()
            form.cboPort.SelectedItem = UsbReader.Serial
            form.btnConnect.PerformClick()
            ' Mass clear is started only after the firmware version has been shown and the button
            ' is enabled.
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblFWVersion.Text <> "" AndAlso form.btnMassClear.Enabled))
            Threading.Thread.Sleep(300)
            form.cbUniqueEPC.Checked = True
            form.btnMassClear.PerformClick()
            ' Two is the count once each tag in the field has been written.
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblCount.Text = "2", 20000))
            ' After a three-second wait the count must still be 2, which shows that no tag was
            ' written or counted a second time.
            Threading.Thread.Sleep(3000)
            Windows.Forms.Application.DoEvents()
            Assert.Equal("2", form.lblCount.Text)
            Assert.Equal(2, form.lsvTagList.Items.Count)
            ' Column 3 holds each tag's status, and every row must read "Verified".
            Assert.All(form.lsvTagList.Items.Cast(Of Windows.Forms.ListViewItem)(), Sub(row) Assert.Equal("Verified", row.SubItems(3).Text))
            Dim epcs = form.lsvTagList.Items.Cast(Of Windows.Forms.ListViewItem)().Select(Function(row) row.SubItems(2).Text).ToList()
            ' Column 2 holds the EPC written to each tag; with unique EPCs turned on, the two
            ' values must differ.
            Assert.NotEqual(epcs(0), epcs(1))
            ' A second click stops the run, and the button's text returns to "Start Mass Clear".
            form.btnMassClear.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.btnMassClear.Text = "Start Mass Clear"))
            form.Close()
        End Using
    End Sub
End Class
