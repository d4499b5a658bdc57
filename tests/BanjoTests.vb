Imports MercuryAPITest
Imports RenleTro.Banjo
Imports Xunit

Public Class BanjoTests

    <Fact>
    Public Sub Actuator128JsonRoundTrips()
        ' Besides the constructor fields, the tag sets model, generation and hardware values, so
        ' the JSON round trip also covers those properties.
        Dim tag As New ACTUATOR128(ACTUATOR128.FilterValues.Actuator, "40123", 7, 3, New Date(2024, 5, 17), 4242) With {.Model_Specific_Number = 9, .ActuatorGeneration = 2, .Hardware_Code = 5}
        Dim json = ACTUATOR128.Serialize(tag)
        Dim back = JSONParser.ParseACT_JSON(json)
        ' The hex encoding, the serial number and a second serialization of the parsed tag are all
        ' compared, so a field that is lost or reformatted on the way through JSON fails the test.
        Assert.Equal(tag.ToHex(), back.ToHex())
        Assert.Equal(tag.SerNum, back.SerNum)
        Assert.Equal(json, ACTUATOR128.Serialize(back))
        ' Cloning an observation is expected to keep the same actuator tag instance, not a copy of
        ' it.
        Assert.Same(tag, New TagObservation(Date.Now, tag, "", "", TagObservation.ObservationType.Kill, 0).Clone().ActuatorTag)
        ' A missing tag serializes to the JSON literal null, but parsing a missing string throws
        ' instead of returning Nothing.
        Assert.Equal("null", ACTUATOR128.Serialize(Nothing))
        Assert.Throws(Of ArgumentNullException)(Function() JSONParser.ParseACT_JSON(Nothing))
    End Sub

    <Fact>
    Public Sub ScanOffersTheUpgradeAndTheWriteStoresIt()
        Using field As New Field(ProgramTests.Tag1), plug = FtdiTests.Device(field.Port, "BANJO001", &H1A0601UI), form As New frmBanjoWrite()
            form.Show()
            Assert.True(ToolScreenTests.WaitFor(Function() form.ReaderStatus.Text = "Reader connected", 40000))
            Threading.Thread.Sleep(500)
            form.btnScanForTag.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblTagUniqueID.Text <> ""))
            Assert.Equal("300833B2DDD9014000000001", form.lblTagUniqueID.Text)
            Assert.True(form.btnUpgradeWriteTag.Visible)
            Dim upgrade = form.lblUpgradeTagID.Text
            ' The proposed upgrade ID is 0x followed by A1 and 30 more hex digits: 32 hex digits
            ' in all, or 128 bits.
            Assert.Matches("^0xA1[0-9A-F]{30}$", upgrade)
            form.btnUpgradeWriteTag.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblStatus.Text = "Lock Successful", 40000))
            ' Read back, the tag is the new encoding: the screen shows its unique number.
            Dim written As RenleTro.RFID.EPCglobal.TDS.EPCEncoding = Nothing
            Assert.True(RenleTro.RFID.EPCglobal.TDS.TryParse(upgrade.Substring(2), written))
            ' Clearing the label lets the wait below see the result of the second scan rather than
            ' the label left by the first.
            form.lblTagUniqueID.Text = ""
            form.btnScanForTag.PerformClick()
            Assert.True(ToolScreenTests.WaitFor(Function() form.lblTagUniqueID.Text <> ""))
            Assert.Equal(DirectCast(written, ACTUATOR128).SerNum.ToString(), form.lblStatus.Text)
            form.Close()
        End Using
    End Sub
End Class
