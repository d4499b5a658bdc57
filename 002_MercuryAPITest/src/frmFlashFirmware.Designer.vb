<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFlashFirmware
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFlashFirmware))
        Me.tmrFindReader = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ReaderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslFW = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnFlashFirmware = New System.Windows.Forms.Button()
        Me.lblRG900 = New System.Windows.Forms.Label()
        Me.lblRG950U = New System.Windows.Forms.Label()
        Me.lblRG950UFwValue = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblRG900FwValue = New System.Windows.Forms.Label()
        Me.lblRG950UMFwValue = New System.Windows.Forms.Label()
        Me.lblRG950UM = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrFindReader
        '
        Me.tmrFindReader.Interval = 1000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReaderStatus, Me.tsslFW})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 155)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(646, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 7
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ReaderStatus
        '
        Me.ReaderStatus.Name = "ReaderStatus"
        Me.ReaderStatus.Size = New System.Drawing.Size(580, 17)
        Me.ReaderStatus.Spring = True
        '
        'tsslFW
        '
        Me.tsslFW.Name = "tsslFW"
        Me.tsslFW.Size = New System.Drawing.Size(51, 17)
        Me.tsslFW.Text = "Firmware"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(4, 126)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(645, 15)
        Me.lblStatus.TabIndex = 6
        Me.lblStatus.Text = "Status: "
        '
        'btnFlashFirmware
        '
        Me.btnFlashFirmware.Enabled = False
        Me.btnFlashFirmware.Location = New System.Drawing.Point(276, 137)
        Me.btnFlashFirmware.Name = "btnFlashFirmware"
        Me.btnFlashFirmware.Size = New System.Drawing.Size(89, 35)
        Me.btnFlashFirmware.TabIndex = 5
        Me.btnFlashFirmware.Text = "Flash Firmware"
        Me.btnFlashFirmware.UseVisualStyleBackColor = True
        '
        'lblRG900
        '
        Me.lblRG900.AutoSize = True
        Me.lblRG900.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG900.Location = New System.Drawing.Point(3, 0)
        Me.lblRG900.Name = "lblRG900"
        Me.lblRG900.Size = New System.Drawing.Size(217, 19)
        Me.lblRG900.TabIndex = 9
        Me.lblRG900.Text = "RG900IA Firmware Version:"
        Me.lblRG900.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRG950U
        '
        Me.lblRG950U.AutoSize = True
        Me.lblRG950U.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG950U.Location = New System.Drawing.Point(3, 19)
        Me.lblRG950U.Name = "lblRG950U"
        Me.lblRG950U.Size = New System.Drawing.Size(217, 19)
        Me.lblRG950U.TabIndex = 10
        Me.lblRG950U.Text = "RG950U Firmware Version:"
        Me.lblRG950U.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRG950UFwValue
        '
        Me.lblRG950UFwValue.AutoSize = True
        Me.lblRG950UFwValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG950UFwValue.Location = New System.Drawing.Point(226, 19)
        Me.lblRG950UFwValue.Name = "lblRG950UFwValue"
        Me.lblRG950UFwValue.Size = New System.Drawing.Size(196, 19)
        Me.lblRG950UFwValue.TabIndex = 11
        Me.lblRG950UFwValue.Text = "0.0.0.0"
        Me.lblRG950UFwValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 222.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG950U, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG900, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG900FwValue, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG950UFwValue, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG950UMFwValue, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRG950UM, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(112, 8)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(425, 57)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'lblRG900FwValue
        '
        Me.lblRG900FwValue.AutoSize = True
        Me.lblRG900FwValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG900FwValue.Location = New System.Drawing.Point(226, 0)
        Me.lblRG900FwValue.Name = "lblRG900FwValue"
        Me.lblRG900FwValue.Size = New System.Drawing.Size(196, 19)
        Me.lblRG900FwValue.TabIndex = 15
        Me.lblRG900FwValue.Text = "0.0.0.0"
        Me.lblRG900FwValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRG950UMFwValue
        '
        Me.lblRG950UMFwValue.AutoSize = True
        Me.lblRG950UMFwValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG950UMFwValue.Location = New System.Drawing.Point(226, 38)
        Me.lblRG950UMFwValue.Name = "lblRG950UMFwValue"
        Me.lblRG950UMFwValue.Size = New System.Drawing.Size(196, 19)
        Me.lblRG950UMFwValue.TabIndex = 14
        Me.lblRG950UMFwValue.Text = "0.0.0.0"
        Me.lblRG950UMFwValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRG950UM
        '
        Me.lblRG950UM.AutoSize = True
        Me.lblRG950UM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRG950UM.Location = New System.Drawing.Point(3, 38)
        Me.lblRG950UM.Name = "lblRG950UM"
        Me.lblRG950UM.Size = New System.Drawing.Size(217, 19)
        Me.lblRG950UM.TabIndex = 13
        Me.lblRG950UM.Text = "RG950UM Firmware Version:"
        Me.lblRG950UM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmFlashFirmware
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(646, 177)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.btnFlashFirmware)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmFlashFirmware"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Flash Firmware"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrFindReader As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ReaderStatus As ToolStripStatusLabel
    Friend WithEvents tsslFW As ToolStripStatusLabel
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnFlashFirmware As Button
    Friend WithEvents lblRG900 As Label
    Friend WithEvents lblRG950U As Label
    Friend WithEvents lblRG950UFwValue As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblRG900FwValue As Label
    Friend WithEvents lblRG950UMFwValue As Label
    Friend WithEvents lblRG950UM As Label
End Class
