<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmResetCALVENEXCodes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResetCALVENEXCodes))
        Me.tmrFindReader = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslFW = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lbStatus = New System.Windows.Forms.ListBox()
        Me.txtStartingSN = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnResetCodes = New System.Windows.Forms.Button()
        Me.pnlResetCode = New System.Windows.Forms.Panel()
        Me.btnRestart = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlResetCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrFindReader
        '
        Me.tmrFindReader.Interval = 1000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReaderStatus, Me.tsslFW})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 503)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(520, 23)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ReaderStatus
        '
        Me.ReaderStatus.Name = "ReaderStatus"
        Me.ReaderStatus.Size = New System.Drawing.Size(209, 18)
        Me.ReaderStatus.Spring = True
        '
        'tsslFW
        '
        Me.tsslFW.Name = "tsslFW"
        Me.tsslFW.Size = New System.Drawing.Size(300, 18)
        Me.tsslFW.Text = "FW"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(283, 9)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 19
        Me.lblStatus.Text = "Status"
        '
        'lbStatus
        '
        Me.lbStatus.FormattingEnabled = True
        Me.lbStatus.ItemHeight = 13
        Me.lbStatus.Location = New System.Drawing.Point(286, 25)
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(228, 472)
        Me.lbStatus.TabIndex = 20
        '
        'txtStartingSN
        '
        Me.txtStartingSN.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStartingSN.Location = New System.Drawing.Point(6, 25)
        Me.txtStartingSN.MaxLength = 5
        Me.txtStartingSN.Name = "txtStartingSN"
        Me.txtStartingSN.Size = New System.Drawing.Size(240, 22)
        Me.txtStartingSN.TabIndex = 22
        Me.txtStartingSN.Text = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 16)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Starting reader serial number"
        '
        'btnResetCodes
        '
        Me.btnResetCodes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnResetCodes.Location = New System.Drawing.Point(6, 53)
        Me.btnResetCodes.Name = "btnResetCodes"
        Me.btnResetCodes.Size = New System.Drawing.Size(240, 30)
        Me.btnResetCodes.TabIndex = 31
        Me.btnResetCodes.Text = "Reset Codes!"
        Me.btnResetCodes.UseVisualStyleBackColor = True
        '
        'pnlResetCode
        '
        Me.pnlResetCode.Controls.Add(Me.btnResetCodes)
        Me.pnlResetCode.Controls.Add(Me.txtStartingSN)
        Me.pnlResetCode.Controls.Add(Me.Label1)
        Me.pnlResetCode.Enabled = False
        Me.pnlResetCode.Location = New System.Drawing.Point(15, 9)
        Me.pnlResetCode.Name = "pnlResetCode"
        Me.pnlResetCode.Size = New System.Drawing.Size(258, 100)
        Me.pnlResetCode.TabIndex = 33
        '
        'btnRestart
        '
        Me.btnRestart.Location = New System.Drawing.Point(15, 161)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(229, 23)
        Me.btnRestart.TabIndex = 32
        Me.btnRestart.Text = "Restart"
        Me.btnRestart.UseVisualStyleBackColor = True
        '
        'frmResetCALVENEXCodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 526)
        Me.Controls.Add(Me.btnRestart)
        Me.Controls.Add(Me.pnlResetCode)
        Me.Controls.Add(Me.lbStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmResetCALVENEXCodes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reset CALVENEX Codes"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlResetCode.ResumeLayout(False)
        Me.pnlResetCode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrFindReader As Timer
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ReaderStatus As ToolStripStatusLabel
    Friend WithEvents tsslFW As ToolStripStatusLabel
    Friend WithEvents lblStatus As Label
    Friend WithEvents lbStatus As ListBox
    Friend WithEvents txtStartingSN As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnResetCodes As Button
    Friend WithEvents pnlResetCode As Panel
    Friend WithEvents btnRestart As Button
End Class
