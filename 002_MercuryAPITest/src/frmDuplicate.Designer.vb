<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDuplicate
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblReaderStatus = New System.Windows.Forms.Label()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.lblEPC = New System.Windows.Forms.Label()
        Me.btnWrite = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.tmrFindReader = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblReaderStatus
        '
        Me.lblReaderStatus.Location = New System.Drawing.Point(12, 12)
        Me.lblReaderStatus.Name = "lblReaderStatus"
        Me.lblReaderStatus.Size = New System.Drawing.Size(400, 20)
        Me.lblReaderStatus.Text = "Not Connected"
        '
        'btnRead
        '
        Me.btnRead.Enabled = False
        Me.btnRead.Location = New System.Drawing.Point(12, 40)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(130, 28)
        Me.btnRead.Text = "Read Tag"
        '
        'lblEPC
        '
        Me.lblEPC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEPC.Font = New System.Drawing.Font("Consolas", 10.0!)
        Me.lblEPC.Location = New System.Drawing.Point(150, 44)
        Me.lblEPC.Name = "lblEPC"
        Me.lblEPC.Size = New System.Drawing.Size(262, 22)
        '
        'btnWrite
        '
        Me.btnWrite.Enabled = False
        Me.btnWrite.Location = New System.Drawing.Point(12, 76)
        Me.btnWrite.Name = "btnWrite"
        Me.btnWrite.Size = New System.Drawing.Size(130, 28)
        Me.btnWrite.Text = "Write"
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(150, 80)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(262, 22)
        '
        'frmDuplicate
        '
        Me.ClientSize = New System.Drawing.Size(424, 116)
        Me.Controls.Add(Me.lblReaderStatus)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.lblEPC)
        Me.Controls.Add(Me.btnWrite)
        Me.Controls.Add(Me.lblResult)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDuplicate"
        Me.Text = "Tag Duplicate"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lblReaderStatus As System.Windows.Forms.Label
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents lblEPC As System.Windows.Forms.Label
    Friend WithEvents btnWrite As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents tmrFindReader As System.Windows.Forms.Timer
End Class
