' Polls once a second for a USB RFID reader, connects to it, and lists the tags it reads with
' their signal strength. A timer tick that detects a reader stops polling and calls ReaderSearch.
' ReaderSearch builds the reader object, hooks its status and tag events, and starts it. Once
' connected, the status handler adopts the reader's power range and begins continuous reading.
' Events arriving off the UI thread are re-posted with BeginInvoke before they touch controls.
Imports RenleTro.RFID.ThingMagic.C1G2
Public Class frmSearch

    Private m_reader As M5eControl
    ''' <summary>
    ''' Passed to DetectUSBReader and used as the reader's SerialNumber; it is cleared after each
    ''' failed detection, so the label then reads "Not Connected".
    ''' </summary>
    Private m_readerLastname As String = ""
    ''' <summary>
    ''' EPC picked by double-click; while set, the matching row stays selected across refreshes.
    ''' </summary>
    Private m_tagFilter As String = Nothing

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' With no name yet, this shows "Not Connected" in white on red.
        ReaderLastname(False)
        tmrCheckForReader.Interval = 1000
        tmrCheckForReader.Enabled = True
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If m_reader IsNot Nothing Then m_reader.Stop(1000)
    End Sub

    Private Sub ReaderSearch()
        ' Dropping the old reader first detaches its handlers, so a stale instance cannot raise
        ' events into the form.
        If m_reader IsNot Nothing Then
            ReaderDisconnect()
        End If

        m_reader = New M5eControl()
        m_reader.TxPower = CInt(nudTXPower.Value)
        m_reader.SerialNumber = m_readerLastname
        AddHandler m_reader.ConnectionStatusChanged, AddressOf ConnectionStatusChanged
        AddHandler m_reader.RFIDTagsRead, AddressOf tagFound_handler
        m_reader.Start()
    End Sub

    Private Sub ReaderDisconnect()
        If m_reader Is Nothing Then Exit Sub
        RemoveHandler m_reader.RFIDTagsRead, AddressOf tagFound_handler
        RemoveHandler m_reader.ConnectionStatusChanged, AddressOf ConnectionStatusChanged
        m_reader.Stop(500)
        m_reader = Nothing
    End Sub

    Private Sub ConnectionStatusChanged(status As Boolean)
        If InvokeRequired Then
            ' The call returns at once; the body runs later on the UI thread with the same status.
            BeginInvoke(New M5eControl.ConnectionStatusChangedDelegate(AddressOf ConnectionStatusChanged), status)
            Exit Sub
        End If
        ReaderLastname(status)
        If status Then
            ' Changing these limits can clamp the spinner's value, which raises ValueChanged and
            ' sends the clamped power to the reader.
            nudTXPower.Minimum = m_reader.MinTxPower_dBm
            nudTXPower.Maximum = m_reader.MaxTxPower_dBm
            ' An infinite timeout keeps reading until the reader is stopped.
            m_reader.StartReadTag(Threading.Timeout.Infinite)
        End If
    End Sub

    Private Sub tagFound_handler(sender As M5eControl, tags As List(Of RFIDTag))
        If InvokeRequired Then
            BeginInvoke(New M5eControl.RFIDTagsReadDelegate(AddressOf tagFound_handler), sender, tags)
            Exit Sub
        End If
        ' Each batch replaces the grid, so only the latest read is shown.
        dgvTagList.Rows.Clear()
        Dim allowSort = True
        For Each tag As RFIDTag In tags
            Dim index As Integer = -1 'mark that we haven't added this tag.
            index = dgvTagList.Rows.Add(New String() {tag.EPCString, tag.RSSI.ToString})

            ' A match also sets allowSort to False, which only triggers the Refresh after sorting.
            If tag.EPCString = m_tagFilter Then
                dgvTagList.Rows(index).Selected = True
                allowSort = False
            Else
                dgvTagList.Rows(index).Selected = False
            End If
        Next tag

        ' Rows are ordered by RSSI: a row at -40 lands above one at -65.
        dgvTagList.Sort(New RowSortOrderComparer(SortOrder.Descending))

        If Not allowSort Then dgvTagList.Refresh()
    End Sub

    Private Sub tmrCheckForReader_Tick(sender As Object, e As EventArgs) Handles tmrCheckForReader.Tick
        ' Polling is paused during the check and resumes only after a failed detection, so finding
        ' a reader ends polling.
        tmrCheckForReader.Enabled = False
        If M5eControl.DetectUSBReader(m_readerLastname) Then
            ReaderSearch()
            Exit Sub
        End If
        m_readerLastname = Nothing
        tmrCheckForReader.Enabled = True
    End Sub

    Private Sub ReaderLastname(connected As Boolean)
        Dim statusText As String = Nothing
        If String.IsNullOrEmpty(m_readerLastname) Then
            statusText = "Not Connected"
        Else
            statusText = m_readerLastname & If(connected, ": Connected", ": Disconnected")
        End If
        lblReaderStatus.Text = statusText
        ' Connected shows black on green; otherwise white on red.
        lblReaderStatus.ForeColor = If(connected, Color.Black, Color.White)
        lblReaderStatus.BackColor = If(connected, Color.LightGreen, Color.Red)
    End Sub

    Private Sub dgvTagList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTagList.CellDoubleClick
        ' A header cell has row index -1 and names no tag.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            m_tagFilter = CStr(dgvTagList.Rows(e.RowIndex).Cells(0).Value)
        End If
    End Sub

    Private Sub nudTXPower_ValueChanged(sender As Object, e As EventArgs) Handles nudTXPower.ValueChanged
        If m_reader IsNot Nothing Then
            m_reader.TxPower = CInt(nudTXPower.Value)
        End If
    End Sub

    Private Sub dgvTagList_Leave(sender As Object, e As EventArgs) Handles dgvTagList.Leave
        ' Leaving the grid drops the filter, so no row is forced selected afterwards.
        m_tagFilter = Nothing
    End Sub

    Private NotInheritable Class RowSortOrderComparer
        Implements IComparer

        ''' <summary>
        ''' +1 keeps the natural order; -1 reverses it. A SortOrder of None keeps +1.
        ''' </summary>
        Private caseMultiplier As Integer

        Public Sub New(c As SortOrder)
            caseMultiplier = 1

            If c = SortOrder.Ascending Then
                caseMultiplier = 1
            ElseIf c = SortOrder.Descending Then
                caseMultiplier = -1
            End If
        End Sub

        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim l_first As DataGridViewRow = DirectCast(x, DataGridViewRow)
            Dim l_last As DataGridViewRow = DirectCast(y, DataGridViewRow)
            ' Cell 1 holds the RSSI text, which CInt converts. For -40 against -65 the raw result
            ' is 1, and descending turns it into -1.
            Dim firstCount As Integer = CInt(l_first.Cells(1).Value)
            Dim lastCount As Integer = CInt(l_last.Cells(1).Value)
            Dim result = 0

            If firstCount = lastCount Then
                result = 0
            ElseIf firstCount > lastCount Then
                result = 1
            ElseIf firstCount < lastCount Then
                result = -1
            End If

            Return result * caseMultiplier
        End Function
    End Class
End Class
