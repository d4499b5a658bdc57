''' <summary>
''' Launcher menu. Every handler follows the same steps: hide the menu, show one tool modally,
''' dispose it, then show the menu again, so only one window is visible at a time.
''' </summary>
Public Class frmMain
    ''' <summary>Keeps the latest log messages for ShowErrorLog.</summary>
    Private Class RecentLogHandler : Inherits RenleTro.LogHandler
        Public ReadOnly Lines As New Queue(Of String)

        Public Sub New()
            MyBase.New(RenleTro.Logger.LogLevel.Verbose)
        End Sub

        Public Overrides Sub Write(level As RenleTro.Logger.LogLevel, time As Date, message As String)
            SyncLock Lines
                Lines.Enqueue(String.Format("{0:HH:mm:ss} [{1}] {2}", time, level, message))
                If Lines.Count > 50 Then Lines.Dequeue()
            End SyncLock
        End Sub
    End Class

    Private Shared ReadOnly mRecentLog As New RecentLogHandler()

    Shared Sub New()
        RenleTro.Logger.AddLogHandler(mRecentLog)
    End Sub

    ''' <summary>Logs for every screen; Shared, so a call from a reader thread creates no second menu.</summary>
    Public Shared Sub Log(Level As RenleTro.Logger.LogLevel, Text As String, ParamArray Args() As Object)
        RenleTro.Logger.Log(Level, Text, Args)
    End Sub

    ''' <summary>Shows the user the latest log messages.</summary>
    Public Shared Sub ShowErrorLog()
        Dim text As String
        SyncLock mRecentLog.Lines
            text = String.Join(Environment.NewLine, mRecentLog.Lines)
        End SyncLock
        MessageBox.Show(text, "Log", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub btnInitialize_Click(sender As Object, e As EventArgs) Handles btnInitialize.Click
        Me.hide
        ' A form shown with ShowDialog is not disposed when it closes, so Using releases the tool
        ' once the dialog returns.
        Using x = New frmInitialize ' this is the form I want to show
            ' ShowDialog blocks until the tool closes.
            x.ShowDialog() ' show it
        End Using
        ' Runs only after the tool has closed and been disposed.
        Me.show
    End Sub

    Private Sub btnTagDuplicate_Click(sender As Object, e As EventArgs) Handles btnTagDuplicate.Click
        Me.hide
        Using x = New frmDuplicate ' this is the form I want to show
            x.ShowDialog() ' show it
        End Using
        Me.show
    End Sub

    Private Sub btnMassTagClear_Click(sender As Object, e As EventArgs) Handles btnMassTagClear.Click
        Me.hide
        Using x = New frmMassTagClear ' this is the form I want to show
            x.ShowDialog() ' show it
        End Using
        Me.show
    End Sub
    Private Sub btnForm1_Click(sender As Object, e As EventArgs) Handles btnForm1.Click
        Me.hide
        Using x = New Form1 ' this is the form I want to show
            x.ShowDialog() ' show it
        End Using
        Me.show
    End Sub


    Private Sub btnfrmSearch_Click(sender As Object, e As EventArgs) Handles btnfrmSearch.Click
        Me.hide
        Using x = New frmSearch ' this is the form I want to show
            x.ShowDialog() ' show it
        End Using
        Me.show
    End Sub


    Private Sub btnFlashFW_Click(sender As Object, e As EventArgs) Handles btnFlashFW.Click
        Me.hide
        Using x = New frmFlashFirmware ' this is the form I want to show
            x.ShowDialog()
        End Using
        Me.show
    End Sub

	Private Sub btnBanjoTags_Click(sender As Object, e As EventArgs) Handles btnBanjoTags.Click
		Me.hide
		Using x = New frmBanjoWrite ' this is the form I want to show
			x.ShowDialog() ' show it
		End Using
		Me.show
	End Sub

	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		Me.hide
		Using x = New frmResetCALVENEXCodes ' this is the form I want to show
            x.ShowDialog() ' show it
        End Using
		Me.show
	End Sub
End Class
