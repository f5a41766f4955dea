''' <summary>
''' Browses stored SMS messages through three linked grids: delivery dates, then the messages for
''' the chosen date, then the chosen message's text and recipients. Loading fills the date grid, and
''' selecting a date fills the sender grid. Selecting a sender row then loads the text box and the
''' recipient grid, so each refresh cascades down a level. The hidden MessageID column in the sender
''' grid is the key that the lower queries read. Deleting removes recipient rows before message rows
''' for each selected date, then reloads from the top.
''' </summary>
Public Class frmSentSMS

    Private Sub frmSentSMS_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadFormData()
    End Sub
    ''' <summary>
    ''' Also called after a delete to rebuild the date list from scratch.
    ''' </summary>
    Private Sub LoadFormData()
        Me.Cursor = Cursors.WaitCursor
        Dim strSQL As String
        Dim tblDate As DataTable
        Dim tblDate2 As DataTable
        Dim newRow As DataRow

        'Load dates in forms top dgv to show saved sent messages
        strSQL = "SELECT DISTINCT(DateTimeToDeliver) AS Ημερομηνία FROM tblMessage Order By DateTimeToDeliver Desc"
        tblDate = RunSqlAccessR(strSQL, -10, 0)

        ' The copy gives the column a declared DateTime type, so the format string set below
        ' applies to every cell.
        tblDate2 = New DataTable
        tblDate2.Columns.Add("Ημερομηνία", System.Type.GetType("System.DateTime"))
        For Each dtm As DataRow In tblDate.Rows
            newRow = tblDate2.NewRow()
            newRow.Item("Ημερομηνία") = dtm.Item("Ημερομηνία")
            tblDate2.Rows.Add(newRow)
        Next


        dgvDates.DataSource = tblDate2
        ' The time part is hidden, so distinct timestamps on the same day show the same text.
        dgvDates.Columns("Ημερομηνία").DefaultCellStyle.Format = "ddd, dd MMM yyyy"
        'set first line as selected if data exist
        If dgvDates.Rows.Count > 0 Then dgvDates.Rows(0).Cells("Ημερομηνία").Selected = True

        'check if logged user is admin or not
        If UserPrivilages() <> 0 Then
            cmdDeleteSelected.Visible = False
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub dgvDates_SelectionChanged(sender As Object, e As EventArgs) Handles dgvDates.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        ' CurrentCell is Nothing while the grid is empty, so no query runs then.
        If IsNothing(dgvDates.CurrentCell) = False Then
            Dim strSQL As String
            Dim tblSender As DataTable

            ' LEFT limits the preview to 20 characters; dgvSender_SelectionChanged fetches the
            ' full text by MessageID.
            strSQL = "SELECT MessageID, msgSender AS Αποστολέας, LEFT([MessageText],20) AS Κείμενο " & _
                     "FROM tblMessage " & _
                     "WHERE DateTimeToDeliver='" & CDate(dgvDates.CurrentCell.Value).ToString("yyyy/MM/dd HH:mm:ss") & "'"
            tblSender = RunSqlAccessR(strSQL, -10, 0)


            dgvSender.DataSource = tblSender
            If dgvSender.Rows.Count > 0 Then
                ' Selecting a row fires dgvSender_SelectionChanged, so the text and recipients
                ' follow.
                dgvSender.Rows(0).Cells("Κείμενο").Selected = True
                ' MessageID stays in the data source because dgvSender_SelectionChanged reads it
                ' from the current row.
                dgvSender.Columns("MessageID").Visible = False
                dgvSender.Columns("Αποστολέας").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub dgvSender_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSender.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        If IsNothing(dgvSender.CurrentCell) = False Then
            Dim strSQL As String
            Dim tblText As DataTable
            Dim tblRecepients As DataTable

            strSQL = "SELECT MessageText " & _
                     "FROM tblMessage " & _
                     "WHERE MessageID=" & dgvSender.CurrentRow.Cells("MessageID").Value & ""
            tblText = RunSqlAccessR(strSQL, -10, 0)
            ' With no matching row, the previous text stays in the box.
            If tblText.Rows.Count > 0 Then txtMsgText.Text = tblText.Rows(0).Item("MessageText")

            strSQL = "SELECT Recepient AS Παραλήπτης, RecepientPhone AS Τηλέφωνο, RecepientRelation AS Σχέση " &
                     "FROM tblMessageRecepient " &
                     "WHERE MessageID=" & dgvSender.CurrentRow.Cells("MessageID").Value & ""
            tblRecepients = RunSqlAccessR(strSQL, -10, 0)

            dgvRecepients.DataSource = tblRecepients
            If dgvRecepients.Rows.Count > 0 Then
                dgvRecepients.Rows(0).Cells("Παραλήπτης").Selected = True
                dgvRecepients.Columns("Παραλήπτης").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs each time dgvSender_SelectionChanged rebinds this grid, keeping the recipient count in
    ''' the label current.
    ''' </summary>
    Private Sub dgvRecepients_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvRecepients.DataSourceChanged
        If dgvRecepients.RowCount > 0 Then
            Label4.Text = "Παραλήπτες (" & dgvRecepients.RowCount & ")"
        Else
            Label4.Text = "Παραλήπτες"
        End If
    End Sub

    ''' <summary>
    ''' For example, a 42-character message shows "Κείμενο (42 χαρ.)".
    ''' </summary>
    Private Sub txtMsgText_TextChanged(sender As Object, e As EventArgs) Handles txtMsgText.TextChanged
        If txtMsgText.Text.Length > 0 Then
            Label3.Text = "Κείμενο (" & txtMsgText.Text.Length & " χαρ.)"
        Else
            Label3.Text = "Κείμενο"
        End If
    End Sub

    Private Sub cmdDeleteSelected_Click(sender As Object, e As EventArgs) Handles cmdDeleteSelected.Click
        Dim strSQL As String
        If MessageBox.Show("Σίγουρα θέλετε να διαγράψετε τα μηνύματα που στάληκαν στις επιλεγμένες ημερομηνίες;", "Διαγραφή", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            strSQL = ""
            ' Each selected date cell is deleted in turn; dates with no selected cell are
            ' untouched.
            For Each cell As DataGridViewCell In dgvDates.SelectedCells
                Dim selDate As String
                selDate = CDate(cell.Value).ToString("yyyy/MM/dd HH:mm:ss")

                ' Recipients go first because this subquery finds them through tblMessage rows
                ' that the next statement removes.
                strSQL = "DELETE FROM tblMessageRecepient WHERE MessageID IN (SELECT MessageID FROM tblMessage WHERE DateTimeToDeliver='" & selDate & "')"
                RunSqlAccessR(strSQL, -10, 0)

                strSQL = "DELETE FROM tblMessage WHERE DateTimeToDeliver ='" & selDate & "'"
                RunSqlAccessR(strSQL, -10, 0)
            Next
            ' Rebinding the date grid restarts the selection cascade for the new first date.
            LoadFormData()
        Else
            MessageBox.Show("Η διαγραφή ακυρώθηκε", "Διαγραφή", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
