<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnInitialize = New System.Windows.Forms.Button()
        Me.btnTagDuplicate = New System.Windows.Forms.Button()
        Me.btnMassTagClear = New System.Windows.Forms.Button()
        Me.btnForm1 = New System.Windows.Forms.Button()
        Me.btnfrmSearch = New System.Windows.Forms.Button()
        Me.btnFlashFW = New System.Windows.Forms.Button()
        Me.btnBanjoTags = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnInitialize
        '
        Me.btnInitialize.BackColor = System.Drawing.Color.Transparent
        Me.btnInitialize.Location = New System.Drawing.Point(74, 165)
        Me.btnInitialize.Name = "btnInitialize"
        Me.btnInitialize.Size = New System.Drawing.Size(104, 23)
        Me.btnInitialize.TabIndex = 4
        Me.btnInitialize.Text = "Initialize"
        Me.btnInitialize.UseVisualStyleBackColor = False
        '
        'btnTagDuplicate
        '
        Me.btnTagDuplicate.BackColor = System.Drawing.Color.Transparent
        Me.btnTagDuplicate.Location = New System.Drawing.Point(74, 194)
        Me.btnTagDuplicate.Name = "btnTagDuplicate"
        Me.btnTagDuplicate.Size = New System.Drawing.Size(104, 23)
        Me.btnTagDuplicate.TabIndex = 5
        Me.btnTagDuplicate.Text = "Tag Duplicate"
        Me.btnTagDuplicate.UseVisualStyleBackColor = False
        '
        'btnMassTagClear
        '
        Me.btnMassTagClear.BackColor = System.Drawing.Color.Transparent
        Me.btnMassTagClear.Location = New System.Drawing.Point(74, 253)
        Me.btnMassTagClear.Name = "btnMassTagClear"
        Me.btnMassTagClear.Size = New System.Drawing.Size(104, 23)
        Me.btnMassTagClear.TabIndex = 7
        Me.btnMassTagClear.Text = "Mass Tag Clear"
        Me.btnMassTagClear.UseVisualStyleBackColor = False
        '
        'btnForm1
        '
        Me.btnForm1.BackColor = System.Drawing.Color.Transparent
        Me.btnForm1.Location = New System.Drawing.Point(74, 136)
        Me.btnForm1.Name = "btnForm1"
        Me.btnForm1.Size = New System.Drawing.Size(104, 23)
        Me.btnForm1.TabIndex = 3
        Me.btnForm1.Text = "Standalone Read"
        Me.btnForm1.UseVisualStyleBackColor = False
        '
        'btnfrmSearch
        '
        Me.btnfrmSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnfrmSearch.Location = New System.Drawing.Point(74, 223)
        Me.btnfrmSearch.Name = "btnfrmSearch"
        Me.btnfrmSearch.Size = New System.Drawing.Size(104, 23)
        Me.btnfrmSearch.TabIndex = 6
        Me.btnfrmSearch.Text = "Search Tag"
        Me.btnfrmSearch.UseVisualStyleBackColor = False
        '
        'btnFlashFW
        '
        Me.btnFlashFW.BackColor = System.Drawing.Color.Transparent
        Me.btnFlashFW.Location = New System.Drawing.Point(74, 282)
        Me.btnFlashFW.Name = "btnFlashFW"
        Me.btnFlashFW.Size = New System.Drawing.Size(104, 23)
        Me.btnFlashFW.TabIndex = 8
        Me.btnFlashFW.Text = "Flash Firmware"
        Me.btnFlashFW.UseVisualStyleBackColor = False
        '
        'btnBanjoTags
        '
        Me.btnBanjoTags.BackColor = System.Drawing.Color.Transparent
        Me.btnBanjoTags.Location = New System.Drawing.Point(74, 311)
        Me.btnBanjoTags.Name = "btnBanjoTags"
        Me.btnBanjoTags.Size = New System.Drawing.Size(104, 23)
        Me.btnBanjoTags.TabIndex = 9
        Me.btnBanjoTags.Text = "BanjoTags"
        Me.btnBanjoTags.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Transparent
        Me.Button1.Location = New System.Drawing.Point(74, 340)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 23)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Reset CALVENEX Code"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(242, 462)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnBanjoTags)
        Me.Controls.Add(Me.btnFlashFW)
        Me.Controls.Add(Me.btnfrmSearch)
        Me.Controls.Add(Me.btnForm1)
        Me.Controls.Add(Me.btnMassTagClear)
        Me.Controls.Add(Me.btnTagDuplicate)
        Me.Controls.Add(Me.btnInitialize)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "Reset CALVENEX Codes MAIN"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnInitialize As System.Windows.Forms.Button
    Friend WithEvents btnTagDuplicate As System.Windows.Forms.Button
    Friend WithEvents btnMassTagClear As System.Windows.Forms.Button
    Friend WithEvents btnForm1 As System.Windows.Forms.Button
    Friend WithEvents btnfrmSearch As System.Windows.Forms.Button
    Friend WithEvents btnFlashFW As System.Windows.Forms.Button
    Friend WithEvents btnBanjoTags As Button
    Friend WithEvents Button1 As Button
End Class
