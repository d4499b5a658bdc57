<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tmrCheckForReader = New System.Windows.Forms.Timer(Me.components)
        Me.dgvTagList = New System.Windows.Forms.DataGridView()
        Me.colTagId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRSSI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblReaderStatus = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudTXPower = New System.Windows.Forms.NumericUpDown()
        CType(Me.dgvTagList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrCheckForReader
        '
        Me.tmrCheckForReader.Interval = 1000
        '
        'dgvTagList
        '
        Me.dgvTagList.AllowUserToAddRows = False
        Me.dgvTagList.AllowUserToDeleteRows = False
        Me.dgvTagList.AllowUserToResizeColumns = False
        Me.dgvTagList.AllowUserToResizeRows = False
        Me.dgvTagList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.DarkGray
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTagList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvTagList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTagList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTagId, Me.colRSSI})
        Me.dgvTagList.Location = New System.Drawing.Point(6, 33)
        Me.dgvTagList.Name = "dgvTagList"
        Me.dgvTagList.ReadOnly = True
        Me.dgvTagList.RowHeadersVisible = False
        Me.dgvTagList.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvTagList.RowTemplate.Height = 20
        Me.dgvTagList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTagList.Size = New System.Drawing.Size(789, 280)
        Me.dgvTagList.TabIndex = 1
        '
        'colTagId
        '
        Me.colTagId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colTagId.HeaderText = "TagId"
        Me.colTagId.Name = "colTagId"
        Me.colTagId.ReadOnly = True
        '
        'colRSSI
        '
        Me.colRSSI.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colRSSI.HeaderText = "RSSI"
        Me.colRSSI.Name = "colRSSI"
        Me.colRSSI.ReadOnly = True
        Me.colRSSI.Width = 57
        '
        'lblReaderStatus
        '
        Me.lblReaderStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.lblReaderStatus.BackColor = System.Drawing.Color.Yellow
        Me.lblReaderStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReaderStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReaderStatus.Location = New System.Drawing.Point(644, 3)
        Me.lblReaderStatus.Name = "lblReaderStatus"
        Me.lblReaderStatus.Size = New System.Drawing.Size(147, 20)
        Me.lblReaderStatus.TabIndex = 19
        Me.lblReaderStatus.Text = "Connected!"
        Me.lblReaderStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "TX Power"
        '
        'nudTXPower
        '
        Me.nudTXPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudTXPower.Location = New System.Drawing.Point(65, 2)
        Me.nudTXPower.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudTXPower.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudTXPower.Name = "nudTXPower"
        Me.nudTXPower.Size = New System.Drawing.Size(51, 20)
        Me.nudTXPower.TabIndex = 20
        Me.nudTXPower.Value = New Decimal(New Integer() {22, 0, 0, 0})
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 360)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudTXPower)
        Me.Controls.Add(Me.lblReaderStatus)
        Me.Controls.Add(Me.dgvTagList)
        Me.Name = "frmSearch"
        Me.Text = "frmSearch"
        CType(Me.dgvTagList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTXPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrCheckForReader As System.Windows.Forms.Timer
    Friend WithEvents dgvTagList As System.Windows.Forms.DataGridView
    Friend WithEvents colTagId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRSSI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblReaderStatus As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudTXPower As System.Windows.Forms.NumericUpDown
End Class
