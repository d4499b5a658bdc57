Imports System.IO.Ports

Imports RenleTro.FTDI

Partial Public Class frmInitialize
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

#End Region

#Region "Private Functions"

    Private Function ReadDeviceSerialNumber() As String
        Dim m5eSerialNumber As String = Nothing
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.Success
        Dim numDevices As UInt32 = 0
        Dim devList As List(Of FTDI.DeviceInfo) = Nothing

        If FTDI.GetNumberOfFTDIPDevices(numDevices, ftStatus) Then
            Debug.Print(String.Format("FTDI numDevices:{0}", numDevices))
        Else
            Support.WriteLn(String.Format("Active FTDI device communication error: {0}", ftStatus.ToString))
            Return Nothing
        End If

        ' No attached devices gives Nothing, just as a failed count does.
        If numDevices = 0 Then
            Support.WriteLn(String.Format("Active FTDI device communication error: {0}", ftStatus.ToString))
            Return Nothing
        End If

        If FTDI.GetDeviceListFTD2XX(devList, ftStatus) AndAlso Not IsNothing(devList) AndAlso devList.Count > 0 Then
            For Each dev As FTDI.DeviceInfo In devList
                ' If several readers match, the last one in the list wins.
                If (dev.ID = FTDI.MercuryAPI_USB_VID_PID) OrElse (dev.ID = FTDI.MercuryAPI_USB_VID_PID_CP2102) Then
                    m5eSerialNumber = dev.SerialNumber
                End If
                Support.WriteLn(String.Format("FTDI deviceinfo: flags:{0} type:{1} ID:{2} LocId:{3} SerialNumber:{4} Description: {5}", dev.Flags, dev.Type.ToString, dev.ID, dev.LocId, dev.SerialNumber, dev.Description))
                Dim bytesInQueue As UInt32 = 0
                FT_STATUS_GetQueueStatus(dev.ftHandle, bytesInQueue)
                Debug.Print(String.Format("FT_STATUS_GetQueueStatus with inputHandle: {0}", bytesInQueue))

                If bytesInQueue > 0 Then
                    ' The buffer is 10 bytes longer than the queue: 5 queued bytes give a 15-byte
                    ' array.
                    Dim rxData(bytesInQueue - 1 + 10) As Byte
                    Dim bytesRxed As UInt32 = 0
                    Dim fts As FTDI.StatusCode = FT_STATUS_Read(dev.ftHandle, rxData, bytesRxed)
                    Debug.Print(String.Format("FT_STATUS_GetQueueStatus with {0}, rtnCode:{1}, bytes:{2}", bytesRxed, fts.ToString, BitConverter.ToString(rxData).Replace("-", "")))
                End If

                Support.WriteLn("")
            Next
        End If
        Return m5eSerialNumber
    End Function

    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        LoadDeviceList()

        Label1.Text = CfgInit.InitIni.ReadTagEpcValue
        ' Runs after LoadDeviceList so the saved device can be matched, and it replaces the USB
        ' reader picked there. FindStringExact returns -1 when the saved name is missing, which
        ' leaves nothing selected.
        cbDevice.SelectedIndex = cbDevice.FindStringExact(CfgInit.InitIni.ReadReaderDevice)
        ' Power is stored in hundredths: a stored 2500 shows as 25.
        NumericUpDown1.Value = (CfgInit.InitIni.ReadTransmitPowerLimit) / 100
        rbTH.Checked = CfgInit.InitIni.ReadRegionTH
        rbEU3Region.Checked = CfgInit.InitIni.ReadRegionEU3
    End Sub

#End Region

#Region "frmMain Event Handlers"

    ''' <summary>
    ''' This event handler stores the settings when the form closes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        CfgInit.InitIni.WriteTagEpcValue(Label1.Text)
        ' Converts back to hundredths: 25.5 is written as 2550.
        CfgInit.InitIni.WriteTransmitPowerLimit(CInt(NumericUpDown1.Value * 100))
        ' Saves the combo text, which is empty when nothing is selected.
        CfgInit.InitIni.WriteReaderDevice(cbDevice.Text)
        If Not IsNothing(mRdrMgr) Then
            mRdrMgr.StopInputTransmissionLevelMonitoring()
        End If
    End Sub

    Private Sub LoadDeviceList()
        Dim ports As String() = SerialPort.GetPortNames()
        cbDevice.Items.Clear()
        ' Sorted so COM ports come first in order, with USB reader serial numbers added after
        ' them.
        Array.Sort(ports)

        For Each port As String In ports
            Dim index As Integer = cbDevice.Items.Add(port)
        Next

        Dim devList As List(Of FTDI.DeviceInfo) = Nothing
        Dim ftStatus As FTDI.StatusCode = FTDI.StatusCode.Success
        If FTDI.GetDeviceListFTD2XX(devList, ftStatus) Then
            For Each dev As FTDI.DeviceInfo In devList
                If (dev.ID = FTDI.MercuryAPI_USB_VID_PID) OrElse (dev.ID = FTDI.MercuryAPI_USB_VID_PID_CP2102) Then
                    ' Each matching reader is selected in turn, so the last one stays selected.
                    cbDevice.SelectedIndex = cbDevice.Items.Add(dev.SerialNumber)
                End If
            Next
        End If
    End Sub

#End Region


End Class
