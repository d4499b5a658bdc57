Imports MercuryAPITest
Imports Xunit

Public Class InitializeTests

    <Fact>
    Public Sub InitializeWritesTheEpcValueAndStepsItDown()
        Using usb As New UsbReader(ProgramTests.Tag1), form As New frmInitialize()
            form.Show()
            form.cboPort.SelectedItem = UsbReader.Serial
            form.btnConnect.PerformClick()
            ' Connecting completes asynchronously, so the test pumps messages until the button
            ' turns into "Disconnect".
            Assert.True(ToolScreenTests.WaitFor(Function() form.btnConnect.Text = "Disconnect"))
            form.txtPC.Text = "3000"
            form.txtTagID.Text = "1234ABD0"
            form.cbAutoIncrement.Checked = True
            form.btnWriteID.PerformClick()
            ' With auto-increment on, a successful write moves the field down by one: 0x1234ABD0 −
            ' 1 = 0x1234ABCF, and that value is also stored as LastTagID.
            Assert.True(ToolScreenTests.WaitFor(Function() form.txtTagID.Text = "1234ABCF"))
            Assert.Equal(Drawing.Color.Green, form.txtTagID.ForeColor)
            Assert.Equal("1234ABCF", MercuryAPITest.My.Settings.LastTagID)
            Assert.True(form.chkManualData.Checked)
            form.btnInventory.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lstTagList.Items.Count = 1))
            ' The written value replaces only the first eight hex digits of the tag's EPC:
            ' 300833B2DDD9014000000001 becomes 1234ABD0DDD9014000000001.
            Assert.Contains("1234ABD0DDD9014000000001", CStr(form.lstTagList.Items(0)))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateCopiesOneTagsEpcOntoTheNext()
        Using usb As New UsbReader(ProgramTests.Tag1), form As New frmDuplicate()
            form.Show()
            Assert.True(ToolScreenTests.WaitFor(Function() form.btnRead.Enabled))
            form.btnRead.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblEPC.Text <> ""))
            Assert.Equal("300833B2DDD9014000000001", form.lblEPC.Text)
            ' The field now holds the second tag only, so the write lands on a different tag than
            ' the one just read.
            usb.Field.Write(ProgramTests.Tag2)
            form.btnWrite.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblResult.Text.StartsWith("Written")))
            ' The label is cleared so that the following wait sees a fresh read and not the
            ' earlier text.
            form.lblEPC.Text = ""
            form.btnRead.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblEPC.Text <> ""))
            ' The new tag now reports the first tag's EPC.
            Assert.Equal("300833B2DDD9014000000001", form.lblEPC.Text)
            form.Close()
        End Using
    End Sub
End Class
