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
    Friend WithEvents pnlWaitWindow As System.Windows.Forms.Panel
    Friend WithEvents pnlSettingsCover As System.Windows.Forms.Panel
    Friend WithEvents tmrSaveConfigWarning As System.Windows.Forms.Timer
    Friend WithEvents pnlSaveConfigWarning As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents tmrMenuTimeOut As System.Windows.Forms.Timer
    Friend WithEvents tmrWaitDotState As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents HomeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInitSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvancedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BanjoMonitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RFIDPowerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AntennaPortsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TMReadAttemptsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BulkCodeGeneratorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetScanParamToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlWelcome As System.Windows.Forms.Panel
    Friend WithEvents txtModelNum As System.Windows.Forms.TextBox
    Friend WithEvents picScanMode As System.Windows.Forms.PictureBox
    Friend WithEvents pnlScanMode As System.Windows.Forms.Panel
    Friend WithEvents LblDeviceMode As System.Windows.Forms.Label
    Friend WithEvents LblCheckScanner As System.Windows.Forms.Label
    Friend WithEvents pnlReconnect As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlBluetooth As System.Windows.Forms.Panel
    Friend WithEvents chkUSBKeyboard As System.Windows.Forms.CheckBox
    Friend WithEvents picIconDevice As System.Windows.Forms.PictureBox
    Friend WithEvents LblConnectionMode As System.Windows.Forms.Label
    Friend WithEvents chkDebug As System.Windows.Forms.CheckBox
    Friend WithEvents lblRecordsAvailible As System.Windows.Forms.Label
    Friend WithEvents btnReconnect As System.Windows.Forms.Button
    Friend WithEvents txtDeviceID As System.Windows.Forms.TextBox
    Friend WithEvents LblDeviceID As System.Windows.Forms.Label
    Friend WithEvents txtRefer As System.Windows.Forms.TextBox
    Friend WithEvents txtRowType As System.Windows.Forms.TextBox
    Friend WithEvents lblRowType As System.Windows.Forms.Label
    Friend WithEvents txtRouteDestinations As System.Windows.Forms.TextBox
    Friend WithEvents lblRouteDestinations As System.Windows.Forms.Label
    Friend WithEvents txtRouteNum As System.Windows.Forms.TextBox
    Friend WithEvents lblRouteNum As System.Windows.Forms.Label
    Friend WithEvents txtLoadsNum As System.Windows.Forms.TextBox
    Friend WithEvents lblLoadNums As System.Windows.Forms.Label
    Friend WithEvents pnlCapturePower As System.Windows.Forms.Panel
    Friend WithEvents txtCaptureRFIDPower As System.Windows.Forms.TextBox
    Friend WithEvents lblCapturePower As System.Windows.Forms.Label
    Friend WithEvents picIconRfidAntenna As System.Windows.Forms.PictureBox
    Friend WithEvents LblRefid As System.Windows.Forms.Label
    Friend WithEvents pnlScannerScan As System.Windows.Forms.Panel
    Friend WithEvents optKeyboard As System.Windows.Forms.RadioButton
    Friend WithEvents optHardwareScanner As System.Windows.Forms.RadioButton
    Friend WithEvents pnlReadAttempts As System.Windows.Forms.Panel
    Friend WithEvents nudReadAttempts As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblReadAttempts As System.Windows.Forms.Label
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents btnConfigSelect As System.Windows.Forms.Button
    Friend WithEvents cmbDefaultContent As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkDisableMenu As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox4Input As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCount As System.Windows.Forms.Panel
    Friend WithEvents cmbCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents LblCount As System.Windows.Forms.Label
    Friend WithEvents ChkHideCount As System.Windows.Forms.CheckBox
    Friend WithEvents pnlAntennaPorts As System.Windows.Forms.Panel
    Friend WithEvents rdoThreePorts As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOnePort As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTwoPorts As System.Windows.Forms.RadioButton
    Friend WithEvents ChkScanAllRFIDTag As System.Windows.Forms.CheckBox
    Friend WithEvents txtScanTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScanTime As System.Windows.Forms.Label
    Friend WithEvents panRfid As System.Windows.Forms.Panel
    Friend WithEvents chkEnableRfid As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSaveSettings As System.Windows.Forms.Panel
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents pnlScanner As System.Windows.Forms.Panel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents chkAutoRange As System.Windows.Forms.CheckBox
    Friend WithEvents chkDiff As System.Windows.Forms.CheckBox
    Friend WithEvents txtDiff As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkWordEndChar As System.Windows.Forms.CheckBox
    Friend WithEvents chkEndChar As System.Windows.Forms.CheckBox
    Friend WithEvents txtWordEndChar As System.Windows.Forms.TextBox
    Friend WithEvents txtEndChar As System.Windows.Forms.TextBox
    Friend WithEvents chkWordStartChar As System.Windows.Forms.CheckBox
    Friend WithEvents chkStartChar As System.Windows.Forms.CheckBox
    Friend WithEvents txtWordStartChar As System.Windows.Forms.TextBox
    Friend WithEvents txtStartChar As System.Windows.Forms.TextBox
    Friend WithEvents chkWordTotalLength As System.Windows.Forms.CheckBox
    Friend WithEvents chkTotalLength As System.Windows.Forms.CheckBox
    Friend WithEvents txtWordTotalLength As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalLength As System.Windows.Forms.TextBox
    Friend WithEvents chkWordCustomLength As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomLength As System.Windows.Forms.CheckBox
    Friend WithEvents txtWordCustomLength As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomLengths As System.Windows.Forms.TextBox
    Friend WithEvents lblBarcodeLengths As System.Windows.Forms.Label
    Friend WithEvents pnlExtras As System.Windows.Forms.Panel
    Friend WithEvents pnlYellow As System.Windows.Forms.Panel
    Friend WithEvents pnlYellowInner As System.Windows.Forms.Panel
    Friend WithEvents chkYellowName As System.Windows.Forms.CheckBox
    Friend WithEvents rdoYellowSwitchDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoYellowScan1Length As System.Windows.Forms.RadioButton
    Friend WithEvents rdoYellowScanAllLengths As System.Windows.Forms.RadioButton
    Friend WithEvents pnlGreen As System.Windows.Forms.Panel
    Friend WithEvents pnlGreenInner As System.Windows.Forms.Panel
    Friend WithEvents chkGreenName As System.Windows.Forms.CheckBox
    Friend WithEvents rdoGreenSwitchDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGreenScan1Length As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGreenScanAllLengths As System.Windows.Forms.RadioButton
    Friend WithEvents pnlScanStyleMain As System.Windows.Forms.Panel
    Friend WithEvents pnlLabelStyleMainInner As System.Windows.Forms.Panel
    Friend WithEvents rdoLabelStyleRL6 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLabelStyleLXE As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLabelStyleAval As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLabelStyleBT2 As System.Windows.Forms.RadioButton
    Friend WithEvents lblScanStyleMain As System.Windows.Forms.Label
    Friend WithEvents panBeepLevel As System.Windows.Forms.Panel
    Friend WithEvents txtBeepLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblBeepLevel As System.Windows.Forms.Label
    Friend WithEvents PicIconScanner As System.Windows.Forms.PictureBox
    Friend WithEvents LblScanner As System.Windows.Forms.Label
    Friend WithEvents pnlTestContent As System.Windows.Forms.Panel
    Friend WithEvents pnlTestHand As System.Windows.Forms.Panel
    Friend WithEvents txtHandID As System.Windows.Forms.TextBox
    Friend WithEvents cmbPackMethod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortMethod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTrayOrPack As System.Windows.Forms.ComboBox
    Friend WithEvents txtRowNum As System.Windows.Forms.TextBox
    Friend WithEvents LblTestHand As System.Windows.Forms.Label
    Friend WithEvents LblTestRowNum As System.Windows.Forms.Label
    Friend WithEvents cmbScanner As System.Windows.Forms.ComboBox
    Friend WithEvents txtRacks As System.Windows.Forms.TextBox
    Friend WithEvents LblMailType As System.Windows.Forms.Label
    Friend WithEvents LblTestScanner As System.Windows.Forms.Label
    Friend WithEvents lblNumRacks As System.Windows.Forms.Label
    Friend WithEvents txtLogon As System.Windows.Forms.TextBox
    Friend WithEvents LblTestSortMethod As System.Windows.Forms.Label
    Friend WithEvents LblTestLogon As System.Windows.Forms.Label
    Friend WithEvents LblSortationMethod As System.Windows.Forms.Label
    Friend WithEvents LblTestPack As System.Windows.Forms.Label
    Friend WithEvents cmbMenuContext As System.Windows.Forms.ComboBox
    Friend WithEvents lblMenuContext As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents LblScannerMake As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents pnlDevice As System.Windows.Forms.Panel
    Friend WithEvents pnlSuperBag As System.Windows.Forms.Panel
    Friend WithEvents chkSuperBagMode As System.Windows.Forms.CheckBox
    Friend WithEvents lblSuperBagID As System.Windows.Forms.Label
    Friend WithEvents txtSuperBagID As System.Windows.Forms.TextBox
    Friend WithEvents PicScanductor As System.Windows.Forms.PictureBox
    Friend WithEvents LblScanduct As System.Windows.Forms.Label
    Friend WithEvents picSplashScreen As System.Windows.Forms.PictureBox
    Friend WithEvents lblSaveConfigWarning As System.Windows.Forms.Label
    Friend WithEvents cmdResetControl As System.Windows.Forms.Button
    Friend WithEvents chkAutoRead As System.Windows.Forms.CheckBox
    Friend WithEvents chkManualData As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInitialize))
        Me.pnlWaitWindow = New System.Windows.Forms.Panel()
        Me.pnlSettingsCover = New System.Windows.Forms.Panel()
        Me.tmrSaveConfigWarning = New System.Windows.Forms.Timer(Me._components)
        Me.pnlSaveConfigWarning = New System.Windows.Forms.Panel()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.lblSettings = New System.Windows.Forms.Label()
        Me.tmrMenuTimeOut = New System.Windows.Forms.Timer(Me._components)
        Me.tmrWaitDotState = New System.Windows.Forms.Timer(Me._components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInitSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvancedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BanjoMonitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RFIDPowerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AntennaPortsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TMReadAttemptsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BulkCodeGeneratorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetScanParamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlWelcome = New System.Windows.Forms.Panel()
        Me.txtModelNum = New System.Windows.Forms.TextBox()
        Me.picScanMode = New System.Windows.Forms.PictureBox()
        Me.pnlScanMode = New System.Windows.Forms.Panel()
        Me.LblDeviceMode = New System.Windows.Forms.Label()
        Me.LblCheckScanner = New System.Windows.Forms.Label()
        Me.pnlReconnect = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlBluetooth = New System.Windows.Forms.Panel()
        Me.chkUSBKeyboard = New System.Windows.Forms.CheckBox()
        Me.picIconDevice = New System.Windows.Forms.PictureBox()
        Me.LblConnectionMode = New System.Windows.Forms.Label()
        Me.chkDebug = New System.Windows.Forms.CheckBox()
        Me.lblRecordsAvailible = New System.Windows.Forms.Label()
        Me.btnReconnect = New System.Windows.Forms.Button()
        Me.txtDeviceID = New System.Windows.Forms.TextBox()
        Me.LblDeviceID = New System.Windows.Forms.Label()
        Me.txtRefer = New System.Windows.Forms.TextBox()
        Me.txtRowType = New System.Windows.Forms.TextBox()
        Me.lblRowType = New System.Windows.Forms.Label()
        Me.txtRouteDestinations = New System.Windows.Forms.TextBox()
        Me.lblRouteDestinations = New System.Windows.Forms.Label()
        Me.txtRouteNum = New System.Windows.Forms.TextBox()
        Me.lblRouteNum = New System.Windows.Forms.Label()
        Me.txtLoadsNum = New System.Windows.Forms.TextBox()
        Me.lblLoadNums = New System.Windows.Forms.Label()
        Me.pnlCapturePower = New System.Windows.Forms.Panel()
        Me.txtCaptureRFIDPower = New System.Windows.Forms.TextBox()
        Me.lblCapturePower = New System.Windows.Forms.Label()
        Me.picIconRfidAntenna = New System.Windows.Forms.PictureBox()
        Me.LblRefid = New System.Windows.Forms.Label()
        Me.pnlScannerScan = New System.Windows.Forms.Panel()
        Me.optKeyboard = New System.Windows.Forms.RadioButton()
        Me.optHardwareScanner = New System.Windows.Forms.RadioButton()
        Me.pnlReadAttempts = New System.Windows.Forms.Panel()
        Me.nudReadAttempts = New System.Windows.Forms.NumericUpDown()
        Me.lblReadAttempts = New System.Windows.Forms.Label()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.btnConfigSelect = New System.Windows.Forms.Button()
        Me.cmbDefaultContent = New System.Windows.Forms.ComboBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkDisableMenu = New System.Windows.Forms.CheckBox()
        Me.chkBox4Input = New System.Windows.Forms.CheckBox()
        Me.pnlCount = New System.Windows.Forms.Panel()
        Me.cmbCount = New System.Windows.Forms.NumericUpDown()
        Me.LblCount = New System.Windows.Forms.Label()
        Me.ChkHideCount = New System.Windows.Forms.CheckBox()
        Me.pnlAntennaPorts = New System.Windows.Forms.Panel()
        Me.rdoThreePorts = New System.Windows.Forms.RadioButton()
        Me.rdoOnePort = New System.Windows.Forms.RadioButton()
        Me.rdoTwoPorts = New System.Windows.Forms.RadioButton()
        Me.ChkScanAllRFIDTag = New System.Windows.Forms.CheckBox()
        Me.txtScanTime = New System.Windows.Forms.NumericUpDown()
        Me.lblScanTime = New System.Windows.Forms.Label()
        Me.panRfid = New System.Windows.Forms.Panel()
        Me.chkEnableRfid = New System.Windows.Forms.CheckBox()
        Me.pnlSaveSettings = New System.Windows.Forms.Panel()
        Me.btnSaveSettings = New System.Windows.Forms.Button()
        Me.pnlScanner = New System.Windows.Forms.Panel()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.chkAutoRange = New System.Windows.Forms.CheckBox()
        Me.chkDiff = New System.Windows.Forms.CheckBox()
        Me.txtDiff = New System.Windows.Forms.NumericUpDown()
        Me.chkWordEndChar = New System.Windows.Forms.CheckBox()
        Me.chkEndChar = New System.Windows.Forms.CheckBox()
        Me.txtWordEndChar = New System.Windows.Forms.TextBox()
        Me.txtEndChar = New System.Windows.Forms.TextBox()
        Me.chkWordStartChar = New System.Windows.Forms.CheckBox()
        Me.chkStartChar = New System.Windows.Forms.CheckBox()
        Me.txtWordStartChar = New System.Windows.Forms.TextBox()
        Me.txtStartChar = New System.Windows.Forms.TextBox()
        Me.chkWordTotalLength = New System.Windows.Forms.CheckBox()
        Me.chkTotalLength = New System.Windows.Forms.CheckBox()
        Me.txtWordTotalLength = New System.Windows.Forms.TextBox()
        Me.txtTotalLength = New System.Windows.Forms.TextBox()
        Me.chkWordCustomLength = New System.Windows.Forms.CheckBox()
        Me.chkCustomLength = New System.Windows.Forms.CheckBox()
        Me.txtWordCustomLength = New System.Windows.Forms.TextBox()
        Me.txtCustomLengths = New System.Windows.Forms.TextBox()
        Me.lblBarcodeLengths = New System.Windows.Forms.Label()
        Me.pnlExtras = New System.Windows.Forms.Panel()
        Me.pnlYellow = New System.Windows.Forms.Panel()
        Me.pnlYellowInner = New System.Windows.Forms.Panel()
        Me.chkYellowName = New System.Windows.Forms.CheckBox()
        Me.rdoYellowSwitchDisable = New System.Windows.Forms.RadioButton()
        Me.rdoYellowScan1Length = New System.Windows.Forms.RadioButton()
        Me.rdoYellowScanAllLengths = New System.Windows.Forms.RadioButton()
        Me.pnlGreen = New System.Windows.Forms.Panel()
        Me.pnlGreenInner = New System.Windows.Forms.Panel()
        Me.chkGreenName = New System.Windows.Forms.CheckBox()
        Me.rdoGreenSwitchDisable = New System.Windows.Forms.RadioButton()
        Me.rdoGreenScan1Length = New System.Windows.Forms.RadioButton()
        Me.rdoGreenScanAllLengths = New System.Windows.Forms.RadioButton()
        Me.pnlScanStyleMain = New System.Windows.Forms.Panel()
        Me.pnlLabelStyleMainInner = New System.Windows.Forms.Panel()
        Me.rdoLabelStyleRL6 = New System.Windows.Forms.RadioButton()
        Me.rdoLabelStyleLXE = New System.Windows.Forms.RadioButton()
        Me.rdoLabelStyleAval = New System.Windows.Forms.RadioButton()
        Me.rdoLabelStyleBT2 = New System.Windows.Forms.RadioButton()
        Me.lblScanStyleMain = New System.Windows.Forms.Label()
        Me.panBeepLevel = New System.Windows.Forms.Panel()
        Me.txtBeepLevel = New System.Windows.Forms.NumericUpDown()
        Me.lblBeepLevel = New System.Windows.Forms.Label()
        Me.PicIconScanner = New System.Windows.Forms.PictureBox()
        Me.LblScanner = New System.Windows.Forms.Label()
        Me.pnlTestContent = New System.Windows.Forms.Panel()
        Me.pnlTestHand = New System.Windows.Forms.Panel()
        Me.txtHandID = New System.Windows.Forms.TextBox()
        Me.cmbPackMethod = New System.Windows.Forms.ComboBox()
        Me.cmbSortMethod = New System.Windows.Forms.ComboBox()
        Me.cmbTrayOrPack = New System.Windows.Forms.ComboBox()
        Me.txtRowNum = New System.Windows.Forms.TextBox()
        Me.LblTestHand = New System.Windows.Forms.Label()
        Me.LblTestRowNum = New System.Windows.Forms.Label()
        Me.cmbScanner = New System.Windows.Forms.ComboBox()
        Me.txtRacks = New System.Windows.Forms.TextBox()
        Me.LblMailType = New System.Windows.Forms.Label()
        Me.LblTestScanner = New System.Windows.Forms.Label()
        Me.lblNumRacks = New System.Windows.Forms.Label()
        Me.txtLogon = New System.Windows.Forms.TextBox()
        Me.LblTestSortMethod = New System.Windows.Forms.Label()
        Me.LblTestLogon = New System.Windows.Forms.Label()
        Me.LblSortationMethod = New System.Windows.Forms.Label()
        Me.LblTestPack = New System.Windows.Forms.Label()
        Me.cmbMenuContext = New System.Windows.Forms.ComboBox()
        Me.lblMenuContext = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.LblScannerMake = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.pnlDevice = New System.Windows.Forms.Panel()
        Me.pnlSuperBag = New System.Windows.Forms.Panel()
        Me.chkSuperBagMode = New System.Windows.Forms.CheckBox()
        Me.lblSuperBagID = New System.Windows.Forms.Label()
        Me.txtSuperBagID = New System.Windows.Forms.TextBox()
        Me.PicScanductor = New System.Windows.Forms.PictureBox()
        Me.LblScanduct = New System.Windows.Forms.Label()
        Me.picSplashScreen = New System.Windows.Forms.PictureBox()
        Me.lblSaveConfigWarning = New System.Windows.Forms.Label()
        Me.pnlWaitWindow.SuspendLayout()
        Me.pnlSettingsCover.SuspendLayout()
        Me.pnlSaveConfigWarning.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.pnlWelcome.SuspendLayout()
        CType(Me.picScanMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReconnect.SuspendLayout()
        Me.pnlBluetooth.SuspendLayout()
        CType(Me.picIconDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCapturePower.SuspendLayout()
        CType(Me.picIconRfidAntenna, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlScannerScan.SuspendLayout()
        Me.pnlReadAttempts.SuspendLayout()
        CType(Me.nudReadAttempts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMenu.SuspendLayout()
        Me.pnlCount.SuspendLayout()
        CType(Me.cmbCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAntennaPorts.SuspendLayout()
        CType(Me.txtScanTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panRfid.SuspendLayout()
        Me.pnlSaveSettings.SuspendLayout()
        Me.pnlScanner.SuspendLayout()
        CType(Me.txtDiff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExtras.SuspendLayout()
        Me.pnlYellow.SuspendLayout()
        Me.pnlYellowInner.SuspendLayout()
        Me.pnlGreen.SuspendLayout()
        Me.pnlGreenInner.SuspendLayout()
        Me.pnlScanStyleMain.SuspendLayout()
        Me.pnlLabelStyleMainInner.SuspendLayout()
        Me.panBeepLevel.SuspendLayout()
        CType(Me.txtBeepLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicIconScanner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTestContent.SuspendLayout()
        Me.pnlTestHand.SuspendLayout()
        Me.pnlDevice.SuspendLayout()
        Me.pnlSuperBag.SuspendLayout()
        CType(Me.PicScanductor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplashScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSaveConfigWarning.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWaitWindow
        '
        Me.pnlWaitWindow.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlWaitWindow.Controls.Add(Me.pnlSettingsCover)
        Me.pnlWaitWindow.Location = New System.Drawing.Point(1801, 40)
        Me.pnlWaitWindow.Name = "pnlWaitWindow"
        Me.pnlWaitWindow.Size = New System.Drawing.Size(400, 200)
        Me.pnlWaitWindow.TabIndex = 17
        Me.pnlWaitWindow.Visible = False
        '
        'pnlSettingsCover
        '
        Me.pnlSettingsCover.Controls.Add(Me.pnlSaveConfigWarning)
        Me.pnlSettingsCover.Controls.Add(Me.lblSettings)
        Me.pnlSettingsCover.Location = New System.Drawing.Point(0, 0)
        Me.pnlSettingsCover.Name = "pnlSettingsCover"
        Me.pnlSettingsCover.Size = New System.Drawing.Size(400, 200)
        Me.pnlSettingsCover.TabIndex = 4
        Me.pnlSettingsCover.Visible = False
        '
        'tmrSaveConfigWarning
        '
        '
        'pnlSaveConfigWarning
        '
        Me.pnlSaveConfigWarning.Controls.Add(Me.lblSaveConfigWarning)
        Me.pnlSaveConfigWarning.Controls.Add(Me.lblWarning)
        Me.pnlSaveConfigWarning.Location = New System.Drawing.Point(38, 89)
        Me.pnlSaveConfigWarning.Name = "pnlSaveConfigWarning"
        Me.pnlSaveConfigWarning.Size = New System.Drawing.Size(266, 100)
        Me.pnlSaveConfigWarning.TabIndex = 2
        Me.pnlSaveConfigWarning.Visible = False
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(59, 10)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(144, 29)
        Me.lblWarning.TabIndex = 0
        Me.lblWarning.Text = "WARNING!"
        '
        'lblSettings
        '
        Me.lblSettings.Location = New System.Drawing.Point(119, 53)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(144, 29)
        Me.lblSettings.TabIndex = 1
        Me.lblSettings.Text = "Settings"
        '
        'tmrMenuTimeOut
        '
        '
        'tmrWaitDotState
        '
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.SteelBlue
        Me.MenuStrip1.GripMargin = New System.Windows.Forms.Padding(5)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HomeToolStripMenuItem, Me.mnuInitSettings, Me.AdvancedToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1920, 40)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HomeToolStripMenuItem
        '
        Me.HomeToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.HomeToolStripMenuItem.Name = "HomeToolStripMenuItem"
        Me.HomeToolStripMenuItem.Padding = New System.Windows.Forms.Padding(20, 1, 20, 1)
        Me.HomeToolStripMenuItem.Size = New System.Drawing.Size(70, 30)
        Me.HomeToolStripMenuItem.Text = "Back"
        '
        'mnuInitSettings
        '
        Me.mnuInitSettings.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.mnuInitSettings.Name = "mnuInitSettings"
        Me.mnuInitSettings.Padding = New System.Windows.Forms.Padding(20, 1, 20, 1)
        Me.mnuInitSettings.Size = New System.Drawing.Size(94, 30)
        Me.mnuInitSettings.Text = "Settings"
        Me.mnuInitSettings.Visible = False
        '
        'AdvancedToolStripMenuItem
        '
        Me.AdvancedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BanjoMonitorToolStripMenuItem, Me.RFIDPowerToolStripMenuItem, Me.AntennaPortsToolStripMenuItem, Me.TMReadAttemptsToolStripMenuItem, Me.BulkCodeGeneratorToolStripMenuItem, Me.ResetScanParamToolStripMenuItem})
        Me.AdvancedToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.AdvancedToolStripMenuItem.Name = "AdvancedToolStripMenuItem"
        Me.AdvancedToolStripMenuItem.Padding = New System.Windows.Forms.Padding(20, 1, 20, 1)
        Me.AdvancedToolStripMenuItem.Size = New System.Drawing.Size(124, 30)
        Me.AdvancedToolStripMenuItem.Text = "Advanced"
        Me.AdvancedToolStripMenuItem.Visible = False
        '
        'BanjoMonitorToolStripMenuItem
        '
        Me.BanjoMonitorToolStripMenuItem.Name = "BanjoMonitorToolStripMenuItem"
        Me.BanjoMonitorToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.BanjoMonitorToolStripMenuItem.Text = "Banjo Monitor"
        '
        'RFIDPowerToolStripMenuItem
        '
        Me.RFIDPowerToolStripMenuItem.Name = "RFIDPowerToolStripMenuItem"
        Me.RFIDPowerToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.RFIDPowerToolStripMenuItem.Text = "RFID Power"
        '
        'AntennaPortsToolStripMenuItem
        '
        Me.AntennaPortsToolStripMenuItem.Name = "AntennaPortsToolStripMenuItem"
        Me.AntennaPortsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.AntennaPortsToolStripMenuItem.Text = "Antenna Ports"
        '
        'TMReadAttemptsToolStripMenuItem
        '
        Me.TMReadAttemptsToolStripMenuItem.Name = "TMReadAttemptsToolStripMenuItem"
        Me.TMReadAttemptsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.TMReadAttemptsToolStripMenuItem.Text = "TM Read Attempts"
        '
        'BulkCodeGeneratorToolStripMenuItem
        '
        Me.BulkCodeGeneratorToolStripMenuItem.Name = "BulkCodeGeneratorToolStripMenuItem"
        Me.BulkCodeGeneratorToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.BulkCodeGeneratorToolStripMenuItem.Text = "Bulk Code Generator"
        '
        'ResetScanParamToolStripMenuItem
        '
        Me.ResetScanParamToolStripMenuItem.Name = "ResetScanParamToolStripMenuItem"
        Me.ResetScanParamToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ResetScanParamToolStripMenuItem.Text = "Reset Scan Parameters"
        '
        'pnlWelcome
        '
        Me.pnlWelcome.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlWelcome.Controls.Add(Me.txtModelNum)
        Me.pnlWelcome.Controls.Add(Me.picScanMode)
        Me.pnlWelcome.Controls.Add(Me.pnlScanMode)
        Me.pnlWelcome.Controls.Add(Me.pnlReconnect)
        Me.pnlWelcome.Controls.Add(Me.pnlBluetooth)
        Me.pnlWelcome.Controls.Add(Me.chkDebug)
        Me.pnlWelcome.Controls.Add(Me.lblRecordsAvailible)
        Me.pnlWelcome.Controls.Add(Me.btnReconnect)
        Me.pnlWelcome.Controls.Add(Me.txtDeviceID)
        Me.pnlWelcome.Controls.Add(Me.LblDeviceID)
        Me.pnlWelcome.Controls.Add(Me.txtRefer)
        Me.pnlWelcome.Controls.Add(Me.txtRowType)
        Me.pnlWelcome.Controls.Add(Me.lblRowType)
        Me.pnlWelcome.Controls.Add(Me.txtRouteDestinations)
        Me.pnlWelcome.Controls.Add(Me.lblRouteDestinations)
        Me.pnlWelcome.Controls.Add(Me.txtRouteNum)
        Me.pnlWelcome.Controls.Add(Me.lblRouteNum)
        Me.pnlWelcome.Controls.Add(Me.txtLoadsNum)
        Me.pnlWelcome.Controls.Add(Me.lblLoadNums)
        Me.pnlWelcome.Controls.Add(Me.pnlCapturePower)
        Me.pnlWelcome.Controls.Add(Me.LblRefid)
        Me.pnlWelcome.Controls.Add(Me.pnlScannerScan)
        Me.pnlWelcome.Controls.Add(Me.pnlReadAttempts)
        Me.pnlWelcome.Controls.Add(Me.pnlMenu)
        Me.pnlWelcome.Controls.Add(Me.pnlCount)
        Me.pnlWelcome.Controls.Add(Me.pnlAntennaPorts)
        Me.pnlWelcome.Controls.Add(Me.panRfid)
        Me.pnlWelcome.Controls.Add(Me.pnlSaveSettings)
        Me.pnlWelcome.Controls.Add(Me.pnlScanner)
        Me.pnlWelcome.Controls.Add(Me.pnlExtras)
        Me.pnlWelcome.Controls.Add(Me.pnlTestContent)
        Me.pnlWelcome.Controls.Add(Me.pnlDevice)
        Me.pnlWelcome.Controls.Add(Me.MenuStrip1)
        Me.pnlWelcome.Location = New System.Drawing.Point(0, 0)
        Me.pnlWelcome.Name = "pnlWelcome"
        Me.pnlWelcome.Size = New System.Drawing.Size(1920, 1080)
        Me.pnlWelcome.TabIndex = 13
        Me.pnlWelcome.Visible = False
        '
        'txtModelNum
        '
        Me.txtModelNum.BackColor = System.Drawing.Color.SeaShell
        Me.txtModelNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtModelNum.Location = New System.Drawing.Point(942, 1045)
        Me.txtModelNum.Name = "txtModelNum"
        Me.txtModelNum.Size = New System.Drawing.Size(100, 20)
        Me.txtModelNum.TabIndex = 46
        '
        'picScanMode
        '
        Me.picScanMode.BackColor = System.Drawing.Color.PeachPuff
        Me.picScanMode.Image = My.Resources.Resources.no_button_pressed
        Me.picScanMode.Location = New System.Drawing.Point(247, 137)
        Me.picScanMode.Name = "picScanMode"
        Me.picScanMode.Size = New System.Drawing.Size(48, 45)
        Me.picScanMode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picScanMode.TabIndex = 37
        Me.picScanMode.TabStop = False
        '
        'pnlScanMode
        '
        Me.pnlScanMode.BackColor = System.Drawing.Color.PeachPuff
        Me.pnlScanMode.Controls.Add(Me.LblDeviceMode)
        Me.pnlScanMode.Controls.Add(Me.LblCheckScanner)
        Me.pnlScanMode.Location = New System.Drawing.Point(140, 69)
        Me.pnlScanMode.Name = "pnlScanMode"
        Me.pnlScanMode.Size = New System.Drawing.Size(1068, 136)
        Me.pnlScanMode.TabIndex = 38
        '
        'LblDeviceMode
        '
        Me.LblDeviceMode.AutoSize = True
        Me.LblDeviceMode.BackColor = System.Drawing.Color.Transparent
        Me.LblDeviceMode.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold)
        Me.LblDeviceMode.Location = New System.Drawing.Point(50, 18)
        Me.LblDeviceMode.Name = "LblDeviceMode"
        Me.LblDeviceMode.Size = New System.Drawing.Size(1019, 99)
        Me.LblDeviceMode.TabIndex = 2169
        Me.LblDeviceMode.Text = resources.GetString("LblDeviceMode.Text")
        '
        'LblCheckScanner
        '
        Me.LblCheckScanner.Location = New System.Drawing.Point(8, 105)
        Me.LblCheckScanner.Name = "LblCheckScanner"
        Me.LblCheckScanner.Size = New System.Drawing.Size(140, 45)
        Me.LblCheckScanner.TabIndex = 36
        Me.LblCheckScanner.Text = "Is your scanner on?"
        '
        'pnlReconnect
        '
        Me.pnlReconnect.BackColor = System.Drawing.Color.Transparent
        Me.pnlReconnect.Controls.Add(Me.btnOK)
        Me.pnlReconnect.Location = New System.Drawing.Point(1326, 256)
        Me.pnlReconnect.Name = "pnlReconnect"
        Me.pnlReconnect.Size = New System.Drawing.Size(435, 354)
        Me.pnlReconnect.TabIndex = 37
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me.btnOK.Location = New System.Drawing.Point(0, 0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(435, 354)
        Me.btnOK.TabIndex = 35
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'pnlBluetooth
        '
        Me.pnlBluetooth.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlBluetooth.Controls.Add(Me.chkUSBKeyboard)
        Me.pnlBluetooth.Controls.Add(Me.picIconDevice)
        Me.pnlBluetooth.Controls.Add(Me.LblConnectionMode)
        Me.pnlBluetooth.Location = New System.Drawing.Point(191, 253)
        Me.pnlBluetooth.Name = "pnlBluetooth"
        Me.pnlBluetooth.Size = New System.Drawing.Size(617, 318)
        Me.pnlBluetooth.TabIndex = 7
        '
        'chkUSBKeyboard
        '
        Me.chkUSBKeyboard.AutoSize = True
        Me.chkUSBKeyboard.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkUSBKeyboard.Location = New System.Drawing.Point(390, 161)
        Me.chkUSBKeyboard.Name = "chkUSBKeyboard"
        Me.chkUSBKeyboard.Size = New System.Drawing.Size(159, 29)
        Me.chkUSBKeyboard.TabIndex = 13
        Me.chkUSBKeyboard.Text = "USB Keyboard"
        Me.chkUSBKeyboard.UseVisualStyleBackColor = True
        '
        'picIconDevice
        '
        Me.picIconDevice.Image = CType(resources.GetObject("picIconDevice.Image"), System.Drawing.Image)
        Me.picIconDevice.Location = New System.Drawing.Point(39, 124)
        Me.picIconDevice.Name = "picIconDevice"
        Me.picIconDevice.Size = New System.Drawing.Size(121, 71)
        Me.picIconDevice.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picIconDevice.TabIndex = 22
        Me.picIconDevice.TabStop = False
        '
        'LblConnectionMode
        '
        Me.LblConnectionMode.Location = New System.Drawing.Point(173, 143)
        Me.LblConnectionMode.Name = "LblConnectionMode"
        Me.LblConnectionMode.Size = New System.Drawing.Size(199, 45)
        Me.LblConnectionMode.TabIndex = 21
        Me.LblConnectionMode.Text = "Connection Mode"
        '
        'chkDebug
        '
        Me.chkDebug.AutoSize = True
        Me.chkDebug.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkDebug.Location = New System.Drawing.Point(181, 1056)
        Me.chkDebug.Name = "chkDebug"
        Me.chkDebug.Size = New System.Drawing.Size(87, 29)
        Me.chkDebug.TabIndex = 35
        Me.chkDebug.Text = "Debug"
        Me.chkDebug.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkDebug.UseVisualStyleBackColor = True
        Me.chkDebug.Visible = False
        '
        'lblRecordsAvailible
        '
        Me.lblRecordsAvailible.Location = New System.Drawing.Point(1053, 1046)
        Me.lblRecordsAvailible.Name = "lblRecordsAvailible"
        Me.lblRecordsAvailible.Size = New System.Drawing.Size(199, 21)
        Me.lblRecordsAvailible.TabIndex = 34
        Me.lblRecordsAvailible.Text = "Records Availible:"
        Me.lblRecordsAvailible.Visible = False
        '
        'btnReconnect
        '
        Me.btnReconnect.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnReconnect.Font = New System.Drawing.Font("Segoe UI", 18.0!)
        Me.btnReconnect.Location = New System.Drawing.Point(1359, 47)
        Me.btnReconnect.Name = "btnReconnect"
        Me.btnReconnect.Size = New System.Drawing.Size(402, 69)
        Me.btnReconnect.TabIndex = 32
        Me.btnReconnect.Text = "ReConnect"
        Me.btnReconnect.UseVisualStyleBackColor = False
        Me.btnReconnect.Visible = False
        '
        'txtDeviceID
        '
        Me.txtDeviceID.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtDeviceID.Location = New System.Drawing.Point(555, 1052)
        Me.txtDeviceID.MaxLength = 24
        Me.txtDeviceID.Name = "txtDeviceID"
        Me.txtDeviceID.ReadOnly = True
        Me.txtDeviceID.Size = New System.Drawing.Size(134, 26)
        Me.txtDeviceID.TabIndex = 31
        Me.txtDeviceID.Visible = False
        '
        'LblDeviceID
        '
        Me.LblDeviceID.Location = New System.Drawing.Point(531, 1023)
        Me.LblDeviceID.Name = "LblDeviceID"
        Me.LblDeviceID.Size = New System.Drawing.Size(199, 29)
        Me.LblDeviceID.TabIndex = 30
        Me.LblDeviceID.Text = "Device ID:"
        Me.LblDeviceID.Visible = False
        '
        'txtRefer
        '
        Me.txtRefer.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRefer.Location = New System.Drawing.Point(1156, 51)
        Me.txtRefer.Name = "txtRefer"
        Me.txtRefer.ReadOnly = True
        Me.txtRefer.Size = New System.Drawing.Size(60, 26)
        Me.txtRefer.TabIndex = 29
        Me.txtRefer.Visible = False
        '
        'txtRowType
        '
        Me.txtRowType.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRowType.Location = New System.Drawing.Point(1042, 1196)
        Me.txtRowType.Name = "txtRowType"
        Me.txtRowType.ReadOnly = True
        Me.txtRowType.Size = New System.Drawing.Size(75, 26)
        Me.txtRowType.TabIndex = 28
        Me.txtRowType.Visible = False
        '
        'lblRowType
        '
        Me.lblRowType.Location = New System.Drawing.Point(939, 1196)
        Me.lblRowType.Name = "lblRowType"
        Me.lblRowType.Size = New System.Drawing.Size(199, 29)
        Me.lblRowType.TabIndex = 27
        Me.lblRowType.Text = "Row Type:"
        Me.lblRowType.Visible = False
        '
        'txtRouteDestinations
        '
        Me.txtRouteDestinations.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRouteDestinations.Location = New System.Drawing.Point(1042, 1137)
        Me.txtRouteDestinations.Name = "txtRouteDestinations"
        Me.txtRouteDestinations.ReadOnly = True
        Me.txtRouteDestinations.Size = New System.Drawing.Size(75, 26)
        Me.txtRouteDestinations.TabIndex = 26
        Me.txtRouteDestinations.Visible = False
        '
        'lblRouteDestinations
        '
        Me.lblRouteDestinations.Location = New System.Drawing.Point(939, 1137)
        Me.lblRouteDestinations.Name = "lblRouteDestinations"
        Me.lblRouteDestinations.Size = New System.Drawing.Size(199, 29)
        Me.lblRouteDestinations.TabIndex = 25
        Me.lblRouteDestinations.Text = "Route Destinations:"
        Me.lblRouteDestinations.Visible = False
        '
        'txtRouteNum
        '
        Me.txtRouteNum.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRouteNum.Location = New System.Drawing.Point(1042, 1076)
        Me.txtRouteNum.Name = "txtRouteNum"
        Me.txtRouteNum.ReadOnly = True
        Me.txtRouteNum.Size = New System.Drawing.Size(75, 26)
        Me.txtRouteNum.TabIndex = 2170
        Me.txtRouteNum.Visible = False
        '
        'lblRouteNum
        '
        Me.lblRouteNum.Location = New System.Drawing.Point(939, 1076)
        Me.lblRouteNum.Name = "lblRouteNum"
        Me.lblRouteNum.Size = New System.Drawing.Size(199, 29)
        Me.lblRouteNum.TabIndex = 2172
        Me.lblRouteNum.Text = "Route Number:"
        Me.lblRouteNum.Visible = False
        '
        'txtLoadsNum
        '
        Me.txtLoadsNum.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtLoadsNum.Location = New System.Drawing.Point(1042, 1106)
        Me.txtLoadsNum.Name = "txtLoadsNum"
        Me.txtLoadsNum.ReadOnly = True
        Me.txtLoadsNum.Size = New System.Drawing.Size(75, 26)
        Me.txtLoadsNum.TabIndex = 2171
        Me.txtLoadsNum.Visible = False
        '
        'lblLoadNums
        '
        Me.lblLoadNums.Location = New System.Drawing.Point(939, 1106)
        Me.lblLoadNums.Name = "lblLoadNums"
        Me.lblLoadNums.Size = New System.Drawing.Size(199, 29)
        Me.lblLoadNums.TabIndex = 2173
        Me.lblLoadNums.Text = "Loads:"
        Me.lblLoadNums.Visible = False
        '
        'pnlCapturePower
        '
        Me.pnlCapturePower.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCapturePower.Controls.Add(Me.txtCaptureRFIDPower)
        Me.pnlCapturePower.Controls.Add(Me.lblCapturePower)
        Me.pnlCapturePower.Controls.Add(Me.picIconRfidAntenna)
        Me.pnlCapturePower.Location = New System.Drawing.Point(1079, 143)
        Me.pnlCapturePower.Name = "pnlCapturePower"
        Me.pnlCapturePower.Size = New System.Drawing.Size(465, 143)
        Me.pnlCapturePower.TabIndex = 34
        '
        'txtCaptureRFIDPower
        '
        Me.txtCaptureRFIDPower.Location = New System.Drawing.Point(260, 13)
        Me.txtCaptureRFIDPower.Name = "txtCaptureRFIDPower"
        Me.txtCaptureRFIDPower.Size = New System.Drawing.Size(100, 26)
        Me.txtCaptureRFIDPower.TabIndex = 30
        '
        'lblCapturePower
        '
        Me.lblCapturePower.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblCapturePower.Location = New System.Drawing.Point(10, 4)
        Me.lblCapturePower.Name = "lblCapturePower"
        Me.lblCapturePower.Size = New System.Drawing.Size(347, 97)
        Me.lblCapturePower.TabIndex = 29
        Me.lblCapturePower.Text = "RFID Power Level:"
        '
        'picIconRfidAntenna
        '
        Me.picIconRfidAntenna.Image = CType(resources.GetObject("picIconRfidAntenna.Image"), System.Drawing.Image)
        Me.picIconRfidAntenna.Location = New System.Drawing.Point(88, 69)
        Me.picIconRfidAntenna.Name = "picIconRfidAntenna"
        Me.picIconRfidAntenna.Size = New System.Drawing.Size(108, 57)
        Me.picIconRfidAntenna.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picIconRfidAntenna.TabIndex = 4
        Me.picIconRfidAntenna.TabStop = False
        '
        'LblRefid
        '
        Me.LblRefid.Location = New System.Drawing.Point(1216, 48)
        Me.LblRefid.Name = "LblRefid"
        Me.LblRefid.Size = New System.Drawing.Size(137, 33)
        Me.LblRefid.TabIndex = 2
        Me.LblRefid.Text = "BarcodeID"
        Me.LblRefid.Visible = False
        '
        'pnlScannerScan
        '
        Me.pnlScannerScan.Controls.Add(Me.optKeyboard)
        Me.pnlScannerScan.Controls.Add(Me.optHardwareScanner)
        Me.pnlScannerScan.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.pnlScannerScan.Location = New System.Drawing.Point(384, 963)
        Me.pnlScannerScan.Name = "pnlScannerScan"
        Me.pnlScannerScan.Size = New System.Drawing.Size(382, 27)
        Me.pnlScannerScan.TabIndex = 33
        Me.pnlScannerScan.Visible = False
        '
        'optKeyboard
        '
        Me.optKeyboard.AutoSize = True
        Me.optKeyboard.Location = New System.Drawing.Point(3, 3)
        Me.optKeyboard.Name = "optKeyboard"
        Me.optKeyboard.Size = New System.Drawing.Size(102, 24)
        Me.optKeyboard.TabIndex = 3
        Me.optKeyboard.TabStop = True
        Me.optKeyboard.Text = "Keyboard"
        Me.optKeyboard.UseVisualStyleBackColor = True
        Me.optKeyboard.Visible = False
        '
        'optHardwareScanner
        '
        Me.optHardwareScanner.AutoSize = True
        Me.optHardwareScanner.Location = New System.Drawing.Point(111, 3)
        Me.optHardwareScanner.Name = "optHardwareScanner"
        Me.optHardwareScanner.Size = New System.Drawing.Size(197, 24)
        Me.optHardwareScanner.TabIndex = 4
        Me.optHardwareScanner.TabStop = True
        Me.optHardwareScanner.Text = "CALNEVEX Hardware Scanner"
        Me.optHardwareScanner.UseVisualStyleBackColor = True
        '
        'pnlReadAttempts
        '
        Me.pnlReadAttempts.Controls.Add(Me.nudReadAttempts)
        Me.pnlReadAttempts.Controls.Add(Me.lblReadAttempts)
        Me.pnlReadAttempts.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.pnlReadAttempts.Location = New System.Drawing.Point(710, 1023)
        Me.pnlReadAttempts.Name = "pnlReadAttempts"
        Me.pnlReadAttempts.Size = New System.Drawing.Size(185, 63)
        Me.pnlReadAttempts.TabIndex = 2067
        Me.pnlReadAttempts.Visible = False
        '
        'nudReadAttempts
        '
        Me.nudReadAttempts.Location = New System.Drawing.Point(132, 28)
        Me.nudReadAttempts.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudReadAttempts.Name = "nudReadAttempts"
        Me.nudReadAttempts.Size = New System.Drawing.Size(44, 26)
        Me.nudReadAttempts.TabIndex = 2068
        Me.nudReadAttempts.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblReadAttempts
        '
        Me.lblReadAttempts.Location = New System.Drawing.Point(3, 1)
        Me.lblReadAttempts.Name = "lblReadAttempts"
        Me.lblReadAttempts.Size = New System.Drawing.Size(175, 58)
        Me.lblReadAttempts.TabIndex = 2067
        Me.lblReadAttempts.Text = "RFID Read Attempts:"
        '
        'pnlMenu
        '
        Me.pnlMenu.Controls.Add(Me.btnConfigSelect)
        Me.pnlMenu.Controls.Add(Me.cmbDefaultContent)
        Me.pnlMenu.Location = New System.Drawing.Point(244, 89)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(627, 110)
        Me.pnlMenu.TabIndex = 27
        '
        'btnConfigSelect
        '
        Me.btnConfigSelect.BackColor = System.Drawing.Color.Silver
        Me.btnConfigSelect.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.btnConfigSelect.Location = New System.Drawing.Point(493, 21)
        Me.btnConfigSelect.Name = "btnConfigSelect"
        Me.btnConfigSelect.Size = New System.Drawing.Size(134, 63)
        Me.btnConfigSelect.TabIndex = 29
        Me.btnConfigSelect.Text = "Select"
        Me.btnConfigSelect.UseVisualStyleBackColor = False
        '
        'cmbDefaultContent
        '
        Me.cmbDefaultContent.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbDefaultContent.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbDefaultContent.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.cmbDefaultContent.FormattingEnabled = True
        Me.cmbDefaultContent.Location = New System.Drawing.Point(33, 21)
        Me.cmbDefaultContent.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbDefaultContent.Name = "cmbDefaultContent"
        Me.cmbDefaultContent.Size = New System.Drawing.Size(402, 37)
        Me.cmbDefaultContent.TabIndex = 0
        Me.cmbDefaultContent.Text = "Default"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnClose.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Location = New System.Drawing.Point(1228, 1153)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(217, 70)
        Me.btnClose.TabIndex = 32
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Visible = False
        '
        'chkDisableMenu
        '
        Me.chkDisableMenu.AutoSize = True
        Me.chkDisableMenu.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkDisableMenu.Location = New System.Drawing.Point(277, 1056)
        Me.chkDisableMenu.Name = "chkDisableMenu"
        Me.chkDisableMenu.Size = New System.Drawing.Size(106, 29)
        Me.chkDisableMenu.TabIndex = 38
        Me.chkDisableMenu.Text = "No Exit"
        Me.chkDisableMenu.UseVisualStyleBackColor = True
        Me.chkDisableMenu.Visible = False
        '
        'chkBox4Input
        '
        Me.chkBox4Input.AutoSize = True
        Me.chkBox4Input.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkBox4Input.Location = New System.Drawing.Point(24, 1055)
        Me.chkBox4Input.Name = "chkBox4Input"
        Me.chkBox4Input.Size = New System.Drawing.Size(131, 29)
        Me.chkBox4Input.TabIndex = 2061
        Me.chkBox4Input.Text = "use 4 boxes"
        Me.chkBox4Input.UseVisualStyleBackColor = True
        Me.chkBox4Input.Visible = False
        '
        'pnlCount
        '
        Me.pnlCount.BackColor = System.Drawing.Color.Transparent
        Me.pnlCount.Controls.Add(Me.cmbCount)
        Me.pnlCount.Controls.Add(Me.LblCount)
        Me.pnlCount.Controls.Add(Me.ChkHideCount)
        Me.pnlCount.Location = New System.Drawing.Point(728, 297)
        Me.pnlCount.Name = "pnlCount"
        Me.pnlCount.Size = New System.Drawing.Size(407, 90)
        Me.pnlCount.TabIndex = 60
        Me.pnlCount.Visible = False
        '
        'cmbCount
        '
        Me.cmbCount.Font = New System.Drawing.Font("Segoe UI", 28.0!, System.Drawing.FontStyle.Bold)
        Me.cmbCount.Location = New System.Drawing.Point(270, 3)
        Me.cmbCount.Name = "cmbCount"
        Me.cmbCount.Size = New System.Drawing.Size(123, 59)
        Me.cmbCount.TabIndex = 1
        Me.cmbCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'LblCount
        '
        Me.LblCount.AutoSize = True
        Me.LblCount.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold)
        Me.LblCount.Location = New System.Drawing.Point(3, 11)
        Me.LblCount.Name = "LblCount"
        Me.LblCount.Size = New System.Drawing.Size(128, 45)
        Me.LblCount.TabIndex = 0
        Me.LblCount.Text = "Count:"
        '
        'ChkHideCount
        '
        Me.ChkHideCount.AutoSize = True
        Me.ChkHideCount.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ChkHideCount.Location = New System.Drawing.Point(6, 72)
        Me.ChkHideCount.Name = "ChkHideCount"
        Me.ChkHideCount.Size = New System.Drawing.Size(119, 25)
        Me.ChkHideCount.TabIndex = 2
        Me.ChkHideCount.Text = "Hide Count"
        Me.ChkHideCount.UseVisualStyleBackColor = True
        '
        'pnlAntennaPorts
        '
        Me.pnlAntennaPorts.Controls.Add(Me.rdoThreePorts)
        Me.pnlAntennaPorts.Controls.Add(Me.rdoOnePort)
        Me.pnlAntennaPorts.Controls.Add(Me.rdoTwoPorts)
        Me.pnlAntennaPorts.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.pnlAntennaPorts.Location = New System.Drawing.Point(836, 1061)
        Me.pnlAntennaPorts.Name = "pnlAntennaPorts"
        Me.pnlAntennaPorts.Size = New System.Drawing.Size(249, 60)
        Me.pnlAntennaPorts.TabIndex = 93
        Me.pnlAntennaPorts.Visible = False
        '
        'rdoThreePorts
        '
        Me.rdoThreePorts.AutoSize = True
        Me.rdoThreePorts.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoThreePorts.Location = New System.Drawing.Point(74, 30)
        Me.rdoThreePorts.Name = "rdoThreePorts"
        Me.rdoThreePorts.Size = New System.Drawing.Size(77, 29)
        Me.rdoThreePorts.TabIndex = 2
        Me.rdoThreePorts.TabStop = True
        Me.rdoThreePorts.Text = "Three"
        Me.rdoThreePorts.UseVisualStyleBackColor = True
        '
        'rdoOnePort
        '
        Me.rdoOnePort.AutoSize = True
        Me.rdoOnePort.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoOnePort.Location = New System.Drawing.Point(74, 3)
        Me.rdoOnePort.Name = "rdoOnePort"
        Me.rdoOnePort.Size = New System.Drawing.Size(60, 29)
        Me.rdoOnePort.TabIndex = 0
        Me.rdoOnePort.TabStop = True
        Me.rdoOnePort.Text = "One"
        Me.rdoOnePort.UseVisualStyleBackColor = True
        '
        'rdoTwoPorts
        '
        Me.rdoTwoPorts.AutoSize = True
        Me.rdoTwoPorts.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoTwoPorts.Location = New System.Drawing.Point(74, 57)
        Me.rdoTwoPorts.Name = "rdoTwoPorts"
        Me.rdoTwoPorts.Size = New System.Drawing.Size(66, 29)
        Me.rdoTwoPorts.TabIndex = 1
        Me.rdoTwoPorts.TabStop = True
        Me.rdoTwoPorts.Text = "Two"
        Me.rdoTwoPorts.UseVisualStyleBackColor = True
        '
        'ChkScanAllRFIDTag
        '
        Me.ChkScanAllRFIDTag.AutoSize = True
        Me.ChkScanAllRFIDTag.Checked = True
        Me.ChkScanAllRFIDTag.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkScanAllRFIDTag.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.ChkScanAllRFIDTag.Location = New System.Drawing.Point(148, 53)
        Me.ChkScanAllRFIDTag.Name = "ChkScanAllRFIDTag"
        Me.ChkScanAllRFIDTag.Size = New System.Drawing.Size(229, 29)
        Me.ChkScanAllRFIDTag.TabIndex = 2092
        Me.ChkScanAllRFIDTag.Text = "Scan All RFID Tags"
        Me.ChkScanAllRFIDTag.UseVisualStyleBackColor = True
        '
        'txtScanTime
        '
        Me.txtScanTime.Font = New System.Drawing.Font("Segoe UI", 13.8!)
        Me.txtScanTime.Location = New System.Drawing.Point(264, 15)
        Me.txtScanTime.Name = "txtScanTime"
        Me.txtScanTime.Size = New System.Drawing.Size(46, 31)
        Me.txtScanTime.TabIndex = 2074
        Me.txtScanTime.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lblScanTime
        '
        Me.lblScanTime.Location = New System.Drawing.Point(146, 14)
        Me.lblScanTime.Name = "lblScanTime"
        Me.lblScanTime.Size = New System.Drawing.Size(163, 33)
        Me.lblScanTime.TabIndex = 2073
        Me.lblScanTime.Text = "Scan Time:"
        '
        'panRfid
        '
        Me.panRfid.BackColor = System.Drawing.Color.White
        Me.panRfid.Controls.Add(Me.lblScanTime)
        Me.panRfid.Controls.Add(Me.txtScanTime)
        Me.panRfid.Controls.Add(Me.ChkScanAllRFIDTag)
        Me.panRfid.Controls.Add(Me.chkEnableRfid)
        Me.panRfid.Location = New System.Drawing.Point(325, 792)
        Me.panRfid.Name = "panRfid"
        Me.panRfid.Size = New System.Drawing.Size(484, 91)
        Me.panRfid.TabIndex = 54
        '
        'chkEnableRfid
        '
        Me.chkEnableRfid.AutoSize = True
        Me.chkEnableRfid.Checked = True
        Me.chkEnableRfid.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnableRfid.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkEnableRfid.Location = New System.Drawing.Point(10, 26)
        Me.chkEnableRfid.Name = "chkEnableRfid"
        Me.chkEnableRfid.Size = New System.Drawing.Size(110, 29)
        Me.chkEnableRfid.TabIndex = 1657
        Me.chkEnableRfid.Text = "Enable"
        Me.chkEnableRfid.UseVisualStyleBackColor = True
        '
        'pnlSaveSettings
        '
        Me.pnlSaveSettings.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pnlSaveSettings.Controls.Add(Me.btnSaveSettings)
        Me.pnlSaveSettings.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.pnlSaveSettings.Location = New System.Drawing.Point(710, 946)
        Me.pnlSaveSettings.Name = "pnlSaveSettings"
        Me.pnlSaveSettings.Size = New System.Drawing.Size(134, 63)
        Me.pnlSaveSettings.TabIndex = 25
        Me.pnlSaveSettings.Visible = False
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnSaveSettings.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.btnSaveSettings.Location = New System.Drawing.Point(3, 5)
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Size = New System.Drawing.Size(128, 53)
        Me.btnSaveSettings.TabIndex = 26
        Me.btnSaveSettings.Text = "Save"
        Me.btnSaveSettings.UseVisualStyleBackColor = False
        '
        'pnlScanner
        '
        Me.pnlScanner.Controls.Add(Me.btnApply)
        Me.pnlScanner.Controls.Add(Me.chkAutoRange)
        Me.pnlScanner.Controls.Add(Me.chkDiff)
        Me.pnlScanner.Controls.Add(Me.txtDiff)
        Me.pnlScanner.Controls.Add(Me.chkWordEndChar)
        Me.pnlScanner.Controls.Add(Me.chkEndChar)
        Me.pnlScanner.Controls.Add(Me.txtWordEndChar)
        Me.pnlScanner.Controls.Add(Me.txtEndChar)
        Me.pnlScanner.Controls.Add(Me.chkWordStartChar)
        Me.pnlScanner.Controls.Add(Me.chkStartChar)
        Me.pnlScanner.Controls.Add(Me.txtWordStartChar)
        Me.pnlScanner.Controls.Add(Me.txtStartChar)
        Me.pnlScanner.Controls.Add(Me.chkWordTotalLength)
        Me.pnlScanner.Controls.Add(Me.chkTotalLength)
        Me.pnlScanner.Controls.Add(Me.txtWordTotalLength)
        Me.pnlScanner.Controls.Add(Me.txtTotalLength)
        Me.pnlScanner.Controls.Add(Me.chkWordCustomLength)
        Me.pnlScanner.Controls.Add(Me.chkCustomLength)
        Me.pnlScanner.Controls.Add(Me.txtWordCustomLength)
        Me.pnlScanner.Controls.Add(Me.txtCustomLengths)
        Me.pnlScanner.Controls.Add(Me.lblBarcodeLengths)
        Me.pnlScanner.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.pnlScanner.Location = New System.Drawing.Point(816, 769)
        Me.pnlScanner.Name = "pnlScanner"
        Me.pnlScanner.Size = New System.Drawing.Size(554, 151)
        Me.pnlScanner.TabIndex = 32
        Me.pnlScanner.Visible = False
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnApply.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.btnApply.Location = New System.Drawing.Point(440, 11)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(110, 34)
        Me.btnApply.TabIndex = 2104
        Me.btnApply.Text = "Apply"
        Me.btnApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'chkAutoRange
        '
        Me.chkAutoRange.AutoSize = True
        Me.chkAutoRange.Checked = True
        Me.chkAutoRange.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoRange.Enabled = False
        Me.chkAutoRange.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Strikeout)
        Me.chkAutoRange.Location = New System.Drawing.Point(26, 129)
        Me.chkAutoRange.Name = "chkAutoRange"
        Me.chkAutoRange.Size = New System.Drawing.Size(109, 29)
        Me.chkAutoRange.TabIndex = 2103
        Me.chkAutoRange.Text = "Diff By:"
        Me.chkAutoRange.UseVisualStyleBackColor = True
        Me.chkAutoRange.Visible = False
        '
        'chkDiff
        '
        Me.chkDiff.AutoSize = True
        Me.chkDiff.Checked = True
        Me.chkDiff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDiff.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me.chkDiff.Location = New System.Drawing.Point(26, 122)
        Me.chkDiff.Name = "chkDiff"
        Me.chkDiff.Size = New System.Drawing.Size(109, 29)
        Me.chkDiff.TabIndex = 2103
        Me.chkDiff.Text = "Diff By:"
        Me.chkDiff.UseVisualStyleBackColor = True
        Me.chkDiff.Visible = False
        '
        'txtDiff
        '
        Me.txtDiff.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtDiff.Location = New System.Drawing.Point(186, 121)
        Me.txtDiff.Name = "txtDiff"
        Me.txtDiff.ReadOnly = True
        Me.txtDiff.Size = New System.Drawing.Size(62, 33)
        Me.txtDiff.TabIndex = 2102
        Me.txtDiff.Visible = False
        '
        'chkWordEndChar
        '
        Me.chkWordEndChar.AutoSize = True
        Me.chkWordEndChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkWordEndChar.Location = New System.Drawing.Point(257, 91)
        Me.chkWordEndChar.Name = "chkWordEndChar"
        Me.chkWordEndChar.Size = New System.Drawing.Size(159, 29)
        Me.chkWordEndChar.TabIndex = 2101
        Me.chkWordEndChar.Text = "Word Suffix"
        Me.chkWordEndChar.UseVisualStyleBackColor = True
        '
        'chkEndChar
        '
        Me.chkEndChar.AutoSize = True
        Me.chkEndChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkEndChar.Location = New System.Drawing.Point(26, 91)
        Me.chkEndChar.Name = "chkEndChar"
        Me.chkEndChar.Size = New System.Drawing.Size(176, 29)
        Me.chkEndChar.TabIndex = 2100
        Me.chkEndChar.Text = "Barcode Suffix"
        Me.chkEndChar.UseVisualStyleBackColor = True
        '
        'txtWordEndChar
        '
        Me.txtWordEndChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtWordEndChar.Location = New System.Drawing.Point(462, 88)
        Me.txtWordEndChar.Name = "txtWordEndChar"
        Me.txtWordEndChar.Size = New System.Drawing.Size(87, 33)
        Me.txtWordEndChar.TabIndex = 2082
        '
        'txtEndChar
        '
        Me.txtEndChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtEndChar.Location = New System.Drawing.Point(186, 88)
        Me.txtEndChar.MaxLength = 1
        Me.txtEndChar.Name = "txtEndChar"
        Me.txtEndChar.Size = New System.Drawing.Size(62, 33)
        Me.txtEndChar.TabIndex = 2076
        '
        'chkWordStartChar
        '
        Me.chkWordStartChar.AutoSize = True
        Me.chkWordStartChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkWordStartChar.Location = New System.Drawing.Point(257, 57)
        Me.chkWordStartChar.Name = "chkWordStartChar"
        Me.chkWordStartChar.Size = New System.Drawing.Size(159, 29)
        Me.chkWordStartChar.TabIndex = 2099
        Me.chkWordStartChar.Text = "Word Prefix"
        Me.chkWordStartChar.UseVisualStyleBackColor = True
        '
        'chkStartChar
        '
        Me.chkStartChar.AutoSize = True
        Me.chkStartChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkStartChar.Location = New System.Drawing.Point(26, 57)
        Me.chkStartChar.Name = "chkStartChar"
        Me.chkStartChar.Size = New System.Drawing.Size(192, 29)
        Me.chkStartChar.TabIndex = 2098
        Me.chkStartChar.Text = "Barcode Prefix:"
        Me.chkStartChar.UseVisualStyleBackColor = True
        '
        'txtWordStartChar
        '
        Me.txtWordStartChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtWordStartChar.Location = New System.Drawing.Point(462, 54)
        Me.txtWordStartChar.Name = "txtWordStartChar"
        Me.txtWordStartChar.Size = New System.Drawing.Size(87, 33)
        Me.txtWordStartChar.TabIndex = 2081
        '
        'txtStartChar
        '
        Me.txtStartChar.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtStartChar.Location = New System.Drawing.Point(186, 54)
        Me.txtStartChar.MaxLength = 1
        Me.txtStartChar.Name = "txtStartChar"
        Me.txtStartChar.Size = New System.Drawing.Size(62, 33)
        Me.txtStartChar.TabIndex = 2075
        '
        'chkWordTotalLength
        '
        Me.chkWordTotalLength.AutoSize = True
        Me.chkWordTotalLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkWordTotalLength.Location = New System.Drawing.Point(257, 23)
        Me.chkWordTotalLength.Name = "chkWordTotalLength"
        Me.chkWordTotalLength.Size = New System.Drawing.Size(159, 29)
        Me.chkWordTotalLength.TabIndex = 2097
        Me.chkWordTotalLength.Text = "Word Length"
        Me.chkWordTotalLength.UseVisualStyleBackColor = True
        '
        'chkTotalLength
        '
        Me.chkTotalLength.AutoSize = True
        Me.chkTotalLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkTotalLength.Location = New System.Drawing.Point(26, 23)
        Me.chkTotalLength.Name = "chkTotalLength"
        Me.chkTotalLength.Size = New System.Drawing.Size(142, 29)
        Me.chkTotalLength.TabIndex = 2096
        Me.chkTotalLength.Text = "Fixed Length"
        Me.chkTotalLength.UseVisualStyleBackColor = True
        '
        'txtWordTotalLength
        '
        Me.txtWordTotalLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtWordTotalLength.Location = New System.Drawing.Point(462, 21)
        Me.txtWordTotalLength.Name = "txtWordTotalLength"
        Me.txtWordTotalLength.Size = New System.Drawing.Size(87, 33)
        Me.txtWordTotalLength.TabIndex = 2080
        '
        'txtTotalLength
        '
        Me.txtTotalLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtTotalLength.Location = New System.Drawing.Point(186, 20)
        Me.txtTotalLength.MaxLength = 2
        Me.txtTotalLength.Name = "txtTotalLength"
        Me.txtTotalLength.Size = New System.Drawing.Size(62, 33)
        Me.txtTotalLength.TabIndex = 2074
        '
        'chkWordCustomLength
        '
        Me.chkWordCustomLength.AutoSize = True
        Me.chkWordCustomLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkWordCustomLength.Location = New System.Drawing.Point(257, 135)
        Me.chkWordCustomLength.Name = "chkWordCustomLength"
        Me.chkWordCustomLength.Size = New System.Drawing.Size(170, 29)
        Me.chkWordCustomLength.TabIndex = 2095
        Me.chkWordCustomLength.Text = "Word Lengths"
        Me.chkWordCustomLength.UseVisualStyleBackColor = True
        '
        'chkCustomLength
        '
        Me.chkCustomLength.AutoSize = True
        Me.chkCustomLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.chkCustomLength.Location = New System.Drawing.Point(26, 122)
        Me.chkCustomLength.Name = "chkCustomLength"
        Me.chkCustomLength.Size = New System.Drawing.Size(187, 29)
        Me.chkCustomLength.TabIndex = 2094
        Me.chkCustomLength.Text = "Barcode Lengths"
        Me.chkCustomLength.UseVisualStyleBackColor = True
        '
        'txtWordCustomLength
        '
        Me.txtWordCustomLength.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtWordCustomLength.Location = New System.Drawing.Point(462, 132)
        Me.txtWordCustomLength.Name = "txtWordCustomLength"
        Me.txtWordCustomLength.Size = New System.Drawing.Size(87, 33)
        Me.txtWordCustomLength.TabIndex = 2079
        '
        'txtCustomLengths
        '
        Me.txtCustomLengths.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtCustomLengths.Location = New System.Drawing.Point(186, 119)
        Me.txtCustomLengths.Name = "txtCustomLengths"
        Me.txtCustomLengths.Size = New System.Drawing.Size(87, 33)
        Me.txtCustomLengths.TabIndex = 2073
        '
        'lblBarcodeLengths
        '
        Me.lblBarcodeLengths.AutoSize = True
        Me.lblBarcodeLengths.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.lblBarcodeLengths.Location = New System.Drawing.Point(3, -1)
        Me.lblBarcodeLengths.Name = "lblBarcodeLengths"
        Me.lblBarcodeLengths.Size = New System.Drawing.Size(185, 29)
        Me.lblBarcodeLengths.TabIndex = 2072
        Me.lblBarcodeLengths.Text = "Accepted Input:"
        '
        'pnlExtras
        '
        Me.pnlExtras.Controls.Add(Me.pnlYellow)
        Me.pnlExtras.Controls.Add(Me.pnlGreen)
        Me.pnlExtras.Controls.Add(Me.pnlScanStyleMain)
        Me.pnlExtras.Controls.Add(Me.panBeepLevel)
        Me.pnlExtras.Controls.Add(Me.PicIconScanner)
        Me.pnlExtras.Controls.Add(Me.LblScanner)
        Me.pnlExtras.Location = New System.Drawing.Point(113, 554)
        Me.pnlExtras.Name = "pnlExtras"
        Me.pnlExtras.Size = New System.Drawing.Size(1040, 502)
        Me.pnlExtras.TabIndex = 15
        '
        'pnlYellow
        '
        Me.pnlYellow.AutoSize = True
        Me.pnlYellow.Controls.Add(Me.pnlYellowInner)
        Me.pnlYellow.Location = New System.Drawing.Point(8, 291)
        Me.pnlYellow.Name = "pnlYellow"
        Me.pnlYellow.Size = New System.Drawing.Size(404, 198)
        Me.pnlYellow.TabIndex = 52
        Me.pnlYellow.Visible = False
        '
        'pnlYellowInner
        '
        Me.pnlYellowInner.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlYellowInner.Controls.Add(Me.chkYellowName)
        Me.pnlYellowInner.Controls.Add(Me.rdoYellowSwitchDisable)
        Me.pnlYellowInner.Controls.Add(Me.rdoYellowScan1Length)
        Me.pnlYellowInner.Controls.Add(Me.rdoYellowScanAllLengths)
        Me.pnlYellowInner.Location = New System.Drawing.Point(18, 4)
        Me.pnlYellowInner.Name = "pnlYellowInner"
        Me.pnlYellowInner.Size = New System.Drawing.Size(383, 191)
        Me.pnlYellowInner.TabIndex = 37
        '
        'chkYellowName
        '
        Me.chkYellowName.AutoSize = True
        Me.chkYellowName.Checked = True
        Me.chkYellowName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkYellowName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me.chkYellowName.Location = New System.Drawing.Point(13, 10)
        Me.chkYellowName.Name = "chkYellowName"
        Me.chkYellowName.Size = New System.Drawing.Size(154, 29)
        Me.chkYellowName.TabIndex = 50
        Me.chkYellowName.Text = "Yellow Button"
        Me.chkYellowName.UseVisualStyleBackColor = True
        '
        'rdoYellowSwitchDisable
        '
        Me.rdoYellowSwitchDisable.AutoSize = True
        Me.rdoYellowSwitchDisable.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoYellowSwitchDisable.Location = New System.Drawing.Point(13, 144)
        Me.rdoYellowSwitchDisable.Name = "rdoYellowSwitchDisable"
        Me.rdoYellowSwitchDisable.Size = New System.Drawing.Size(105, 29)
        Me.rdoYellowSwitchDisable.TabIndex = 40
        Me.rdoYellowSwitchDisable.TabStop = True
        Me.rdoYellowSwitchDisable.Text = "No Scan"
        Me.rdoYellowSwitchDisable.UseVisualStyleBackColor = True
        '
        'rdoYellowScan1Length
        '
        Me.rdoYellowScan1Length.AutoSize = True
        Me.rdoYellowScan1Length.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoYellowScan1Length.Location = New System.Drawing.Point(13, 76)
        Me.rdoYellowScan1Length.Name = "rdoYellowScan1Length"
        Me.rdoYellowScan1Length.Size = New System.Drawing.Size(186, 29)
        Me.rdoYellowScan1Length.TabIndex = 39
        Me.rdoYellowScan1Length.TabStop = True
        Me.rdoYellowScan1Length.Text = "Scan First Length"
        Me.rdoYellowScan1Length.UseVisualStyleBackColor = True
        '
        'rdoYellowScanAllLengths
        '
        Me.rdoYellowScanAllLengths.AutoSize = True
        Me.rdoYellowScanAllLengths.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoYellowScanAllLengths.Location = New System.Drawing.Point(13, 42)
        Me.rdoYellowScanAllLengths.Name = "rdoYellowScanAllLengths"
        Me.rdoYellowScanAllLengths.Size = New System.Drawing.Size(211, 29)
        Me.rdoYellowScanAllLengths.TabIndex = 38
        Me.rdoYellowScanAllLengths.TabStop = True
        Me.rdoYellowScanAllLengths.Text = "Scan All Lengths"
        Me.rdoYellowScanAllLengths.UseVisualStyleBackColor = True
        '
        'pnlGreen
        '
        Me.pnlGreen.AutoSize = True
        Me.pnlGreen.Controls.Add(Me.pnlGreenInner)
        Me.pnlGreen.Location = New System.Drawing.Point(622, 291)
        Me.pnlGreen.Name = "pnlGreen"
        Me.pnlGreen.Size = New System.Drawing.Size(406, 198)
        Me.pnlGreen.TabIndex = 40
        Me.pnlGreen.Visible = False
        '
        'pnlGreenInner
        '
        Me.pnlGreenInner.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlGreenInner.Controls.Add(Me.chkGreenName)
        Me.pnlGreenInner.Controls.Add(Me.rdoGreenSwitchDisable)
        Me.pnlGreenInner.Controls.Add(Me.rdoGreenScan1Length)
        Me.pnlGreenInner.Controls.Add(Me.rdoGreenScanAllLengths)
        Me.pnlGreenInner.Location = New System.Drawing.Point(20, 4)
        Me.pnlGreenInner.Name = "pnlGreenInner"
        Me.pnlGreenInner.Size = New System.Drawing.Size(383, 191)
        Me.pnlGreenInner.TabIndex = 23
        '
        'chkGreenName
        '
        Me.chkGreenName.AutoSize = True
        Me.chkGreenName.Checked = True
        Me.chkGreenName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGreenName.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me.chkGreenName.Location = New System.Drawing.Point(13, 10)
        Me.chkGreenName.Name = "chkGreenName"
        Me.chkGreenName.Size = New System.Drawing.Size(148, 29)
        Me.chkGreenName.TabIndex = 49
        Me.chkGreenName.Text = "Green Button"
        Me.chkGreenName.UseVisualStyleBackColor = True
        '
        'rdoGreenSwitchDisable
        '
        Me.rdoGreenSwitchDisable.AutoSize = True
        Me.rdoGreenSwitchDisable.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoGreenSwitchDisable.Location = New System.Drawing.Point(13, 144)
        Me.rdoGreenSwitchDisable.Name = "rdoGreenSwitchDisable"
        Me.rdoGreenSwitchDisable.Size = New System.Drawing.Size(105, 29)
        Me.rdoGreenSwitchDisable.TabIndex = 42
        Me.rdoGreenSwitchDisable.TabStop = True
        Me.rdoGreenSwitchDisable.Text = "No Scan"
        Me.rdoGreenSwitchDisable.UseVisualStyleBackColor = True
        '
        'rdoGreenScan1Length
        '
        Me.rdoGreenScan1Length.AutoSize = True
        Me.rdoGreenScan1Length.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoGreenScan1Length.Location = New System.Drawing.Point(13, 76)
        Me.rdoGreenScan1Length.Name = "rdoGreenScan1Length"
        Me.rdoGreenScan1Length.Size = New System.Drawing.Size(186, 29)
        Me.rdoGreenScan1Length.TabIndex = 41
        Me.rdoGreenScan1Length.TabStop = True
        Me.rdoGreenScan1Length.Text = "Scan First Length"
        Me.rdoGreenScan1Length.UseVisualStyleBackColor = True
        '
        'rdoGreenScanAllLengths
        '
        Me.rdoGreenScanAllLengths.AutoSize = True
        Me.rdoGreenScanAllLengths.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.rdoGreenScanAllLengths.Location = New System.Drawing.Point(13, 42)
        Me.rdoGreenScanAllLengths.Name = "rdoGreenScanAllLengths"
        Me.rdoGreenScanAllLengths.Size = New System.Drawing.Size(211, 29)
        Me.rdoGreenScanAllLengths.TabIndex = 40
        Me.rdoGreenScanAllLengths.TabStop = True
        Me.rdoGreenScanAllLengths.Text = "Scan All Lengths"
        Me.rdoGreenScanAllLengths.UseVisualStyleBackColor = True
        '
        'pnlScanStyleMain
        '
        Me.pnlScanStyleMain.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlScanStyleMain.Controls.Add(Me.pnlLabelStyleMainInner)
        Me.pnlScanStyleMain.Location = New System.Drawing.Point(365, 0)
        Me.pnlScanStyleMain.Name = "pnlScanStyleMain"
        Me.pnlScanStyleMain.Size = New System.Drawing.Size(310, 103)
        Me.pnlScanStyleMain.TabIndex = 50
        Me.pnlScanStyleMain.Visible = False
        '
        'pnlLabelStyleMainInner
        '
        Me.pnlLabelStyleMainInner.AutoSize = True
        Me.pnlLabelStyleMainInner.Controls.Add(Me.rdoLabelStyleRL6)
        Me.pnlLabelStyleMainInner.Controls.Add(Me.rdoLabelStyleLXE)
        Me.pnlLabelStyleMainInner.Controls.Add(Me.rdoLabelStyleAval)
        Me.pnlLabelStyleMainInner.Controls.Add(Me.rdoLabelStyleBT2)
        Me.pnlLabelStyleMainInner.Controls.Add(Me.lblScanStyleMain)
        Me.pnlLabelStyleMainInner.Location = New System.Drawing.Point(3, 2)
        Me.pnlLabelStyleMainInner.Name = "pnlLabelStyleMainInner"
        Me.pnlLabelStyleMainInner.Size = New System.Drawing.Size(300, 98)
        Me.pnlLabelStyleMainInner.TabIndex = 2050
        '
        'rdoLabelStyleRL6
        '
        Me.rdoLabelStyleRL6.AutoSize = True
        Me.rdoLabelStyleRL6.Font = New System.Drawing.Font("Segoe UI", 11.5!)
        Me.rdoLabelStyleRL6.Location = New System.Drawing.Point(214, 64)
        Me.rdoLabelStyleRL6.Name = "rdoLabelStyleRL6"
        Me.rdoLabelStyleRL6.Size = New System.Drawing.Size(57, 27)
        Me.rdoLabelStyleRL6.TabIndex = 2051
        Me.rdoLabelStyleRL6.TabStop = True
        Me.rdoLabelStyleRL6.Text = "RL6"
        Me.rdoLabelStyleRL6.UseVisualStyleBackColor = True
        '
        'rdoLabelStyleLXE
        '
        Me.rdoLabelStyleLXE.AutoSize = True
        Me.rdoLabelStyleLXE.Font = New System.Drawing.Font("Segoe UI", 11.5!)
        Me.rdoLabelStyleLXE.Location = New System.Drawing.Point(115, 64)
        Me.rdoLabelStyleLXE.Name = "rdoLabelStyleLXE"
        Me.rdoLabelStyleLXE.Size = New System.Drawing.Size(61, 27)
        Me.rdoLabelStyleLXE.TabIndex = 2050
        Me.rdoLabelStyleLXE.TabStop = True
        Me.rdoLabelStyleLXE.Text = "LXE"
        Me.rdoLabelStyleLXE.UseVisualStyleBackColor = True
        '
        'rdoLabelStyleAval
        '
        Me.rdoLabelStyleAval.AutoSize = True
        Me.rdoLabelStyleAval.Font = New System.Drawing.Font("Segoe UI", 11.5!)
        Me.rdoLabelStyleAval.Location = New System.Drawing.Point(16, 64)
        Me.rdoLabelStyleAval.Name = "rdoLabelStyleAval"
        Me.rdoLabelStyleAval.Size = New System.Drawing.Size(83, 27)
        Me.rdoLabelStyleAval.TabIndex = 37
        Me.rdoLabelStyleAval.TabStop = True
        Me.rdoLabelStyleAval.Text = "Aval"
        Me.rdoLabelStyleAval.UseVisualStyleBackColor = True
        '
        'rdoLabelStyleBT2
        '
        Me.rdoLabelStyleBT2.AutoSize = True
        Me.rdoLabelStyleBT2.Font = New System.Drawing.Font("Segoe UI", 11.5!)
        Me.rdoLabelStyleBT2.Location = New System.Drawing.Point(115, 30)
        Me.rdoLabelStyleBT2.Name = "rdoLabelStyleBT2"
        Me.rdoLabelStyleBT2.Size = New System.Drawing.Size(174, 27)
        Me.rdoLabelStyleBT2.TabIndex = 36
        Me.rdoLabelStyleBT2.TabStop = True
        Me.rdoLabelStyleBT2.Text = "Harris BT2 (CEW)"
        Me.rdoLabelStyleBT2.UseVisualStyleBackColor = True
        '
        'lblScanStyleMain
        '
        Me.lblScanStyleMain.AutoSize = True
        Me.lblScanStyleMain.Location = New System.Drawing.Point(7, 1)
        Me.lblScanStyleMain.Name = "lblScanStyleMain"
        Me.lblScanStyleMain.Size = New System.Drawing.Size(186, 24)
        Me.lblScanStyleMain.TabIndex = 35
        Me.lblScanStyleMain.Text = "Preferred Out-Out Style"
        '
        'panBeepLevel
        '
        Me.panBeepLevel.Controls.Add(Me.txtBeepLevel)
        Me.panBeepLevel.Controls.Add(Me.lblBeepLevel)
        Me.panBeepLevel.Location = New System.Drawing.Point(846, 218)
        Me.panBeepLevel.Name = "panBeepLevel"
        Me.panBeepLevel.Size = New System.Drawing.Size(191, 66)
        Me.panBeepLevel.TabIndex = 66
        Me.panBeepLevel.Visible = False
        '
        'txtBeepLevel
        '
        Me.txtBeepLevel.Font = New System.Drawing.Font("Segoe UI", 19.8!)
        Me.txtBeepLevel.Location = New System.Drawing.Point(115, 10)
        Me.txtBeepLevel.Name = "txtBeepLevel"
        Me.txtBeepLevel.Size = New System.Drawing.Size(69, 44)
        Me.txtBeepLevel.TabIndex = 2064
        Me.txtBeepLevel.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblBeepLevel
        '
        Me.lblBeepLevel.Location = New System.Drawing.Point(4, 5)
        Me.lblBeepLevel.Name = "lblBeepLevel"
        Me.lblBeepLevel.Size = New System.Drawing.Size(158, 56)
        Me.lblBeepLevel.TabIndex = 2063
        Me.lblBeepLevel.Text = "Beep Level:"
        '
        'PicIconScanner
        '
        Me.PicIconScanner.Image = CType(resources.GetObject("PicIconScanner.Image"), System.Drawing.Image)
        Me.PicIconScanner.Location = New System.Drawing.Point(45, 17)
        Me.PicIconScanner.Name = "PicIconScanner"
        Me.PicIconScanner.Size = New System.Drawing.Size(105, 86)
        Me.PicIconScanner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicIconScanner.TabIndex = 19
        Me.PicIconScanner.TabStop = False
        '
        'LblScanner
        '
        Me.LblScanner.Location = New System.Drawing.Point(186, 44)
        Me.LblScanner.Name = "LblScanner"
        Me.LblScanner.Size = New System.Drawing.Size(140, 76)
        Me.LblScanner.TabIndex = 18
        Me.LblScanner.Text = "Scanner"
        '
        'pnlTestContent
        '
        Me.pnlTestContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.pnlTestContent.Controls.Add(Me.pnlTestHand)
        Me.pnlTestContent.Controls.Add(Me.cmbPackMethod)
        Me.pnlTestContent.Controls.Add(Me.cmbSortMethod)
        Me.pnlTestContent.Controls.Add(Me.cmbTrayOrPack)
        Me.pnlTestContent.Controls.Add(Me.txtRowNum)
        Me.pnlTestContent.Controls.Add(Me.LblTestHand)
        Me.pnlTestContent.Controls.Add(Me.LblTestRowNum)
        Me.pnlTestContent.Controls.Add(Me.cmbScanner)
        Me.pnlTestContent.Controls.Add(Me.txtRacks)
        Me.pnlTestContent.Controls.Add(Me.LblMailType)
        Me.pnlTestContent.Controls.Add(Me.LblTestScanner)
        Me.pnlTestContent.Controls.Add(Me.lblNumRacks)
        Me.pnlTestContent.Controls.Add(Me.txtLogon)
        Me.pnlTestContent.Controls.Add(Me.LblTestSortMethod)
        Me.pnlTestContent.Controls.Add(Me.LblTestLogon)
        Me.pnlTestContent.Controls.Add(Me.LblSortationMethod)
        Me.pnlTestContent.Controls.Add(Me.LblTestPack)
        Me.pnlTestContent.Controls.Add(Me.cmbMenuContext)
        Me.pnlTestContent.Controls.Add(Me.lblMenuContext)
        Me.pnlTestContent.Controls.Add(Me.lblUser)
        Me.pnlTestContent.Controls.Add(Me.txtUser)
        Me.pnlTestContent.Controls.Add(Me.LblScannerMake)
        Me.pnlTestContent.Controls.Add(Me.cmbType)
        Me.pnlTestContent.Controls.Add(Me.lblType)
        Me.pnlTestContent.Location = New System.Drawing.Point(345, 76)
        Me.pnlTestContent.Name = "pnlTestContent"
        Me.pnlTestContent.Size = New System.Drawing.Size(1090, 479)
        Me.pnlTestContent.TabIndex = 23
        Me.pnlTestContent.Visible = False
        '
        'pnlTestHand
        '
        Me.pnlTestHand.AutoSize = True
        Me.pnlTestHand.Controls.Add(Me.txtHandID)
        Me.pnlTestHand.Location = New System.Drawing.Point(142, 203)
        Me.pnlTestHand.Name = "pnlTestHand"
        Me.pnlTestHand.Size = New System.Drawing.Size(255, 35)
        Me.pnlTestHand.TabIndex = 55
        Me.pnlTestHand.Visible = False
        '
        'txtHandID
        '
        Me.txtHandID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.txtHandID.Location = New System.Drawing.Point(11, 6)
        Me.txtHandID.Name = "txtHandID"
        Me.txtHandID.Size = New System.Drawing.Size(234, 26)
        Me.txtHandID.TabIndex = 985
        '
        'cmbPackMethod
        '
        Me.cmbPackMethod.FormattingEnabled = True
        Me.cmbPackMethod.Location = New System.Drawing.Point(567, 245)
        Me.cmbPackMethod.Name = "cmbPackMethod"
        Me.cmbPackMethod.Size = New System.Drawing.Size(95, 26)
        Me.cmbPackMethod.TabIndex = 52
        Me.cmbPackMethod.Visible = False
        '
        'cmbSortMethod
        '
        Me.cmbSortMethod.FormattingEnabled = True
        Me.cmbSortMethod.Location = New System.Drawing.Point(567, 110)
        Me.cmbSortMethod.Name = "cmbSortMethod"
        Me.cmbSortMethod.Size = New System.Drawing.Size(95, 26)
        Me.cmbSortMethod.TabIndex = 53
        Me.cmbSortMethod.Visible = False
        '
        'cmbTrayOrPack
        '
        Me.cmbTrayOrPack.FormattingEnabled = True
        Me.cmbTrayOrPack.Location = New System.Drawing.Point(567, 156)
        Me.cmbTrayOrPack.Name = "cmbTrayOrPack"
        Me.cmbTrayOrPack.Size = New System.Drawing.Size(95, 26)
        Me.cmbTrayOrPack.TabIndex = 54
        Me.cmbTrayOrPack.Visible = False
        '
        'txtRowNum
        '
        Me.txtRowNum.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRowNum.Location = New System.Drawing.Point(570, 58)
        Me.txtRowNum.Name = "txtRowNum"
        Me.txtRowNum.ReadOnly = True
        Me.txtRowNum.Size = New System.Drawing.Size(75, 26)
        Me.txtRowNum.TabIndex = 49
        Me.txtRowNum.Visible = False
        '
        'LblTestHand
        '
        Me.LblTestHand.AutoSize = True
        Me.LblTestHand.Location = New System.Drawing.Point(36, 209)
        Me.LblTestHand.Name = "LblTestHand"
        Me.LblTestHand.Size = New System.Drawing.Size(100, 20)
        Me.LblTestHand.TabIndex = 8
        Me.LblTestHand.Text = "Hand Letter:"
        '
        'LblTestRowNum
        '
        Me.LblTestRowNum.AutoSize = True
        Me.LblTestRowNum.Location = New System.Drawing.Point(450, 61)
        Me.LblTestRowNum.Name = "LblTestRowNum"
        Me.LblTestRowNum.Size = New System.Drawing.Size(93, 20)
        Me.LblTestRowNum.TabIndex = 45
        Me.LblTestRowNum.Text = "Route Num:"
        Me.LblTestRowNum.Visible = False
        '
        'cmbScanner
        '
        Me.cmbScanner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner.FormattingEnabled = True
        Me.cmbScanner.Location = New System.Drawing.Point(140, 106)
        Me.cmbScanner.Name = "cmbScanner"
        Me.cmbScanner.Size = New System.Drawing.Size(150, 26)
        Me.cmbScanner.TabIndex = 50
        '
        'txtRacks
        '
        Me.txtRacks.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtRacks.Location = New System.Drawing.Point(949, 56)
        Me.txtRacks.Name = "txtRacks"
        Me.txtRacks.ReadOnly = True
        Me.txtRacks.Size = New System.Drawing.Size(76, 26)
        Me.txtRacks.TabIndex = 51
        Me.txtRacks.Visible = False
        '
        'LblMailType
        '
        Me.LblMailType.AutoSize = True
        Me.LblMailType.Location = New System.Drawing.Point(432, 159)
        Me.LblMailType.Name = "LblMailType"
        Me.LblMailType.Size = New System.Drawing.Size(116, 20)
        Me.LblMailType.TabIndex = 43
        Me.LblMailType.Text = "Tray or Pack:"
        Me.LblMailType.Visible = False
        '
        'LblTestScanner
        '
        Me.LblTestScanner.AutoSize = True
        Me.LblTestScanner.Location = New System.Drawing.Point(43, 106)
        Me.LblTestScanner.Name = "LblTestScanner"
        Me.LblTestScanner.Size = New System.Drawing.Size(93, 20)
        Me.LblTestScanner.TabIndex = 3
        Me.LblTestScanner.Text = "Scanner #:"
        '
        'lblNumRacks
        '
        Me.lblNumRacks.AutoSize = True
        Me.lblNumRacks.Location = New System.Drawing.Point(817, 59)
        Me.lblNumRacks.Name = "lblNumRacks"
        Me.lblNumRacks.Size = New System.Drawing.Size(120, 20)
        Me.lblNumRacks.TabIndex = 47
        Me.lblNumRacks.Text = "# Route Sacks:"
        Me.lblNumRacks.Visible = False
        '
        'txtLogon
        '
        Me.txtLogon.Location = New System.Drawing.Point(950, 106)
        Me.txtLogon.Name = "txtLogon"
        Me.txtLogon.Size = New System.Drawing.Size(75, 26)
        Me.txtLogon.TabIndex = 40
        '
        'LblTestSortMethod
        '
        Me.LblTestSortMethod.AutoSize = True
        Me.LblTestSortMethod.Location = New System.Drawing.Point(418, 113)
        Me.LblTestSortMethod.Name = "LblTestSortMethod"
        Me.LblTestSortMethod.Size = New System.Drawing.Size(130, 20)
        Me.LblTestSortMethod.TabIndex = 41
        Me.LblTestSortMethod.Text = "Sortation Type:"
        Me.LblTestSortMethod.Visible = False
        '
        'LblTestLogon
        '
        Me.LblTestLogon.AutoSize = True
        Me.LblTestLogon.Location = New System.Drawing.Point(866, 109)
        Me.LblTestLogon.Name = "LblTestLogon"
        Me.LblTestLogon.Size = New System.Drawing.Size(69, 20)
        Me.LblTestLogon.TabIndex = 39
        Me.LblTestLogon.Text = "Log On:"
        '
        'LblSortationMethod
        '
        Me.LblSortationMethod.AutoSize = True
        Me.LblSortationMethod.Location = New System.Drawing.Point(425, 248)
        Me.LblSortationMethod.Name = "LblSortationMethod"
        Me.LblSortationMethod.Size = New System.Drawing.Size(123, 20)
        Me.LblSortationMethod.TabIndex = 48
        Me.LblSortationMethod.Text = "Package Type:"
        Me.LblSortationMethod.Visible = False
        '
        'LblTestPack
        '
        Me.LblTestPack.AutoSize = True
        Me.LblTestPack.Location = New System.Drawing.Point(897, 59)
        Me.LblTestPack.Name = "LblTestPack"
        Me.LblTestPack.Size = New System.Drawing.Size(38, 20)
        Me.LblTestPack.TabIndex = 42
        Me.LblTestPack.Text = "Day:"
        Me.LblTestPack.Visible = False
        '
        'cmbMenuContext
        '
        Me.cmbMenuContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMenuContext.FormattingEnabled = True
        Me.cmbMenuContext.Location = New System.Drawing.Point(140, 156)
        Me.cmbMenuContext.Name = "cmbMenuContext"
        Me.cmbMenuContext.Size = New System.Drawing.Size(150, 26)
        Me.cmbMenuContext.TabIndex = 51
        '
        'lblMenuContext
        '
        Me.lblMenuContext.AutoSize = True
        Me.lblMenuContext.Location = New System.Drawing.Point(65, 159)
        Me.lblMenuContext.Name = "lblMenuContext"
        Me.lblMenuContext.Size = New System.Drawing.Size(71, 20)
        Me.lblMenuContext.TabIndex = 26
        Me.lblMenuContext.Text = "Context:"
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(90, 59)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(46, 20)
        Me.lblUser.TabIndex = 1
        Me.lblUser.Text = "User:"
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(140, 56)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(150, 26)
        Me.txtUser.TabIndex = 49
        '
        'LblScannerMake
        '
        Me.LblScannerMake.AutoSize = True
        Me.LblScannerMake.Location = New System.Drawing.Point(69, 209)
        Me.LblScannerMake.Name = "LblScannerMake"
        Me.LblScannerMake.Size = New System.Drawing.Size(66, 20)
        Me.LblScannerMake.TabIndex = 22
        Me.LblScannerMake.Text = "Scanner:"
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(140, 203)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(150, 26)
        Me.cmbType.TabIndex = 52
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(82, 209)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(54, 20)
        Me.lblType.TabIndex = 5
        Me.lblType.Text = "Hand:"
        Me.lblType.Visible = False
        '
        'pnlDevice
        '
        Me.pnlDevice.Controls.Add(Me.pnlSuperBag)
        Me.pnlDevice.Location = New System.Drawing.Point(306, 1061)
        Me.pnlDevice.Name = "pnlDevice"
        Me.pnlDevice.Size = New System.Drawing.Size(329, 65)
        Me.pnlDevice.TabIndex = 41
        Me.pnlDevice.Visible = False
        '
        'pnlSuperBag
        '
        Me.pnlSuperBag.Controls.Add(Me.chkSuperBagMode)
        Me.pnlSuperBag.Controls.Add(Me.lblSuperBagID)
        Me.pnlSuperBag.Controls.Add(Me.txtSuperBagID)
        Me.pnlSuperBag.Location = New System.Drawing.Point(3, 3)
        Me.pnlSuperBag.Name = "pnlSuperBag"
        Me.pnlSuperBag.Size = New System.Drawing.Size(374, 342)
        Me.pnlSuperBag.TabIndex = 1
        '
        'chkSuperBagMode
        '
        Me.chkSuperBagMode.AutoSize = True
        Me.chkSuperBagMode.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold)
        Me.chkSuperBagMode.Location = New System.Drawing.Point(20, 24)
        Me.chkSuperBagMode.Name = "chkSuperBagMode"
        Me.chkSuperBagMode.Size = New System.Drawing.Size(183, 29)
        Me.chkSuperBagMode.TabIndex = 2077
        Me.chkSuperBagMode.Text = "Super Bag Mode"
        Me.chkSuperBagMode.UseVisualStyleBackColor = True
        '
        'lblSuperBagID
        '
        Me.lblSuperBagID.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.lblSuperBagID.Location = New System.Drawing.Point(70, 69)
        Me.lblSuperBagID.Name = "lblSuperBagID"
        Me.lblSuperBagID.Size = New System.Drawing.Size(176, 49)
        Me.lblSuperBagID.TabIndex = 1034
        Me.lblSuperBagID.Text = "Super Bag ID"
        '
        'txtSuperBagID
        '
        Me.txtSuperBagID.Font = New System.Drawing.Font("Segoe UI", 14.25!)
        Me.txtSuperBagID.Location = New System.Drawing.Point(250, 70)
        Me.txtSuperBagID.MaxLength = 2
        Me.txtSuperBagID.Name = "txtSuperBagID"
        Me.txtSuperBagID.ShortcutsEnabled = False
        Me.txtSuperBagID.Size = New System.Drawing.Size(62, 39)
        Me.txtSuperBagID.TabIndex = 1031
        '
        'PicScanductor
        '
        Me.PicScanductor.Location = New System.Drawing.Point(529, 46)
        Me.PicScanductor.Name = "PicScanductor"
        Me.PicScanductor.Size = New System.Drawing.Size(526, 61)
        Me.PicScanductor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicScanductor.TabIndex = 21
        Me.PicScanductor.TabStop = False
        '
        'LblScanduct
        '
        Me.LblScanduct.Location = New System.Drawing.Point(396, 48)
        Me.LblScanduct.Name = "LblScanduct"
        Me.LblScanduct.Size = New System.Drawing.Size(137, 33)
        Me.LblScanduct.TabIndex = 2
        Me.LblScanduct.Text = "RG-9500"
        '
        'picSplashScreen
        '
        Me.picSplashScreen.BackColor = System.Drawing.Color.SteelBlue
        Me.picSplashScreen.BackgroundImage = CType(resources.GetObject("picSplashScreen.BackgroundImage"), System.Drawing.Image)
        Me.picSplashScreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picSplashScreen.Location = New System.Drawing.Point(0, 0)
        Me.picSplashScreen.Name = "picSplashScreen"
        Me.picSplashScreen.Size = New System.Drawing.Size(1920, 1080)
        Me.picSplashScreen.TabIndex = 0
        Me.picSplashScreen.TabStop = False
        '
        'lblSaveConfigWarning
        '
        Me.lblSaveConfigWarning.Location = New System.Drawing.Point(9, 55)
        Me.lblSaveConfigWarning.Name = "lblSaveConfigWarning"
        Me.lblSaveConfigWarning.Size = New System.Drawing.Size(244, 45)
        Me.lblSaveConfigWarning.TabIndex = 1
        Me.lblSaveConfigWarning.Text = "Please save your current configuration to system first."
        '
        'frmInitialize
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font

        '
        ' Reader tool: the controls the form's code uses, placed in front of the settings panels.
        '
        Me.cboPort = New System.Windows.Forms.ComboBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.gbOperatingRegion = New System.Windows.Forms.GroupBox()
        Me.rbFCC = New System.Windows.Forms.RadioButton()
        Me.rbPRC = New System.Windows.Forms.RadioButton()
        Me.rbVN = New System.Windows.Forms.RadioButton()
        Me.rbTH = New System.Windows.Forms.RadioButton()
        Me.rbEU3Region = New System.Windows.Forms.RadioButton()
        Me.nudTXPower = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPC = New System.Windows.Forms.MaskedTextBox()
        Me.txtTagID = New System.Windows.Forms.MaskedTextBox()
        Me.btnWriteID = New System.Windows.Forms.Button()
        Me.btnIncrement = New System.Windows.Forms.Button()
        Me.cbAutoIncrement = New System.Windows.Forms.CheckBox()
        Me.cb128bit = New System.Windows.Forms.CheckBox()
        Me.chkManualData = New System.Windows.Forms.CheckBox()
        Me.btnInventory = New System.Windows.Forms.Button()
        Me.chkAutoRead = New System.Windows.Forms.CheckBox()
        Me.cmdResetControl = New System.Windows.Forms.Button()
        Me.lstTagList = New System.Windows.Forms.ListBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblTags = New System.Windows.Forms.ToolStripStatusLabel()
        Me.gbOperatingRegion.SuspendLayout()
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        '
        'cboPort
        '
        Me.cboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPort.Location = New System.Drawing.Point(12, 12)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(220, 24)
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(240, 10)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(100, 28)
        Me.btnConnect.Text = "Connect"
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(350, 14)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(300, 20)
        Me.lblStatus.Text = "Not connected"
        '
        'gbOperatingRegion
        '
        Me.gbOperatingRegion.Controls.Add(Me.rbFCC)
        Me.gbOperatingRegion.Controls.Add(Me.rbPRC)
        Me.gbOperatingRegion.Controls.Add(Me.rbVN)
        Me.gbOperatingRegion.Controls.Add(Me.rbTH)
        Me.gbOperatingRegion.Controls.Add(Me.rbEU3Region)
        Me.gbOperatingRegion.Location = New System.Drawing.Point(12, 44)
        Me.gbOperatingRegion.Name = "gbOperatingRegion"
        Me.gbOperatingRegion.Size = New System.Drawing.Size(330, 52)
        Me.gbOperatingRegion.Text = "Region"
        '
        'rbFCC
        '
        Me.rbFCC.Location = New System.Drawing.Point(8, 20)
        Me.rbFCC.Name = "rbFCC"
        Me.rbFCC.Size = New System.Drawing.Size(60, 24)
        Me.rbFCC.Text = "FCC"
        '
        'rbPRC
        '
        Me.rbPRC.Location = New System.Drawing.Point(70, 20)
        Me.rbPRC.Name = "rbPRC"
        Me.rbPRC.Size = New System.Drawing.Size(60, 24)
        Me.rbPRC.Text = "PRC"
        '
        'rbVN
        '
        Me.rbVN.Location = New System.Drawing.Point(132, 20)
        Me.rbVN.Name = "rbVN"
        Me.rbVN.Size = New System.Drawing.Size(60, 24)
        Me.rbVN.Text = "VN"
        '
        'rbTH
        '
        Me.rbTH.Location = New System.Drawing.Point(194, 20)
        Me.rbTH.Name = "rbTH"
        Me.rbTH.Size = New System.Drawing.Size(60, 24)
        Me.rbTH.Text = "TH"
        '
        'rbEU3Region
        '
        Me.rbEU3Region.Location = New System.Drawing.Point(256, 20)
        Me.rbEU3Region.Name = "rbEU3Region"
        Me.rbEU3Region.Size = New System.Drawing.Size(60, 24)
        Me.rbEU3Region.Text = "EU3"
        '
        'nudTXPower
        '
        Me.nudTXPower.DecimalPlaces = 1
        Me.nudTXPower.Location = New System.Drawing.Point(350, 64)
        Me.nudTXPower.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTXPower.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTXPower.Name = "nudTXPower"
        Me.nudTXPower.Size = New System.Drawing.Size(80, 22)
        Me.nudTXPower.Value = New Decimal(New Integer() {22, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(330, 20)
        '
        'txtPC
        '
        Me.txtPC.Location = New System.Drawing.Point(12, 134)
        Me.txtPC.Name = "txtPC"
        Me.txtPC.Size = New System.Drawing.Size(60, 22)
        Me.txtPC.Text = "3000"
        '
        'txtTagID
        '
        Me.txtTagID.Location = New System.Drawing.Point(80, 134)
        Me.txtTagID.Name = "txtTagID"
        Me.txtTagID.Size = New System.Drawing.Size(260, 22)
        '
        'btnWriteID
        '
        Me.btnWriteID.Location = New System.Drawing.Point(350, 132)
        Me.btnWriteID.Name = "btnWriteID"
        Me.btnWriteID.Size = New System.Drawing.Size(100, 28)
        Me.btnWriteID.Text = "Write"
        '
        'btnIncrement
        '
        Me.btnIncrement.Location = New System.Drawing.Point(460, 132)
        Me.btnIncrement.Name = "btnIncrement"
        Me.btnIncrement.Size = New System.Drawing.Size(110, 28)
        Me.btnIncrement.Text = "Step Down"
        '
        'cbAutoIncrement
        '
        Me.cbAutoIncrement.Location = New System.Drawing.Point(12, 166)
        Me.cbAutoIncrement.Name = "cbAutoIncrement"
        Me.cbAutoIncrement.Size = New System.Drawing.Size(110, 24)
        Me.cbAutoIncrement.Text = "Auto save"
        '
        'cb128bit
        '
        Me.cb128bit.Location = New System.Drawing.Point(126, 166)
        Me.cb128bit.Name = "cb128bit"
        Me.cb128bit.Size = New System.Drawing.Size(120, 24)
        Me.cb128bit.Text = "16 hex digits"
        '
        'chkManualData
        '
        Me.chkManualData.Location = New System.Drawing.Point(250, 166)
        Me.chkManualData.Name = "chkManualData"
        Me.chkManualData.Size = New System.Drawing.Size(120, 24)
        Me.chkManualData.Text = "Manual data"
        '
        'btnInventory
        '
        Me.btnInventory.Location = New System.Drawing.Point(12, 198)
        Me.btnInventory.Name = "btnInventory"
        Me.btnInventory.Size = New System.Drawing.Size(120, 28)
        Me.btnInventory.Text = "Read Tags"
        '
        'chkAutoRead
        '
        Me.chkAutoRead.Location = New System.Drawing.Point(140, 200)
        Me.chkAutoRead.Name = "chkAutoRead"
        Me.chkAutoRead.Size = New System.Drawing.Size(100, 24)
        Me.chkAutoRead.Text = "Auto read"
        '
        'cmdResetControl
        '
        Me.cmdResetControl.Location = New System.Drawing.Point(250, 198)
        Me.cmdResetControl.Name = "cmdResetControl"
        Me.cmdResetControl.Size = New System.Drawing.Size(100, 28)
        Me.cmdResetControl.Text = "Stop"
        '
        'lstTagList
        '
        Me.lstTagList.Location = New System.Drawing.Point(12, 234)
        Me.lstTagList.Name = "lstTagList"
        Me.lstTagList.Size = New System.Drawing.Size(560, 300)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblTags})
        Me.StatusStrip1.Name = "StatusStrip1"
        '
        'lblTags
        '
        Me.lblTags.Name = "lblTags"
        Me.gbOperatingRegion.ResumeLayout(False)
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ClientSize = New System.Drawing.Size(1920, 1080)
        Me.Controls.Add(Me.cboPort)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.gbOperatingRegion)
        Me.Controls.Add(Me.nudTXPower)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPC)
        Me.Controls.Add(Me.txtTagID)
        Me.Controls.Add(Me.btnWriteID)
        Me.Controls.Add(Me.btnIncrement)
        Me.Controls.Add(Me.cbAutoIncrement)
        Me.Controls.Add(Me.cb128bit)
        Me.Controls.Add(Me.chkManualData)
        Me.Controls.Add(Me.btnInventory)
        Me.Controls.Add(Me.chkAutoRead)
        Me.Controls.Add(Me.cmdResetControl)
        Me.Controls.Add(Me.lstTagList)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pnlWelcome)
        Me.Controls.Add(Me.picSplashScreen)
        Me.Controls.Add(Me.pnlWaitWindow)
        Me.Name = "frmInitialize"
        Me.pnlWaitWindow.ResumeLayout(False)
        Me.pnlSettingsCover.ResumeLayout(False)
        Me.pnlSettingsCover.PerformLayout()
        Me.pnlSaveConfigWarning.ResumeLayout(False)
        Me.pnlSaveConfigWarning.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnlWelcome.ResumeLayout(False)
        Me.pnlWelcome.PerformLayout()
        CType(Me.picScanMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReconnect.ResumeLayout(False)
        Me.pnlBluetooth.ResumeLayout(False)
        Me.pnlBluetooth.PerformLayout()
        CType(Me.picIconDevice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCapturePower.ResumeLayout(False)
        Me.pnlCapturePower.PerformLayout()
        CType(Me.picIconRfidAntenna, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlScannerScan.ResumeLayout(False)
        Me.pnlScannerScan.PerformLayout()
        Me.pnlReadAttempts.ResumeLayout(False)
        CType(Me.nudReadAttempts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlCount.ResumeLayout(False)
        Me.pnlCount.PerformLayout()
        CType(Me.cmbCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAntennaPorts.ResumeLayout(False)
        Me.pnlAntennaPorts.PerformLayout()
        CType(Me.txtScanTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panRfid.ResumeLayout(False)
        Me.panRfid.PerformLayout()
        Me.pnlSaveSettings.ResumeLayout(False)
        Me.pnlScanner.ResumeLayout(False)
        Me.pnlScanner.PerformLayout()
        CType(Me.txtDiff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExtras.ResumeLayout(False)
        Me.pnlExtras.PerformLayout()
        Me.pnlYellow.ResumeLayout(False)
        Me.pnlYellowInner.ResumeLayout(False)
        Me.pnlYellowInner.PerformLayout()
        Me.pnlGreen.ResumeLayout(False)
        Me.pnlGreenInner.ResumeLayout(False)
        Me.pnlGreenInner.PerformLayout()
        Me.pnlScanStyleMain.ResumeLayout(False)
        Me.pnlScanStyleMain.PerformLayout()
        Me.pnlLabelStyleMainInner.ResumeLayout(False)
        Me.pnlLabelStyleMainInner.PerformLayout()
        Me.panBeepLevel.ResumeLayout(False)
        CType(Me.txtBeepLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicIconScanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTestContent.ResumeLayout(False)
        Me.pnlTestContent.PerformLayout()
        Me.pnlTestHand.ResumeLayout(False)
        Me.pnlTestHand.PerformLayout()
        Me.pnlDevice.ResumeLayout(False)
        Me.pnlSuperBag.ResumeLayout(False)
        Me.pnlSuperBag.PerformLayout()
        CType(Me.PicScanductor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSplashScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSaveConfigWarning.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
