' Saves and edits the exam timetable grid and loads the list of exam dates used by the per-room
' screen. The save handler rebuilds the timetable table from the grid's date columns and copies
' new subjects into the subjects table. The delete, double-click and header-click handlers edit
' the grid's bound DataTable in place through DeleteScheduledExam. The date list feeds
' GetdgvExamsDateSelectedDate, whose two-string array goes to FilldgvStudentsPerRoomPerDate.
' Changes on the rooms grid are tracked by accepting changes after each load and by the
' dgvRooms_Changed flag, which leaving the tab checks.
Imports Melvirel.MyModule
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the whole timetable with the grid's contents: each non-empty cell becomes one row,
    ''' or several when the cell holds names joined by " | ". The date comes from the cell's column
    ''' name.
    ''' </summary>
    Private Sub CmdSaveExamTimeTable_Click(sender As Object, e As EventArgs) Handles cmdSaveExamTimeTable.Click
        Cursor = Cursors.WaitCursor
        Dim StrSql As String
        Dim DtExamsTimeTableSql As DataTable
        Dim DtTimeTable As DataTable = CType(dgvExamTimeTable.DataSource, DataTable)
        StrSql = "SELECT * FROM tblExams_TimeTable"
        ' The old rows are read before the delete so each subject's stored StartTime and EndTime
        ' can be carried into the new rows.
        Dim DtTimeTable_Old As DataTable = CType(RunSqlAccessR(StrSql, -10, 0), DataTable)
        StrSql = "DELETE FROM tblExams_TimeTable"
        RunSqlAccessR(StrSql, -10, 0)
        ' Reseeding to 0 after the delete makes the identity column number the new rows from 1
        ' again.
        StrSql = "DBCC CHECKIDENT(tblExams_TimeTable, RESEED, 0);"
        RunSqlAccessR(StrSql, -10, 0)
        Dim valuesAdded As Boolean = False
        ' One multi-row INSERT is built up below, with a ", " after every tuple.
        StrSql = "INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES "
        If Not IsNothing(DtTimeTable) Then
            For Each column As DataColumn In DtTimeTable.Columns
                For Each row As DataRow In DtTimeTable.Rows
                    If Not IsDBNull(row(column)) Then
                        ' Drops the first four characters of the column name and expects
                        ' day/month/two-digit year. For example, a remainder of 15/06/24 becomes
                        ' 2024/06/15.
                        Dim ExamDate As String = Strings.Right(column.ColumnName, column.ColumnName.Length - 4)
                        Dim arrDate() As String = Split(ExamDate, "/")
                        ExamDate = "20" & arrDate(2) & "/" & arrDate(1) & "/" & arrDate(0)
                        ExamDate = CDate(ExamDate).ToString("yyyy/MM/dd")
                        ' A cell holding several subjects gives every subject the start and end
                        ' time stored for the first name.
                        If InStr(row(column), " | ") <> 0 Then
                            Dim names() As String = Split(row(column), " | ")
                            ' Midnight is kept when the subject had no old row or either time was
                            ' null.
                            Dim st As Date = "00:00"
                            Dim et As Date = "00:00"
                            Dim ExamSubjectRow() As DataRow = DtTimeTable_Old.Select("ExamsSubject='" & names(0).Replace("'", "''") & "'")
                            If ExamSubjectRow.Count > 0 Then
                                If Not IsDBNull(ExamSubjectRow(0)("StartTime")) AndAlso Not IsDBNull(ExamSubjectRow(0)("EndTime")) Then
                                    st = CDate(ExamSubjectRow(0)("StartTime"))
                                    et = CDate(ExamSubjectRow(0)("EndTime"))
                                End If
                            End If
                            For Each name As String In names
                                StrSql = StrSql & "('" & name.Replace("'", "''") & "', '" & ExamDate & "', '" & st & "', '" & et & "'), "
                                ' Also moves the subject's extra-room bookings to the new date,
                                ' one UPDATE per subject.
                                Dim strUp As String = "UPDATE tblExams_ExtraRooms SET ExamDate = '" & ExamDate & "' WHERE ExamsSubject = '" & name.Replace("'", "''") & "'"
                                RunSqlAccessR(strUp, -10, 0)
                            Next
                        Else
                            Dim st As Date = "00:00"
                            Dim et As Date = "00:00"
                            Dim ExamSubjectRow() As DataRow = DtTimeTable_Old.Select("ExamsSubject='" & CStr(row(column)).Replace("'", "''") & "'")
                            If ExamSubjectRow.Count > 0 Then
                                If Not IsDBNull(ExamSubjectRow(0)("StartTime")) AndAlso Not IsDBNull(ExamSubjectRow(0)("EndTime")) Then
                                    st = CDate(ExamSubjectRow(0)("StartTime"))
                                    et = CDate(ExamSubjectRow(0)("EndTime"))
                                End If
                            End If
                            StrSql = StrSql & "('" & CStr(row(column)).Replace("'", "''") & "', '" & ExamDate & "', '" & st & "', '" & et & "'), "
                            Dim strUp As String = "UPDATE tblExams_ExtraRooms SET ExamDate = '" & ExamDate & "' WHERE ExamsSubject = '" & CStr(row(column)).Replace("'", "''") & "'"
                            RunSqlAccessR(strUp, -10, 0)
                        End If
                        valuesAdded = True
                    End If
                Next
            Next
        End If
        ' With no filled cells nothing is inserted, so the table stays empty after the delete.
        If valuesAdded = True Then
            ' Cuts off the trailing ", " left by the last tuple.
            StrSql = Strings.Left(StrSql, StrSql.Length - 2)
            DtExamsTimeTableSql = CType(RunSqlAccessR(StrSql, -10, 0), DataTable)
        End If
        LoadExamTimeTable()
        ' Marks the reloaded grid data as unchanged.
        If Not IsNothing(dgvExamTimeTable.DataSource) Then dgvExamTimeTable.DataSource.AcceptChanges()
        ' Subjects that are now scheduled but not yet in tblExams_Subjects are added with an empty
        ' ExamsSubjectOMP, Separate = 1 and the timetable's times.
        StrSql = "INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime)" & vbCrLf &
            "SELECT ExamsSubject, '', 1, StartTime, EndTime" & vbCrLf &
            "  FROM tblExams_TimeTable" & vbCrLf &
            "  WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_Subjects)"
        RunSqlAccessR(StrSql, -10, 0)
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", vbInformation, "Αποθήκευση")
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs only after the user confirms. It clears the timetable table and reseeds its identity,
    ''' then re-runs the tab's visibility handler to refresh the screen.
    ''' </summary>
    Private Sub CmdTimeTable_DeleteAll_Click(sender As Object, e As EventArgs) Handles cmdTimeTable_DeleteAll.Click
        Cursor = Cursors.WaitCursor
        If MsgBox("Έχετε επιλέξει να διαγράψετε το πρόγραμμα εξετάσεων και κατά συνέπεια όλα τα δεδομένα στις επόμενες οθόνες και να ξεκινήσετε από την αρχή." & vbCrLf &
                  "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", vbYesNo + vbInformation, "Διαγραφή") = vbNo Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Dim StrSql = "DELETE FROM tblExams_TimeTable"
        RunSqlAccessR(StrSql, -10, 0)
        StrSql = "DBCC CHECKIDENT(tblExams_TimeTable, RESEED, 0);"
        RunSqlAccessR(StrSql, -10, 0)
        TabPage2_VisibleChanged(Nothing, Nothing)
        MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία", vbInformation, "Διαγραφή")
        Cursor = Cursors.Default
    End Sub
    Private Sub ChkShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAll.CheckedChanged
        Cursor = Cursors.WaitCursor
        LoadExamSubjects()
        Cursor = Cursors.Default
    End Sub
    Private Sub DgvExamTimeTable_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvExamTimeTable.CellDoubleClick
        Cursor = Cursors.WaitCursor
        ' Header cells (row -1) and row-header cells (column -1) are ignored.
        If Not e.ColumnIndex = -1 And Not e.RowIndex = -1 Then
            DeleteScheduledExam(e.ColumnIndex, e.RowIndex)
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Removes one cell from a date column by moving every cell below it up one row. It then drops
    ''' the column if it is empty, drops the last row if every column is empty there, rebinds the
    ''' grid and refreshes the subject list and totals. For example, a column holding A, B, C with
    ''' row 0 deleted becomes B, C, empty.
    ''' </summary>
    Private Sub DeleteScheduledExam(ColumnIndex As Integer, RowIndex As Integer)
        Dim DtTimeTableRows As DataTable = CType(dgvExamTimeTable.DataSource, DataTable)
        If RowIndex = DtTimeTableRows.Rows.Count - 1 Then
            DtTimeTableRows.Rows(RowIndex).Item(ColumnIndex) = Nothing
        Else
            For nn = RowIndex To DtTimeTableRows.Rows.Count - 2
                DtTimeTableRows.Rows(nn).Item(ColumnIndex) = DtTimeTableRows.Rows(nn + 1).Item(ColumnIndex)
            Next
            DtTimeTableRows.Rows(DtTimeTableRows.Rows.Count - 1).Item(ColumnIndex) = Nothing
        End If

        ' A column with no value left in any row is removed.
        Dim no_exams_on_date As Boolean = True
        For r As Integer = 0 To DtTimeTableRows.Rows.Count - 1
            If Not IsDBNull(DtTimeTableRows.Rows(r).Item(ColumnIndex)) Then
                no_exams_on_date = False
            End If
        Next
        If no_exams_on_date = True Then
            DtTimeTableRows.Columns.RemoveAt(ColumnIndex)
        End If
        ' Only the last row is checked, because the shifting only empties cells from the bottom.
        Dim full_null_row As Boolean = True
        For n As Integer = 0 To DtTimeTableRows.Columns.Count - 1
            If Not IsDBNull(DtTimeTableRows.Rows(DtTimeTableRows.Rows.Count - 1).Item(n)) Then
                full_null_row = False
            End If
        Next
        If full_null_row = True Then
            DtTimeTableRows.Rows.RemoveAt(DtTimeTableRows.Rows.Count - 1)
        End If
        ' Setting the source to Nothing first makes the grid rebind to the same table object.
        dgvExamTimeTable.DataSource = Nothing
        dgvExamTimeTable.DataSource = DtTimeTableRows
        LoadExamSubjects()
        CalculateTimeTableTotals()
    End Sub
    Private Sub DgvExamTimeTable_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvExamTimeTable.CellClick
        Cursor = Cursors.WaitCursor
        ' Clicking a date column header returns every subject in that column.
        If e.RowIndex = -1 AndAlso e.ColumnIndex <> -1 Then
            Dim n As Integer = 0
            ' Counts the filled cells from the top down to the first null one. The count is fixed
            ' before the loop because each deletion moves the next subject into row 0.
            Do While n <= dgvExamTimeTable.RowCount - 1
                If IsDBNull(dgvExamTimeTable.Item(e.ColumnIndex, n).Value) = True Then Exit Do
                n += 1
            Loop
            For RowIndex = 1 To n
                ' Always takes row 0, which the previous DeleteScheduledExam call has refilled.
                AddToExamTimeTable(dgvExamTimeTable.Item(e.ColumnIndex, 0).Value, dtExamDate.Value, True)
                DeleteScheduledExam(e.ColumnIndex, 0)
            Next
        End If
        Cursor = Cursors.Default
    End Sub
    Private Sub DgvExamTimeTable_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvExamTimeTable.Scroll
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            ' Keeps the totals grid lined up with the timetable while it scrolls sideways.
            dgvTimeTableTotals.HorizontalScrollingOffset = e.NewValue
        End If
    End Sub
    Private Sub TabPage3_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage3.VisibleChanged
        If TabPage3.Visible = True Then
            Cursor = Cursors.WaitCursor
            LoadExamDates()
            ' Accepting changes right after loading means GetChanges on leaving the tab only
            ' reports edits made on this tab.
            If Not IsNothing(dgvStudentsPerRoom.DataSource) Then
                dgvStudentsPerRoom.DataSource.AcceptChanges()
                AddColorToFacilities()
            End If
            dgvRooms_Changed = False
            Cursor = Cursors.Default
        Else
            If Not IsNothing(dgvStudentsPerRoom.DataSource) Then
                ' Leaving the tab asks to save in two cases: when any row of the rooms grid is
                ' modified, and when dgvRooms_Changed is set. Declining the second prompt clears
                ' the flag.
                Dim dt_chng As DataTable = dgvStudentsPerRoom.DataSource.GetChanges(DataRowState.Modified)
                If Not IsNothing(dt_chng) Then
                    If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbCrLf &
                              "Θέλετε να αποθηκεύσετε τις αλλαγές;", vbYesNo + vbInformation, "Αποθήκευση") = vbYes Then
                        CmdSaveRooms_Click(Nothing, Nothing)
                    End If
                End If
            End If
            If dgvRooms_Changed = True Then
                If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbCrLf &
                              "Θέλετε να αποθηκεύσετε τις αλλαγές;", vbYesNo + vbInformation, "Αποθήκευση") = vbYes Then
                    CmdSaveRooms_Click(Nothing, Nothing)
                Else
                    dgvRooms_Changed = False
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists each distinct date and start time. A time set on the subject is used first, otherwise
    ''' the one in the timetable. The RIGHT JOIN keeps scheduled subjects that have no row in
    ''' tblExams_Subjects.
    ''' </summary>
    Private Sub LoadExamDates()
        ' Copying into DateTime columns lets the "ddd dd/MM/yy" and "HH:mm" formats below apply.
        Dim dgt As New DataTable
        dgt.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
        dgt.Columns.Add("Ώρα Έναρξης", Type.GetType("System.DateTime"))
        Dim StrSql As String = "SELECT DISTINCT ExamDate AS Ημερομηνία, ISNULL(tblExams_Subjects.StartTime,tblExams_TimeTable.StartTime) AS [Ώρα Έναρξης] FROM tblExams_Subjects RIGHT JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject  ORDER BY ExamDate, [Ώρα Έναρξης]"
        Dim dt As DataTable = CType(RunSqlAccessR(StrSql, -10, 0), DataTable)
        For Each row As DataRow In dt.Rows
            Dim myRow As DataRow = dgt.NewRow
            myRow("Ημερομηνία") = row("Ημερομηνία")
            myRow("Ώρα Έναρξης") = row("Ώρα Έναρξης")
            dgt.Rows.Add(myRow)
        Next
        dgvExamDates.DataSource = dgt
        dgvExamDates.Columns("Ημερομηνία").DefaultCellStyle.Format = "ddd dd/MM/yy"
        dgvExamDates.Columns("Ώρα Έναρξης").DefaultCellStyle.Format = "HH:mm"
        dgvExamDates.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' Only row 0 is checked here; the selection handler checks whichever row the user picks.
        If dgvExamDates.RowCount > 0 Then
            If IsDBNull(dgvExamDates.Item(1, 0).Value) Then
                MsgBox("Δεν έχει οριστεί ώρα έναρξης σε ένα ή περισσότερα μαθήματα." & vbCrLf &
                       "Παρακαλώ διορθώστε.", vbInformation, "Λάθος Δεδομένα")
                Exit Sub
            End If
        End If
        If dgvExamDates.RowCount > 0 Then
            ' The first date is loaded into the rooms grid by default.
            FilldgvStudentsPerRoomPerDate(GetdgvExamsDateSelectedDate(0))
        End If
    End Sub
    Private Sub DgvExamDates_SelectionChanged(sender As Object, e As EventArgs) Handles dgvExamDates.SelectionChanged
        ' Changing the date discards the pending room changes held for the previous date.
        If Not ExamRoomChanges Is Nothing Then ExamRoomChanges.Clear()
        If IsNothing(dgvExamDates.CurrentRow) Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim dgt As DataTable = CType(dgvExamDates.DataSource, DataTable)
        Dim SelectedIndex As Integer = dgvExamDates.CurrentRow.Index
        If IsDBNull(dgvExamDates.Item(1, SelectedIndex).Value) Then
            MsgBox("Δεν έχει οριστεί ώρα έναρξης σε ένα ή περισσότερα μαθήματα." & vbCrLf &
                   "Παρακαλώ διορθώστε.", vbInformation, "Λάθος Δεδομένα")
            Cursor = Cursors.Default
            Exit Sub
        End If
        FilldgvStudentsPerRoomPerDate(GetdgvExamsDateSelectedDate(SelectedIndex))
        ' As on tab entry, the fresh load is marked unchanged and the change flag is reset.
        dgvStudentsPerRoom.DataSource.AcceptChanges()
        AddColorToFacilities()
        dgvRooms_Changed = False
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Returns an Object that is really a two-string array: the date as yyyy/MM/dd and the start
    ''' time as HH:mm. For 15 June 2024 at 09:30 it gives {"2024/06/15", "09:30"}.
    ''' </summary>
    Private Function GetdgvExamsDateSelectedDate(RowIndex As Integer) As Object
        Dim dgt As DataTable = CType(dgvExamDates.DataSource, DataTable)
        Dim tmp_time As Date = dgvExamDates.Item(1, RowIndex).Value
        ' The date cell is turned into a string and parsed back with the pattern in format, so
        ' that pattern must match how the string reads.
        Dim tmp_date As String = dgvExamDates.Item(0, RowIndex).Value
        Dim tmp_date_greek As Date = Date.ParseExact(tmp_date, format, CultureInfo.InvariantCulture, DateTimeStyles.None)
        Dim tmp_date_db As String = tmp_date_greek.ToString("yyyy/MM/dd")
        Dim tmp_time_db As String = tmp_time.ToString("HH:mm")
        Dim mydate() As String = {tmp_date_db, tmp_time_db}
        Return mydate
    End Function

End Class
