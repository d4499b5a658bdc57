Partial Class frmBanjoWrite
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.grpUpgrade = New System.Windows.Forms.GroupBox()
        Me.btnScanForTag = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnReconnect = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudTXPower = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTagUniqueID = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblUpgradeTagID = New System.Windows.Forms.Label()
        Me.btnUpgradeWriteTag = New System.Windows.Forms.Button()
        Me.btnInsertInitRecord = New System.Windows.Forms.Button()
        Me.grpActuator128Print = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtWritePartNumber = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPrintQty = New System.Windows.Forms.TextBox()
        Me.btnPrintStart = New System.Windows.Forms.Button()
        Me.btnPrintPause = New System.Windows.Forms.Button()
        Me.btnPrintCancel = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblPrintingLabels = New System.Windows.Forms.Label()
        Me.lblPrintTagId = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.pnlPrintStatus = New System.Windows.Forms.Panel()
        Me.pnlPrintStatusNotification = New System.Windows.Forms.Panel()
        Me.lblIcon = New System.Windows.Forms.Label()
        Me.lblPrintStatus = New System.Windows.Forms.Label()
        Me.btnPrintStatusOK = New System.Windows.Forms.Button()
        Me.btnPrintStatusCancel = New System.Windows.Forms.Button()
        Me.btnPrintStatusResume = New System.Windows.Forms.Button()
        Me.cmbFTDI = New System.Windows.Forms.ComboBox()
        Me.m5eantennaPort1 = New System.Windows.Forms.TextBox()
        Me.rtxtFTDIInfo = New System.Windows.Forms.RichTextBox()
        Me.tmrFindReader = New System.Windows.Forms.Timer(Me._components)
        Me.tmrAutoRead = New System.Windows.Forms.Timer(Me._components)
        Me.ilIcons = New System.Windows.Forms.ImageList(Me._components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslFW = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslPrinterStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SuspendLayout()
        '
        'ilIcons: blank placeholder images (none, warning, information, error, question)
        '
        For i As Integer = 0 To 5
            Me.ilIcons.Images.Add(New System.Drawing.Bitmap(32, 32))
        Next
        Me.ilIcons.ImageSize = New System.Drawing.Size(32, 32)
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Location = New System.Drawing.Point(12, 8)
        Me.lblStatus.Size = New System.Drawing.Size(600, 22)
        Me.lblStatus.Text = ""
        Me.Controls.Add(Me.lblStatus)
        '
        'grpUpgrade
        '
        Me.grpUpgrade.Name = "grpUpgrade"
        Me.grpUpgrade.Location = New System.Drawing.Point(12, 36)
        Me.grpUpgrade.Size = New System.Drawing.Size(600, 200)
        Me.grpUpgrade.Text = "Upgrade Tag"
        Me.Controls.Add(Me.grpUpgrade)
        '
        'btnScanForTag
        '
        Me.btnScanForTag.Name = "btnScanForTag"
        Me.btnScanForTag.Location = New System.Drawing.Point(12, 24)
        Me.btnScanForTag.Size = New System.Drawing.Size(140, 30)
        Me.btnScanForTag.Text = "Scan for Tag"
        Me.grpUpgrade.Controls.Add(Me.btnScanForTag)
        '
        'btnStart
        '
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Location = New System.Drawing.Point(160, 24)
        Me.btnStart.Size = New System.Drawing.Size(140, 30)
        Me.btnStart.Text = "START READER"
        Me.grpUpgrade.Controls.Add(Me.btnStart)
        '
        'btnReconnect
        '
        Me.btnReconnect.Name = "btnReconnect"
        Me.btnReconnect.Location = New System.Drawing.Point(308, 24)
        Me.btnReconnect.Size = New System.Drawing.Size(140, 30)
        Me.btnReconnect.Text = "Reconnect"
        Me.btnReconnect.Visible = False
        Me.grpUpgrade.Controls.Add(Me.btnReconnect)
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(456, 30)
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.Text = "TX Power"
        Me.grpUpgrade.Controls.Add(Me.Label1)
        '
        'nudTXPower
        '
        Me.nudTXPower.Name = "nudTXPower"
        Me.nudTXPower.Location = New System.Drawing.Point(528, 26)
        Me.nudTXPower.Size = New System.Drawing.Size(60, 22)
        Me.grpUpgrade.Controls.Add(Me.nudTXPower)
        '
        'Label4
        '
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(12, 66)
        Me.Label4.Size = New System.Drawing.Size(120, 20)
        Me.Label4.Text = "Tag ID"
        Me.grpUpgrade.Controls.Add(Me.Label4)
        '
        'lblTagUniqueID
        '
        Me.lblTagUniqueID.Name = "lblTagUniqueID"
        Me.lblTagUniqueID.Location = New System.Drawing.Point(136, 64)
        Me.lblTagUniqueID.Size = New System.Drawing.Size(360, 22)
        Me.lblTagUniqueID.Text = ""
        Me.lblTagUniqueID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.grpUpgrade.Controls.Add(Me.lblTagUniqueID)
        '
        'Button3
        '
        Me.Button3.Name = "Button3"
        Me.Button3.Location = New System.Drawing.Point(504, 62)
        Me.Button3.Size = New System.Drawing.Size(84, 26)
        Me.Button3.Text = "Copy"
        Me.grpUpgrade.Controls.Add(Me.Button3)
        '
        'Label5
        '
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(12, 100)
        Me.Label5.Size = New System.Drawing.Size(120, 20)
        Me.Label5.Text = "Upgrade Tag ID"
        Me.grpUpgrade.Controls.Add(Me.Label5)
        '
        'lblUpgradeTagID
        '
        Me.lblUpgradeTagID.Name = "lblUpgradeTagID"
        Me.lblUpgradeTagID.Location = New System.Drawing.Point(136, 98)
        Me.lblUpgradeTagID.Size = New System.Drawing.Size(360, 22)
        Me.lblUpgradeTagID.Text = ""
        Me.lblUpgradeTagID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.grpUpgrade.Controls.Add(Me.lblUpgradeTagID)
        '
        'btnUpgradeWriteTag
        '
        Me.btnUpgradeWriteTag.Name = "btnUpgradeWriteTag"
        Me.btnUpgradeWriteTag.Location = New System.Drawing.Point(12, 134)
        Me.btnUpgradeWriteTag.Size = New System.Drawing.Size(180, 30)
        Me.btnUpgradeWriteTag.Text = "Upgrade / Write Tag"
        Me.btnUpgradeWriteTag.Visible = False
        Me.grpUpgrade.Controls.Add(Me.btnUpgradeWriteTag)
        '
        'btnInsertInitRecord
        '
        Me.btnInsertInitRecord.Name = "btnInsertInitRecord"
        Me.btnInsertInitRecord.Location = New System.Drawing.Point(200, 134)
        Me.btnInsertInitRecord.Size = New System.Drawing.Size(180, 30)
        Me.btnInsertInitRecord.Text = "Insert Init Record"
        Me.btnInsertInitRecord.Visible = False
        Me.grpUpgrade.Controls.Add(Me.btnInsertInitRecord)
        '
        'grpActuator128Print
        '
        Me.grpActuator128Print.Name = "grpActuator128Print"
        Me.grpActuator128Print.Location = New System.Drawing.Point(12, 244)
        Me.grpActuator128Print.Size = New System.Drawing.Size(600, 210)
        Me.grpActuator128Print.Text = "Actuator 128 Print"
        Me.Controls.Add(Me.grpActuator128Print)
        '
        'Label6
        '
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(12, 28)
        Me.Label6.Size = New System.Drawing.Size(120, 20)
        Me.Label6.Text = "Part Number"
        Me.grpActuator128Print.Controls.Add(Me.Label6)
        '
        'txtWritePartNumber
        '
        Me.txtWritePartNumber.Name = "txtWritePartNumber"
        Me.txtWritePartNumber.Location = New System.Drawing.Point(136, 26)
        Me.txtWritePartNumber.Size = New System.Drawing.Size(200, 22)
        Me.grpActuator128Print.Controls.Add(Me.txtWritePartNumber)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.Text = "Quantity"
        Me.grpActuator128Print.Controls.Add(Me.Label2)
        '
        'txtPrintQty
        '
        Me.txtPrintQty.Name = "txtPrintQty"
        Me.txtPrintQty.Location = New System.Drawing.Point(136, 56)
        Me.txtPrintQty.Size = New System.Drawing.Size(80, 22)
        Me.grpActuator128Print.Controls.Add(Me.txtPrintQty)
        '
        'btnPrintStart
        '
        Me.btnPrintStart.Name = "btnPrintStart"
        Me.btnPrintStart.Location = New System.Drawing.Point(12, 88)
        Me.btnPrintStart.Size = New System.Drawing.Size(120, 30)
        Me.btnPrintStart.Text = "Start"
        Me.btnPrintStart.Visible = False
        Me.grpActuator128Print.Controls.Add(Me.btnPrintStart)
        '
        'btnPrintPause
        '
        Me.btnPrintPause.Name = "btnPrintPause"
        Me.btnPrintPause.Location = New System.Drawing.Point(140, 88)
        Me.btnPrintPause.Size = New System.Drawing.Size(120, 30)
        Me.btnPrintPause.Text = "Pause"
        Me.btnPrintPause.Enabled = False
        Me.grpActuator128Print.Controls.Add(Me.btnPrintPause)
        '
        'btnPrintCancel
        '
        Me.btnPrintCancel.Name = "btnPrintCancel"
        Me.btnPrintCancel.Location = New System.Drawing.Point(268, 88)
        Me.btnPrintCancel.Size = New System.Drawing.Size(120, 30)
        Me.btnPrintCancel.Text = "Cancel"
        Me.btnPrintCancel.Enabled = False
        Me.grpActuator128Print.Controls.Add(Me.btnPrintCancel)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 128)
        Me.ProgressBar1.Size = New System.Drawing.Size(576, 20)
        Me.grpActuator128Print.Controls.Add(Me.ProgressBar1)
        '
        'lblPrintingLabels
        '
        Me.lblPrintingLabels.Name = "lblPrintingLabels"
        Me.lblPrintingLabels.Location = New System.Drawing.Point(12, 154)
        Me.lblPrintingLabels.Size = New System.Drawing.Size(300, 20)
        Me.lblPrintingLabels.Text = ""
        Me.grpActuator128Print.Controls.Add(Me.lblPrintingLabels)
        '
        'lblPrintTagId
        '
        Me.lblPrintTagId.Name = "lblPrintTagId"
        Me.lblPrintTagId.Location = New System.Drawing.Point(12, 178)
        Me.lblPrintTagId.Size = New System.Drawing.Size(480, 22)
        Me.lblPrintTagId.Text = ""
        Me.lblPrintTagId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.grpActuator128Print.Controls.Add(Me.lblPrintTagId)
        '
        'Button4
        '
        Me.Button4.Name = "Button4"
        Me.Button4.Location = New System.Drawing.Point(504, 176)
        Me.Button4.Size = New System.Drawing.Size(84, 26)
        Me.Button4.Text = "Copy"
        Me.grpActuator128Print.Controls.Add(Me.Button4)
        '
        'pnlPrintStatus
        '
        Me.pnlPrintStatus.Name = "pnlPrintStatus"
        Me.pnlPrintStatus.Location = New System.Drawing.Point(12, 462)
        Me.pnlPrintStatus.Size = New System.Drawing.Size(600, 110)
        Me.pnlPrintStatus.Visible = False
        Me.Controls.Add(Me.pnlPrintStatus)
        '
        'pnlPrintStatusNotification
        '
        Me.pnlPrintStatusNotification.Name = "pnlPrintStatusNotification"
        Me.pnlPrintStatusNotification.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrintStatusNotification.Size = New System.Drawing.Size(600, 8)
        Me.pnlPrintStatus.Controls.Add(Me.pnlPrintStatusNotification)
        '
        'lblIcon
        '
        Me.lblIcon.Name = "lblIcon"
        Me.lblIcon.Location = New System.Drawing.Point(8, 16)
        Me.lblIcon.Size = New System.Drawing.Size(40, 40)
        Me.lblIcon.Text = ""
        Me.lblIcon.ImageList = Me.ilIcons
        Me.pnlPrintStatus.Controls.Add(Me.lblIcon)
        '
        'lblPrintStatus
        '
        Me.lblPrintStatus.Name = "lblPrintStatus"
        Me.lblPrintStatus.Location = New System.Drawing.Point(56, 16)
        Me.lblPrintStatus.Size = New System.Drawing.Size(536, 50)
        Me.lblPrintStatus.Text = ""
        Me.pnlPrintStatus.Controls.Add(Me.lblPrintStatus)
        '
        'btnPrintStatusOK
        '
        Me.btnPrintStatusOK.Name = "btnPrintStatusOK"
        Me.btnPrintStatusOK.Location = New System.Drawing.Point(256, 72)
        Me.btnPrintStatusOK.Size = New System.Drawing.Size(108, 30)
        Me.btnPrintStatusOK.Text = "OK"
        Me.pnlPrintStatus.Controls.Add(Me.btnPrintStatusOK)
        '
        'btnPrintStatusCancel
        '
        Me.btnPrintStatusCancel.Name = "btnPrintStatusCancel"
        Me.btnPrintStatusCancel.Location = New System.Drawing.Point(370, 72)
        Me.btnPrintStatusCancel.Size = New System.Drawing.Size(108, 30)
        Me.btnPrintStatusCancel.Text = "Cancel"
        Me.pnlPrintStatus.Controls.Add(Me.btnPrintStatusCancel)
        '
        'btnPrintStatusResume
        '
        Me.btnPrintStatusResume.Name = "btnPrintStatusResume"
        Me.btnPrintStatusResume.Location = New System.Drawing.Point(484, 72)
        Me.btnPrintStatusResume.Size = New System.Drawing.Size(108, 30)
        Me.btnPrintStatusResume.Text = "Resume"
        Me.pnlPrintStatus.Controls.Add(Me.btnPrintStatusResume)
        '
        'cmbFTDI
        '
        Me.cmbFTDI.Name = "cmbFTDI"
        Me.cmbFTDI.Location = New System.Drawing.Point(620, 36)
        Me.cmbFTDI.Size = New System.Drawing.Size(200, 24)
        Me.cmbFTDI.Visible = False
        Me.Controls.Add(Me.cmbFTDI)
        '
        'm5eantennaPort1
        '
        Me.m5eantennaPort1.Name = "m5eantennaPort1"
        Me.m5eantennaPort1.Location = New System.Drawing.Point(620, 64)
        Me.m5eantennaPort1.Size = New System.Drawing.Size(200, 22)
        Me.m5eantennaPort1.Visible = False
        Me.Controls.Add(Me.m5eantennaPort1)
        '
        'rtxtFTDIInfo
        '
        Me.rtxtFTDIInfo.Name = "rtxtFTDIInfo"
        Me.rtxtFTDIInfo.Location = New System.Drawing.Point(620, 92)
        Me.rtxtFTDIInfo.Size = New System.Drawing.Size(200, 100)
        Me.rtxtFTDIInfo.Visible = False
        Me.Controls.Add(Me.rtxtFTDIInfo)
        '
        'nudTXPower
        '
        Me.nudTXPower.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTXPower.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTXPower.Value = New Decimal(New Integer() {26, 0, 0, 0})
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReaderStatus, Me.tsslFW, Me.tsslPrinterStatus})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.ReaderStatus.Name = "ReaderStatus"
        Me.ReaderStatus.Text = "Reader not connected"
        Me.tsslFW.Name = "tsslFW"
        Me.tsslPrinterStatus.Name = "tsslPrinterStatus"
        Me.tmrAutoRead.Interval = 1000
        '
        'frmBanjoWrite
        '
        Me.ClientSize = New System.Drawing.Size(624, 604)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "frmBanjoWrite"
        Me.Text = "BanjoTags"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents tmrFindReader As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslFW As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblUpgradeTagID As System.Windows.Forms.Label
    Friend WithEvents btnUpgradeWriteTag As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudTXPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpActuator128Print As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents grpUpgrade As System.Windows.Forms.GroupBox
    Friend WithEvents btnScanForTag As System.Windows.Forms.Button
    Friend WithEvents lblPrintTagId As System.Windows.Forms.Label
    Friend WithEvents btnPrintStart As System.Windows.Forms.Button
    Friend WithEvents txtWritePartNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTagUniqueID As System.Windows.Forms.Label
    Friend WithEvents txtPrintQty As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlPrintStatus As System.Windows.Forms.Panel
    Friend WithEvents pnlPrintStatusNotification As System.Windows.Forms.Panel
    Friend WithEvents btnPrintStatusOK As System.Windows.Forms.Button
    Friend WithEvents btnPrintStatusCancel As System.Windows.Forms.Button
    Friend WithEvents btnPrintStatusResume As System.Windows.Forms.Button
    Friend WithEvents lblPrintStatus As System.Windows.Forms.Label
    Friend WithEvents btnPrintCancel As System.Windows.Forms.Button
    Friend WithEvents btnPrintPause As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblPrintingLabels As System.Windows.Forms.Label
    Friend WithEvents tsslPrinterStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents btnInsertInitRecord As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnReconnect As System.Windows.Forms.Button
    Friend WithEvents tmrAutoRead As System.Windows.Forms.Timer
    Friend WithEvents cmbFTDI As System.Windows.Forms.ComboBox
    Friend WithEvents m5eantennaPort1 As System.Windows.Forms.TextBox
    Friend WithEvents rtxtFTDIInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
End Class
