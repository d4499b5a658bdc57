Partial Class frmBanjoWrite
    Inherits System.Windows.Forms.Form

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
End Class
