' Adds selected absent students to a B series of exams, backs up and restores exam data through
' XML files, tracks room renames in the rooms grid and clears teacher availability. The B series
' handler finds the latest date of the type 7 or 8 exams. For each selected student and each
' subject listed in that row, it writes student, official-name, timetable and subject rows under
' the subject name with " - Β Σειρά" appended. Before each insert it checks in-memory copies of
' the tables so that rows already there are not added again. Backup and restore wrap file dialogs
' around BackupTablesToXml and RestoreTablesFromXml, and the restore menu closes the form once a
' restore has run. The two rooms grid handlers share old_room and ExamRoomChanges: CellBeginEdit
' finds which original room the edited cell belongs to, and CellEndEdit stores the new name
' against it.
Partial Public Class FrmExams
    Inherits Form

#Region "Form01"

    ''' <summary>
    ''' Subjects whose original name has no timetable row are skipped without notice, and the
    ''' success message still appears at the end.
    ''' </summary>
    Private Sub btnAbsentStudentsAddBSeira_Click(sender As Object, e As EventArgs) Handles btnAbsentStudentsAddBSeira.Click
        Dim result As DialogResult = MessageBox.Show("Θα προσθέσετε σε Β σειρά τους επιλεγμένους μαθητές. Σίγουρα θέλετε να προχωρήσετε;",
                  "Επιβεβαίωση",
                  MessageBoxButtons.YesNo,
                  MessageBoxIcon.Question)
        If result = DialogResult.No Then Exit Sub

        ' Every B series date is placed after the latest date among exams whose subject has
        ' ExamType 7 or 8. With no such exam (no row, or a NULL max) there is no such date, so the
        ' handler stops here.
        Dim strSql As String = "SELECT max(ExamDate) AS ExamFinalDate FROM tblExams_TimeTable JOIN tblExams_SubjectOfficialName ON tblExams_SubjectOfficialName.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE (ExamType=7 OR ExamType=8)"
        Dim dt As DataTable = RunSqlAccessR(strSql, -10, 0)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("ExamFinalDate")) Then
            result = MessageBox.Show("Δεν υπάρχουν αρκετά δεδομένα για να συνεχίσει η δημιουργία Β σειράς.",
                  "Ακύρωση",
                  MessageBoxButtons.OK,
                  MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim ExamBSeiraStartDate As Date = dt.Rows(0)("ExamFinalDate")

        If dgvAbscentAll.SelectedCells.Count > 0 Then

            strSql = "SELECT * FROM tblExams_AbscentStudents"
            Dim dt_missings As DataTable = RunSqlAccessR(strSql, -10, 0)
            ' The LINQ queries inside the loop read tblExams_TimeTable_ and tblExams_Subjects_, so
            ' these copies must be taken before the loop starts.
            CopyTabletblExams_TimeTable_()
            CopyTabletblExams_Subjects_()

            ' Selection is made by cell. The HashSet folds several selected cells of one grid row
            ' into a single row, so each student is handled once per click.
            Dim selectedRows As New HashSet(Of DataGridViewRow)
            For Each cell As DataGridViewCell In dgvAbscentAll.SelectedCells
                selectedRows.Add(dgvAbscentAll.Rows(cell.RowIndex))
            Next

            For Each row As DataGridViewRow In selectedRows
                Dim AM As String = row.Cells.Item("ΑΜ").Value.ToString
                Dim ExamsSubject As String = row.Cells.Item("ExamsSubject").Value.ToString
                '-------------------------------------------------------------------------------
                'check if many exams are here
                Dim EXAMS As List(Of String) = ExamsSubject.Split(New String() {" | "}, StringSplitOptions.None).ToList
                ' One grid cell can hold several subjects joined by " | ", and each one gets its
                ' own pass. For example, "Maths | Physics" gives two passes for the same student.
                For i As Integer = 0 To EXAMS.Count - 1

                    ExamsSubject = EXAMS(i)

                    Dim sql_rows_TimeTable As List(Of DataRow) =
                        (
                                   From sql In tblExams_TimeTable_
                               Where sql.Field(Of String)("ExamsSubject") = ExamsSubject
                               Select sql
                        ).ToList()
                    Dim sql_rows_Subjects As List(Of DataRow) =
                        (
                                   From sql In tblExams_Subjects_
                               Where sql.Field(Of String)("ExamsSubject") = ExamsSubject
                               Select sql
                        ).ToList()

                    ' Without a timetable row for the original subject there is no date or time to
                    ' copy, so nothing at all is written for that subject.
                    If sql_rows_TimeTable.Count > 0 Then

                        Dim ExamDateOld As String = sql_rows_TimeTable.FirstOrDefault().Item("ExamDate")
                        Dim StartTimeOld As String = sql_rows_TimeTable.FirstOrDefault().Item("StartTime")
                        Dim EndTimeOld As String = sql_rows_TimeTable.FirstOrDefault().Item("EndTime")

                        ' These stay empty strings when the subject table has no row for the
                        ' original subject, and are then inserted as empty text.
                        Dim ExamsSubjectOMP As String = ""
                        Dim Separate As String = ""
                        If sql_rows_Subjects.Count > 0 Then
                            ExamsSubjectOMP = sql_rows_Subjects.FirstOrDefault().Item("ExamsSubjectOMP")
                            Separate = sql_rows_Subjects.FirstOrDefault().Item("Separate")
                        End If
                        ' All B series rows in the four tables are keyed by this derived name, and
                        ' the existence checks below search for the same name.
                        Dim ExamsSubject_added As String = ExamsSubject & " - Β Σειρά"

                        'same day of week after the last exam
                        Dim nextDayOfWeek As String = CInt(CDate(ExamDateOld).DayOfWeek)
                        ' The search starts one day after the latest type 7/8 exam date and moves
                        ' forward until the weekday matches the original exam, so the result falls
                        ' 1 to 7 days after that date. Example: the last exam is on a Friday and
                        ' the original exam was on a Monday, so Saturday, Sunday, Monday gives 3
                        ' days. An original exam on a Friday gives the next Friday, 7 days later.
                        Dim daysFromtoday As Integer = 1
                        Dim tempDate As Date = ExamBSeiraStartDate.AddDays(daysFromtoday)
                        While nextDayOfWeek <> CInt(tempDate.DayOfWeek)
                            daysFromtoday += 1
                            tempDate = ExamBSeiraStartDate.AddDays(daysFromtoday)
                        End While
                        Dim ExamDate As String = tempDate.ToString("yyyy/MM/dd")

                        'SELECT TYPE OF EXAM
                        CopyTabletblExams_SubjectOfficialName_()
                        ' The official-name row of the original subject supplies the school type,
                        ' code, official name and type that are copied to the B series name.
                        Dim sql_rows_Official As List(Of DataRow) =
                            (
                                                                From sql In tblExams_SubjectOfficialName_
                                                                Where sql.Field(Of String)("ExamsSubject") = ExamsSubject
                                                                Select sql
                         ).ToList()
                        Dim SchoolType As String = ""
                        Dim SubjectCode As String = ""
                        Dim SubjectOfficial As String = ""
                        Dim ExamType As String = ""
                        Dim ExamType_ToInsert As String = ""
                        If sql_rows_Official.Count > 0 Then
                            SchoolType = sql_rows_Official.FirstOrDefault().Item("SchoolType")
                            SubjectCode = sql_rows_Official.FirstOrDefault().Item("SubjectCode")
                            SubjectOfficial = sql_rows_Official.FirstOrDefault().Item("SubjectOfficial")
                            ExamType = sql_rows_Official.FirstOrDefault().Item("ExamType")
                            ' ExamType 7 becomes 9 and 8 becomes 10. Any other type, or a missing
                            ' official-name row, leaves ExamType_ToInsert empty, and it is then
                            ' written as NULL.
                            If ExamType = 7 Then ExamType_ToInsert = 9
                            If ExamType = 8 Then ExamType_ToInsert = 10
                        End If

                        ' This copy is taken inside the loop, right before the two checks that
                        ' read it.
                        CopyTabletblExams_Students_()
                        Dim students_rows As Integer = ( _
                         From es In tblExams_Students_ _
                                        Where es.Field(Of String)("ExamsSubject") = ExamsSubject _
                                        Select es).Count

                        ' The student is enrolled in the B series subject only when the original
                        ' subject has fewer than 10 student rows. At 10 or more the enrolment is
                        ' skipped, but the name, timetable and subject rows below are still
                        ' created.
                        If students_rows < 10 Then
                            ' rows is a Boolean here. Comparing it to 0 below is true only when no
                            ' row exists yet for this student and the B series subject in the copy
                            ' loaded just above.
                            Dim rows = (From es In tblExams_Students_
                                                            Where es.Field(Of String)("ExamsSubject") = ExamsSubject_added AndAlso es("AM").ToString() = AM
                                                            Select es).Count > 0
                            If rows = 0 Then
                                ' New student rows get facilities 1 and an empty ExamRoom and
                                ' Supervisor; single quotes in the text values are doubled for the
                                ' SQL literal.
                                strSql = "INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES ('" & Replace(AM, "'", "''") & "','" & Replace(ExamsSubject_added, "'", "''") & "',1,'','')"
                                Call RunSqlAccessR(strSql, -10, 0)
                            End If
                        End If

                        Dim rowsSo = (From so In tblExams_SubjectOfficialName_
                                                            Where so.Field(Of String)("ExamsSubject") = ExamsSubject_added
                                                            Select so).Count > 0
                        ' The B series name row copies the subject's own; with none there is nothing to copy.
                        If rowsSo = 0 AndAlso sql_rows_Official.Count > 0 Then
                            ' SchoolType goes in without quotes, as a number, or as NULL when it
                            ' is empty.
                            strSql = "INSERT INTO tblExams_SubjectOfficialName (SchoolType, ExamsSubject, SubjectCode, SubjectOfficial, ExamType) VALUES (" & If(SchoolType = "", "NULL", SchoolType) & ",'" & Replace(ExamsSubject_added, "'", "''") & "','" & Replace(SubjectCode, "'", "''") & "','" & Replace(SubjectOfficial, "'", "''") & "'," & If(ExamType_ToInsert = "", "NULL", ExamType_ToInsert) & ")"
                            Call RunSqlAccessR(strSql, -10, 0)
                        End If

                        ' The copy is taken again right before the check, so the timetable insert
                        ' runs only when that copy has no row for the B series name.
                        CopyTabletblExams_TimeTable_()
                        Dim rowsTt = (From tt In tblExams_TimeTable_
                                                            Where tt.Field(Of String)("ExamsSubject") = ExamsSubject_added
                                                            Select tt).Count > 0
                        If rowsTt = 0 Then
                            ' The B series entry keeps the original start and end times; only the
                            ' date is new.
                            strSql = "INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES ('" & Replace(ExamsSubject_added, "'", "''") & "','" & ExamDate & "','" & Replace(StartTimeOld, "'", "''") & "','" & Replace(EndTimeOld, "'", "''") & "')"
                            Call RunSqlAccessR(strSql, -10, 0)
                        End If

                        ' Like the timetable, this copy is taken again just before the existence
                        ' check on the B series name.
                        CopyTabletblExams_Subjects_()
                        Dim rowsTb = (From tt In tblExams_Subjects_
                                                            Where tt.Field(Of String)("ExamsSubject") = ExamsSubject_added
                                                            Select tt).Count > 0
                        If rowsTb = 0 Then
                            ' ExamsSubjectOMP and Separate come from the original subject row, or
                            ' are empty text when that row was missing.
                            strSql = "INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES ('" & Replace(ExamsSubject_added, "'", "''") & "','" & Replace(ExamsSubjectOMP, "'", "''") & "','" & Replace(Separate, "'", "''") & "','" & Replace(StartTimeOld, "'", "''") & "','" & Replace(EndTimeOld, "'", "''") & "')"
                            Call RunSqlAccessR(strSql, -10, 0)
                        End If
                    End If
                Next
            Next
            result = MessageBox.Show("Η προσθήκη μαθητών στη Β Σειρά εξετάσεων ολοκληρώθηκε με επιτυχία.",
                  "Β Σειρά",
                  MessageBoxButtons.OK,
                  MessageBoxIcon.Information)
        Else
            result = MessageBox.Show("Παρακαλώ επιλέξτε εγγραφές για δημιουργία Β Σειράς.",
                  "Καμία Επιλογή",
                  MessageBoxButtons.OK,
                  MessageBoxIcon.Information)
        End If


    End Sub

    ''' <summary>
    ''' Argument 1 picks the exams backup; BackupExams treats 0 as the full database.
    ''' </summary>
    Private Sub mnuExams_BackUp_BackUpExams_Click(sender As Object, e As EventArgs) Handles mnuExams_BackUp_BackUpExams.Click
        BackupExams(1)
    End Sub

    Private Sub mnuExams_BackUp_RestoreExams_Click(sender As Object, e As EventArgs) Handles mnuExams_BackUp_RestoreExams.Click
        ' The form closes only when RestoreExams reports that a restore ran. Answering No or
        ' cancelling the dialog leaves it open.
        If RestoreExams() = True Then Close()

    End Sub

    ''' <summary>
    ''' backUPWhat 0 switches the prompt and the default file name to the full database. Any other
    ''' value keeps the exams wording, and the value is passed unchanged to BackupTablesToXml.
    ''' </summary>
    Public Sub BackupExams(backUPWhat As Integer)
        Dim message As String = "Θέλετε να δημιουργήσετε αντίγραφο ασφαλείας των εξετάσεων;"
        Dim defaultFileName As String = "ExamsBackUp_"
        If backUPWhat = 0 Then
            message = "Θέλετε να δημιουργήσετε αντίγραφο ασφαλείας της βάσης δεδομένων;"
            defaultFileName = "FullDBBackUp_"
        End If

        Dim result As DialogResult = MessageBox.Show(message,
                                                     "Επιβεβαίωση",
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Question)

        If result = DialogResult.No Then Exit Sub

        Using saveFileDialog As New SaveFileDialog()
            saveFileDialog.Title = "Επιλέξτε το αρχείο για αποθήκευση αντιγράφου ασφαλείας"
            saveFileDialog.Filter = "XML Files (*.xml)|*.xml"
            ' The default name adds a timestamp to the minute, for example ExamsBackUp_ followed
            ' by yyyyMMddHHmm. Two backups in the same minute therefore suggest the same name.
            saveFileDialog.FileName = $"{defaultFileName}{DateTime.Now:yyyyMMddHHmm}.xml"

            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim xmlFilePath As String = saveFileDialog.FileName
                BackupTablesToXml(xmlFilePath, backUPWhat)
                MessageBox.Show($"Το αντίγραφο ασφαλείας δημιουργήθηκε με επιτυχία: {xmlFilePath}",
                                "Επιτυχία",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Else
                MessageBox.Show("Η διαδικασία δημιουργίας αντιγράφου ασφαλείας ακυρώθηκε.",
                                "Ακύρωση",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Returns True only after RestoreTablesFromXml has been called for a chosen file. Returns
    ''' False when the user answers No or cancels the file dialog.
    ''' </summary>
    Public Function RestoreExams() As Boolean
        Dim result As DialogResult = MessageBox.Show("Θέλετε να επαναφέρετε τα δεδομένα από ένα αρχείο αντιγράφου ασφαλείας;",
                        "Επιβεβαίωση",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question)

        If result = DialogResult.No Then
            Return False
        End If

        Using openFileDialog As New OpenFileDialog()
            openFileDialog.Title = "Επιλέξτε το αρχείο XML για επαναφορά"
            openFileDialog.Filter = "XML Files (*.xml)|*.xml"

            If openFileDialog.ShowDialog() = DialogResult.OK Then
                Dim xmlFilePath As String = openFileDialog.FileName
                RestoreTablesFromXml(xmlFilePath)
                MessageBox.Show($"Η επαναφορά ολοκληρώθηκε με επιτυχία από το αρχείο: {xmlFilePath}",
                                "Επιτυχία",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Else
                MessageBox.Show("Η διαδικασία επαναφοράς ακυρώθηκε.",
                                "Ακύρωση",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
                Return False
            End If
        End Using
        Return True
    End Function

    '------------------------------------------------------------
#End Region

#Region "Form04"

    ''' <summary>
    ''' ExamRoomChanges maps a room's name from before any editing to its latest edited name.
    ''' old_room carries that key from this handler to CellEndEdit.
    ''' </summary>
    Private Sub dgvRooms_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvRooms.CellBeginEdit
        ' An empty dictionary is also replaced by a new one, not just a missing one.
        If ExamRoomChanges Is Nothing OrElse ExamRoomChanges.Count = 0 Then ExamRoomChanges = New Dictionary(Of String, String)

        old_room = dgvRooms.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        If IsNothing(old_room) Then old_room = ""

        ' When the cell value is already the result of a rename, the key becomes its original
        ' name, so chained edits update one entry. For example, after A is renamed to B, editing B
        ' finds A→B and later sets A→C instead of adding B.
        If ExamRoomChanges.ContainsValue(old_room) Then
            old_room = ExamRoomChanges.FirstOrDefault(Function(x) x.Value = old_room).Key
        Else
            ' The first edit of a room records it as mapped to itself. An empty cell or one
            ' holding Nothing is recorded under "".
            If Not ExamRoomChanges.ContainsKey(old_room) Then ExamRoomChanges.Add(old_room, old_room)
        End If
    End Sub

    Private Sub dgvRooms_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRooms.CellEndEdit
        Dim new_room As String = dgvRooms.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
        ' This only updates the entry that CellBeginEdit created or found; the committed value
        ' replaces the earlier target, so A→B becomes A→C.
        If ExamRoomChanges.ContainsKey(old_room) Then ExamRoomChanges(old_room) = new_room
    End Sub

    Private Sub btnResetTeacherAvailability_Click(sender As Object, e As EventArgs) Handles btnResetTeacherAvailability.Click
        ' Asks for confirmation because the delete below removes every teacher availability row,
        ' with no filter.
        Dim result As MsgBoxResult = MsgBox("Είστε σίγουροι ότι θέλετε να επαναφέρετε τη διαθεσιμότητα των καθηγητών; Όλες οι υπάρχουσες εγγραφές θα διαγραφούν.", MsgBoxStyle.YesNo, "Επιβεβαίωση")

        If result = MsgBoxResult.No Then Exit Sub

        Dim sql As String = "DELETE FROM tblExams_AvailableTeachers"
        Call RunSqlAccessR(sql, -10, 0)
        ' Reloads the grid so it shows the now empty table.
        Call Load_dgvTeacherAvailability()
    End Sub
#End Region

End Class
