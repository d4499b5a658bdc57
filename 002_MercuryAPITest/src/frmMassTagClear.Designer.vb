<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMassTagClear
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMassTagClear))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblReaderSN = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblChipId = New System.Windows.Forms.Label()
        Me.lblReaderStatus = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblFWVersion = New System.Windows.Forms.Label()
        Me.btnMassClear = New System.Windows.Forms.Button()
        Me.btnRescanCOMPorts = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudTXPower = New System.Windows.Forms.NumericUpDown()
        Me.cboPort = New System.Windows.Forms.ComboBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.lsvTagList = New System.Windows.Forms.ListView()
        Me.colTagTID = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.colNewTagEPC = New System.Windows.Forms.ColumnHeader()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.cbUniqueEPC = New System.Windows.Forms.CheckBox()
        Me.colRowNum = New System.Windows.Forms.ColumnHeader()
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(12, 45)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Reader SN:"
        '
        'lblReaderSN
        '
        Me.lblReaderSN.AutoSize = True
        Me.lblReaderSN.BackColor = System.Drawing.Color.Transparent
        Me.lblReaderSN.Location = New System.Drawing.Point(90, 45)
        Me.lblReaderSN.Name = "lblReaderSN"
        Me.lblReaderSN.Size = New System.Drawing.Size(10, 13)
        Me.lblReaderSN.TabIndex = 5
        Me.lblReaderSN.Text = "-"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Chip ID:"
        '
        'lblChipId
        '
        Me.lblChipId.AutoSize = True
        Me.lblChipId.BackColor = System.Drawing.Color.Transparent
        Me.lblChipId.Location = New System.Drawing.Point(90, 65)
        Me.lblChipId.Name = "lblChipId"
        Me.lblChipId.Size = New System.Drawing.Size(10, 13)
        Me.lblChipId.TabIndex = 7
        Me.lblChipId.Text = "-"
        '
        'lblReaderStatus
        '
        Me.lblReaderStatus.AutoSize = True
        Me.lblReaderStatus.Location = New System.Drawing.Point(360, 15)
        Me.lblReaderStatus.Name = "lblReaderStatus"
        Me.lblReaderStatus.Size = New System.Drawing.Size(75, 13)
        Me.lblReaderStatus.TabIndex = 10
        Me.lblReaderStatus.Text = "Reader Status"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 410)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(600, 23)
        Me.lblStatus.TabIndex = 17
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(12, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "FW Version:"
        '
        'lblFWVersion
        '
        Me.lblFWVersion.AutoSize = True
        Me.lblFWVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblFWVersion.Location = New System.Drawing.Point(90, 85)
        Me.lblFWVersion.Name = "lblFWVersion"
        Me.lblFWVersion.Size = New System.Drawing.Size(10, 13)
        Me.lblFWVersion.TabIndex = 9
        Me.lblFWVersion.Text = "-"
        '
        'btnMassClear
        '
        Me.btnMassClear.Enabled = False
        Me.btnMassClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMassClear.Location = New System.Drawing.Point(360, 45)
        Me.btnMassClear.Name = "btnMassClear"
        Me.btnMassClear.Size = New System.Drawing.Size(180, 40)
        Me.btnMassClear.TabIndex = 11
        Me.btnMassClear.Text = "Start Mass Clear"
        Me.btnMassClear.UseVisualStyleBackColor = True
        '
        'btnRescanCOMPorts
        '
        Me.btnRescanCOMPorts.Location = New System.Drawing.Point(139, 10)
        Me.btnRescanCOMPorts.Name = "btnRescanCOMPorts"
        Me.btnRescanCOMPorts.Size = New System.Drawing.Size(75, 23)
        Me.btnRescanCOMPorts.TabIndex = 1
        Me.btnRescanCOMPorts.Text = "Rescan"
        Me.btnRescanCOMPorts.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(460, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "TX Power:"
        '
        'nudTXPower
        '
        Me.nudTXPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudTXPower.Location = New System.Drawing.Point(522, 12)
        Me.nudTXPower.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTXPower.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTXPower.Name = "nudTXPower"
        Me.nudTXPower.Size = New System.Drawing.Size(60, 22)
        Me.nudTXPower.TabIndex = 12
        Me.nudTXPower.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'cboPort
        '
        Me.cboPort.FormattingEnabled = True
        Me.cboPort.Location = New System.Drawing.Point(12, 12)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(121, 21)
        Me.cboPort.TabIndex = 0
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(220, 10)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnConnect.TabIndex = 2
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'lsvTagList
        '
        Me.lsvTagList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvTagList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRowNum, Me.colTagTID, Me.colNewTagEPC, Me.colStatus})
        Me.lsvTagList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lsvTagList.Location = New System.Drawing.Point(12, 140)
        Me.lsvTagList.Name = "lsvTagList"
        Me.lsvTagList.Size = New System.Drawing.Size(600, 262)
        Me.lsvTagList.TabIndex = 16
        Me.lsvTagList.UseCompatibleStateImageBehavior = False
        Me.lsvTagList.View = System.Windows.Forms.View.Details
        '
        'colTagTID
        '
        Me.colTagTID.Text = "Tag TID"
        Me.colTagTID.Width = 220
        '
        'colNewTagEPC
        '
        Me.colNewTagEPC.Text = "New Tag EPC"
        Me.colNewTagEPC.Width = 220
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 110
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 24)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Tags:"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.BackColor = System.Drawing.Color.Transparent
        Me.lblCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCount.Location = New System.Drawing.Point(90, 108)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(17, 24)
        Me.lblCount.TabIndex = 15
        Me.lblCount.Text = "-"
        '
        'cbUniqueEPC
        '
        Me.cbUniqueEPC.AutoSize = True
        Me.cbUniqueEPC.Location = New System.Drawing.Point(360, 95)
        Me.cbUniqueEPC.Name = "cbUniqueEPC"
        Me.cbUniqueEPC.Size = New System.Drawing.Size(84, 17)
        Me.cbUniqueEPC.TabIndex = 13
        Me.cbUniqueEPC.Text = "Unique EPC"
        Me.cbUniqueEPC.UseVisualStyleBackColor = True
        '
        'colRowNum
        '
        Me.colRowNum.Text = "#"
        Me.colRowNum.Width = 40
        '
        'frmMassTagClear
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.cbUniqueEPC)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lsvTagList)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblReaderSN)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblChipId)
        Me.Controls.Add(Me.lblReaderStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblFWVersion)
        Me.Controls.Add(Me.btnMassClear)
        Me.Controls.Add(Me.btnRescanCOMPorts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudTXPower)
        Me.Controls.Add(Me.cboPort)
        Me.Controls.Add(Me.btnConnect)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMassTagClear"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MassTagClear"
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblReaderSN As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblChipId As System.Windows.Forms.Label
    Friend WithEvents lblReaderStatus As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFWVersion As System.Windows.Forms.Label
    Friend WithEvents btnMassClear As System.Windows.Forms.Button
    Friend WithEvents btnRescanCOMPorts As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudTXPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboPort As System.Windows.Forms.ComboBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lsvTagList As System.Windows.Forms.ListView
    Friend WithEvents colTagTID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents colNewTagEPC As System.Windows.Forms.ColumnHeader
    Friend WithEvents cbUniqueEPC As System.Windows.Forms.CheckBox
    Friend WithEvents colRowNum As System.Windows.Forms.ColumnHeader
End Class
