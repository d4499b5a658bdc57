Partial Class frmInitialize
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbAutoIncrement As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblTags As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSlots As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblEPCCRCErrors As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblResponseCRCErrors As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblCollisions As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblRounds As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnInventory As System.Windows.Forms.Button
    Friend WithEvents lstTagList As System.Windows.Forms.ListBox
    Friend WithEvents StatusTimer As System.Windows.Forms.Timer
    Friend WithEvents BackColorTimer As System.Windows.Forms.Timer
    Friend WithEvents cboPort As System.Windows.Forms.ComboBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents txtTagID As System.Windows.Forms.MaskedTextBox
    Friend WithEvents btnWriteID As System.Windows.Forms.Button
    Friend WithEvents lblReaderStatus As System.Windows.Forms.Label
    Friend WithEvents btnRescan As System.Windows.Forms.Button
    Friend WithEvents btnReload As System.Windows.Forms.Button
    Friend WithEvents btnInventoryWTID As System.Windows.Forms.Button
    Friend WithEvents cb128bit As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnKillSelectedTag As Button
    Friend WithEvents txtPC As MaskedTextBox
End Class
