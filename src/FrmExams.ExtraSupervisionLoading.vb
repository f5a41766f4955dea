' When the extra supervision tab is shown, the form may reset the start count date to the earliest
' exam date, realigns extra room rows with the timetable and deletes those that match no timetable
' slot, then reloads the rooms grid and rebuilds the extra supervision grid. CleanSups runs before
' either grid loads, so both read rows already aligned. The dgvRoomsForExams_Changed flag is
' cleared on each show. Hiding either tab while it is set asks the user whether to save; Yes calls
' CmdSaveSups_Click and No clears the flag.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub TabPage12_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage12.VisibleChanged
        If TabPage12.Visible Then
            Me.Cursor = Cursors.WaitCursor

            ' The picker is reset only when allowAutoChangedtpStartCountDate is set. The earliest
            ' ExamDate in the timetable is used, and the server's current date is the fallback
            ' when the timetable is empty.
            If allowAutoChangedtpStartCountDate Then
                Dim sqlstring As String = "SELECT TOP (1) [ExamDate] FROM [tblExams_TimeTable] ORDER BY ExamDate ASC"
                Dim dt As DataTable
                dt = RunSqlAccessR(sqlstring, -10, 0)
                Dim d As Date = GetDateTimeFromSQLServer()
                If dt.Rows.Count > 0 Then d = dt.Rows(0).Item("ExamDate")
                ' The handler is detached around the assignment so that setting the date from code
                ' does not run dtpStartCountDate_ValueChanged. It is attached again right after.
                RemoveHandler dtpStartCountDate.ValueChanged, AddressOf dtpStartCountDate_ValueChanged
                dtpStartCountDate.Value = d
                AddHandler dtpStartCountDate.ValueChanged, AddressOf dtpStartCountDate_ValueChanged
            End If

            dgvRoomsForExams_Changed = False
            CleanSups()
            LoaddgvRoomsPerDate()

            LoaddgvExtraSup()
            Me.Cursor = Cursors.Default
        Else
            ' Yes saves through CmdSaveSups_Click with no sender or event arguments. No clears the
            ' flag, so hiding the tab again does not repeat the prompt.
            If dgvRoomsForExams_Changed Then
                Dim mnReplyPeriod As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine & "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Αποθήκευση")
                If mnReplyPeriod = MsgBoxResult.Yes Then
                    CmdSaveSups_Click(Nothing, Nothing)
                Else
                    dgvRoomsForExams_Changed = False
                End If
            End If
        End If
    End Sub


    Private Sub TabPage7_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage7.VisibleChanged
        If TabPage7.Visible Then
            Me.Cursor = Cursors.WaitCursor
            Me.Cursor = Cursors.Default
        Else
            ' This is the same save prompt as the extra supervision tab and uses the same change
            ' flag.
            If dgvRoomsForExams_Changed Then
                Dim mnReplyPeriod As Microsoft.VisualBasic.MsgBoxResult = MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine & "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Αποθήκευση")
                If mnReplyPeriod = MsgBoxResult.Yes Then
                    CmdSaveSups_Click(Nothing, Nothing)
                Else
                    dgvRoomsForExams_Changed = False
                End If
            End If
        End If
    End Sub

    Private Sub CleanSups()
        ' Each extra room row takes ExamDate and StartTime from the timetable entry with the same
        ' ExamsSubject, so rows follow a subject that was rescheduled.
        Dim sqlstring As String = "UPDATE
    tblExams_ExtraRooms
SET
    tblExams_ExtraRooms.ExamDate = RAN.ExamDate, tblExams_ExtraRooms.StartTime=RAN.StartTime
FROM
    tblExams_ExtraRooms SI
INNER JOIN
    tblExams_TimeTable RAN
ON 
    SI.ExamsSubject = RAN.ExamsSubject"
        RunSqlAccessR(sqlstring, -10, 0)

        ' After that update, any row whose ExamDate and StartTime pair matches no timetable entry
        ' is deleted. For example, a row whose subject is no longer in the timetable keeps its old
        ' slot, and it goes if no entry has that slot.
        sqlstring = "DELETE 
  FROM tblExams_ExtraRooms
  WHERE tblExams_ExtraRoomsID NOT IN (SELECT DISTINCT tblExams_ExtraRoomsID FROM tblExams_ExtraRooms
JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamDate=tblExams_ExtraRooms.ExamDate AND tblExams_TimeTable.StartTime=tblExams_ExtraRooms.StartTime)"
        RunSqlAccessR(sqlstring, -10, 0)

    End Sub

    ''' <summary>
    ''' Φόρτωμα dgvExtraSup
    ''' </summary>
    Private Sub LoaddgvExtraSup()

        'datagridview ComboBoxColumn Αίθουσα
        For i As Integer = 0 To dgvExtraSup.ColumnCount - 1
            ' The upper bound is read once before the loop, and each removal shifts the other
            ' columns down, so removing index 0 that many times clears every column.
            dgvExtraSup.Columns.RemoveAt(0)
        Next

        Dim cmbΑίθουσαColumn = New DataGridViewComboBoxColumn()
        cmbΑίθουσαColumn.DataPropertyName = "Αίθουσα"
        cmbΑίθουσαColumn.HeaderText = "Αίθουσα/Σχολείο"
        cmbΑίθουσαColumn.Name = "Αίθουσα"

        ' The room list starts with rooms already saved in extra room rows that are in neither
        ' tblExtraRooms nor the TimeTable2Use table, so those saved values can still be shown.
        Dim sqlstring As String = "SELECT DISTINCT(ExamRoom) FROM tblExams_ExtraRooms WHERE ExamRoom NOT IN (SELECT DISTINCT(RoomCode) FROM tblExtraRooms) AND ExamRoom NOT IN (SELECT DISTINCT(Room) FROM " & TimeTable2Use & ")"
        Dim dt As DataTable = RunSqlAccessR(sqlstring, -10, 0)
        For Each dr As DataRow In dt.Rows
            cmbΑίθουσαColumn.Items.Add(dr.Item("ExamRoom"))
        Next

        Dim dt1 As DataTable = GetAvailableRooms(Nothing)
        For Each dr As DataRow In dt1.Rows
            ' Rooms from GetAvailableRooms are appended, and blank room names are skipped.
            If dr.Item("Room") <> "" Then cmbΑίθουσαColumn.Items.Add(dr.Item("Room"))
        Next

        dgvExtraSup.Columns.Add(cmbΑίθουσαColumn)

        Dim cmbΣχόλιαColumn = New DataGridViewComboBoxColumn()
        cmbΣχόλιαColumn.DataPropertyName = "Σχόλια"
        cmbΣχόλιαColumn.HeaderText = "Σχόλια"
        cmbΣχόλιαColumn.Name = "Σχόλια"

        Dim dt3 = New DataTable()
        dt3.Columns.Add("Comment", Type.GetType("System.String"))
        ' Only the dictionary values become comment choices; the keys are not used here.
        For Each kvp As KeyValuePair(Of String, String) In ExtraSup
            cmbΣχόλιαColumn.Items.Add(kvp.Value)
        Next

        dgvExtraSup.Columns.Add(cmbΣχόλιαColumn)

        'Ποσότητα
        Dim cmbΠοσότητα = New DataGridViewComboBoxColumn()
        cmbΠοσότητα.DataPropertyName = "Ποσότητα"
        cmbΠοσότητα.HeaderText = "Ποσότητα"
        cmbΠοσότητα.Name = "Ποσότητα"

        Dim dt4 = New DataTable()
        dt4.Columns.Add("Qty", Type.GetType("System.Int32"))
        ' The quantity choices are the integers 1 through 20, bound through a small table.
        For i As Integer = 1 To 20
            Dim r = dt4.NewRow()
            r("Qty") = i
            dt4.Rows.Add(r)
        Next
        cmbΠοσότητα.DataSource = dt4
        cmbΠοσότητα.DisplayMember = "Qty"
        dgvExtraSup.Columns.Add(cmbΠοσότητα)

        dgvExtraSup.Rows.Add()

        Dim cmbΜάθημα = New DataGridViewComboBoxColumn()
        cmbΜάθημα.DataPropertyName = "Μάθημα"
        cmbΜάθημα.HeaderText = "Μάθημα"
        cmbΜάθημα.Name = "Μάθημα"

        ' The subject choices are each distinct subject in the timetable, in sorted order.
        sqlstring = "SELECT DISTINCT([ExamsSubject]) FROM tblExams_TimeTable ORDER BY ExamsSubject"
        dt = RunSqlAccessR(sqlstring, -10, 0)
        For Each dr As DataRow In dt.Rows
            cmbΜάθημα.Items.Add(dr.Item("ExamsSubject"))
        Next
        dgvExtraSup.Columns.Add(cmbΜάθημα)

        dgvExtraSup.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvExtraSup.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

    End Sub

End Class
