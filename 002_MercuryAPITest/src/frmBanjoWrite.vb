Imports System.ComponentModel
Imports RenleTro.RFID.ThingMagic
Imports RenleTro.RFID.ThingMagic.C1G2
Imports RenleTro.RFID
Imports RenleTro.RFID.ThingMagic.Basic
Imports RenleTro.RFID.ThingMagic.Util
Imports RenleTro.Banjo
Imports RenleTro
Imports RenleTro.Windows.Forms
Imports App.Holders

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBanjoWrite
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers, including the resource reads and the reader manager, have already run
    ''' when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose call, not during finalization.
            If disposing Then
                ' The container stays Nothing when the designer adds no components that need it,
                ' so it is checked before disposing.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Runs in Finally so the base form is still disposed even if releasing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Public Const GEMINI_UHF_PID As UInt32 = &H403A629UI
    Public Const M6e_DevKit_PID As UInt32 = &H403A62AUI
    ''' <summary>
    ''' A new instance is created with each form; WithEvents lets Handles clauses attach to its
    ''' events.
    ''' </summary>
    Friend WithEvents mRdrMgr As M5eControl = New M5eControl

    Dim _currentTag As RFIDTag = Nothing

    ''' <summary>
    ''' Any nonzero stored value turns the feature on; only zero turns it off.
    ''' </summary>
    Dim _featureEnabled As Boolean = ResourceReader.ReadInt32(3592) <> 0
    Dim _actuator As ACTUATOR128 = Nothing
    ''' <summary>
    ''' CUShort throws OverflowException for values outside 0 to 65535, which makes constructing the
    ''' form fail.
    ''' </summary>
    Dim _configuredLimit As UShort = CUShort(ResourceReader.ReadInt32(3596))
    Private _tagManager As TagManager
    Private _printRun As Banjo_PrintRun
    Dim _printingLevel As PrintingLevel = CType(ResourceReader.ReadInt32(3600), PrintingLevel)
    Dim _currentFilter As ACTUATOR128 = Nothing
    Dim _printerControl As ZebraPrinterControl
    Dim _formValidator As FormValidator

    ''' <summary>
    ''' This is negative so it cannot collide with the states numbered 0 to 3 below.
    ''' </summary>
    Const StateUnknown As Integer = -1

    Const StateIdle As Integer = 0
    Const StateRunning As Integer = 1
    Const StatePaused As Integer = 2
    Const StateDone As Integer = 3

    Dim _messageButtons As MessageBoxButtons
    Dim _messageIcon As MessageBoxIcon
    Dim _messageDefaultButton As MessageBoxDefaultButton
    Dim _messageOptions As MessageBoxOptions
    Dim _dialogResult As DialogResult

End Class
