Imports RenleTro.RFID.ThingMagic

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmInitialize
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

	'Windows Form Designer requires the following procedure
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Private _components As System.ComponentModel.IContainer
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblFWVersion As System.Windows.Forms.Label
    Public WithEvents btnRescanCOMPorts As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents nudTXPower As System.Windows.Forms.NumericUpDown
    Public WithEvents btnIncrement As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblChipId As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblReaderSN As System.Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons inside this group box are mutually exclusive, so only one region can be
    ''' selected at a time.
    ''' </summary>
    Public WithEvents gbOperatingRegion As System.Windows.Forms.GroupBox
    Public WithEvents rbVN As System.Windows.Forms.RadioButton
    Public WithEvents rbPRC As System.Windows.Forms.RadioButton
    Public WithEvents rbFCC As System.Windows.Forms.RadioButton
    Friend WithEvents rbTH As System.Windows.Forms.RadioButton
    Public WithEvents rbEU3Region As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Created with the form and declared WithEvents, so handlers that use a Handles clause on it
    ''' are wired as soon as it exists. Assigning a new instance moves those handlers to the new
    ''' object.
    ''' </summary>
    Public WithEvents mRdrMgr As New M5eControl
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be compared or appended to before
    ''' anything sets it.
    ''' </summary>
    Private _epcText As String = ""
    ''' <summary>
    ''' Read once when the form is constructed, so a later change to the resource value is not seen
    ''' by this instance. Any nonzero value counts as on.
    ''' </summary>
    Private _hasFeature As Boolean = App.Holders.ResourceReader.ReadInt32(6760) <> 0
    Public Const GEMINI_UHF_PID As UInteger = 67348009
    Public Const M6e_DevKit_PID As UInteger = 67348010

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed if disposing the components
        ' throws.
        Try
            ' The components are released only on an explicit Dispose, not when the finalizer
            ' runs.
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
