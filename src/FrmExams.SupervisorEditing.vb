' Lets the user assign, save and clear exam supervisors for the rooms of one exam session. The
' rooms appear in dgvRoomsForExams for the session chosen in dgvRoomsPerDateTime. When the
' supervisor editor opens, the code builds exclusion arrays from the grid and the database, then
' fills the drop-down from GetForeignTeachers and GetAvailableTeachers. Saving writes each grid
' row to tblExams_Students when its extra-room ID is 0, and to tblExams_ExtraRooms otherwise. The
' delete handlers blank or remove supervisors and then reload the grid through
' DgvRoomsPerDateTime_SelectionChanged. All SQL is built by concatenation and run through
' RunSqlAccessR, with single quotes doubled in room, subject and supervisor text.
Imports System.Globalization
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the tblExams_ExtraRooms record behind every row that owns a selected cell, reloads
    ''' the grid, then tries to keep the cursor at the same row position. A row with several
    ''' selected cells sends the same DELETE once per cell.
    ''' </summary>
    Private Sub CmdDeleteSup_Click(sender As Object, e As EventArgs) Handles cmdDeleteSup.Click
        Me.Cursor = Cursors.WaitCursor
        For Each s As DataGridViewCell In dgvRoomsForExams.SelectedCells
            Dim SQLstr As String = "DELETE FROM tblExams_ExtraRooms WHERE tblExams_ExtraRoomsID=" & dgvRoomsForExams.Rows(s.OwningRow.Index).Cells("tblExams_ExtraRoomsID").Value
            RunSqlAccessR(SQLstr, -10, 0)
        Next
        Dim index As Integer = 0
        ' The index is captured before the reload, because the reload rebuilds the rows and resets
        ' CurrentRow.
        If Not IsNothing(dgvRoomsForExams.CurrentRow) Then index = dgvRoomsForExams.CurrentRow.Index
        DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
        ' Example: with 5 rows and the cursor on index 4, deleting one leaves RowCount 4, and 4 <=
        ' 4 moves the index to 3, the new last row.
        If dgvRoomsForExams.RowCount <= index Then index -= 1
        ' If the index fell to -1 or is still out of range, the Else branch falls back to the
        ' first row when any rows remain.
        If index >= 0 And dgvRoomsForExams.Rows.Count > index Then
            dgvRoomsForExams.CurrentCell = dgvRoomsForExams.Item("Αίθουσα", index)
        Else
            If dgvRoomsForExams.Rows.Count > 0 Then dgvRoomsForExams.CurrentCell = dgvRoomsForExams.Item("Αίθουσα", 0)
        End If
        ' Rows with ID 0 come from tblExams_Students rather than tblExams_ExtraRooms, so the
        ' delete button is enabled only when the current row has a non-zero extra-room ID.
        If dgvRoomsForExams.Rows.Count > 0 Then
            cmdDeleteSup.Enabled = dgvRoomsForExams.CurrentRow.Cells("tblExams_ExtraRoomsID").Value <> 0
        Else
            cmdDeleteSup.Enabled = False
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs only when the editor opens on the "Επιτηρητής" column. The item list is rebuilt on
    ''' every open, so it reflects the current grid and database state. DropDown style lets the user
    ''' type a name that is not in the list; dgvRoomsForExams_CellValidating then accepts that text.
    ''' </summary>
    Private Sub DgvRoomsForExams_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvRoomsForExams.EditingControlShowing
        If dgvRoomsForExams.CurrentCell.ColumnIndex = dgvRoomsForExams.Columns("Επιτηρητής").Index Then
            Dim comboBox As ComboBox = CType(e.Control, ComboBox)
            If Not IsDBNull(comboBox) Then comboBox.DropDownStyle = ComboBoxStyle.DropDown
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If combo IsNot Nothing Then
                ' The current text is saved because clearing and refilling Items can change Text;
                ' it is restored at the end.
                Dim CurrentRoom_Supervisor As String = combo.Text
                'get all the teachers that are in the other cells of this column
                Dim PartialSupervisors() As String = Nothing
                ' Collects every non-empty value in every combo-box column other than the editor's
                ' own text. Example: with values "A", "B", "A" and the editor showing "B", the
                ' array holds A and A. Duplicates do no harm, because the array is only used with
                ' Contains.
                For Each col As DataGridViewColumn In dgvRoomsForExams.Columns
                    If col.CellType = GetType(DataGridViewComboBoxCell) Then
                        For Each row As DataGridViewRow In dgvRoomsForExams.Rows
                            If Not IsNothing(row.Cells(col.Index).Value) Then
                                If combo.Text <> row.Cells(col.Index).Value Then
                                    If IsNothing(PartialSupervisors) Then
                                        ' Growth pattern used for every array here: Nothing
                                        ' becomes a one-slot array, otherwise the array grows by
                                        ' one, and the new last slot is then filled.
                                        ReDim PartialSupervisors(0)
                                    Else
                                        ReDim Preserve PartialSupervisors(PartialSupervisors.Length)
                                    End If
                                    PartialSupervisors(PartialSupervisors.Length - 1) = row.Cells(col.Index).Value
                                End If
                            End If
                        Next
                    End If
                Next
                Dim ExamDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
                ' The date cell text must match the form-level format exactly or ParseExact
                ' throws; the SQL then compares dates as yyyy/MM/dd text.
                Dim SqlDate = DateTime.ParseExact(ExamDate, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
                Dim BusySupervisors() As String = Nothing
                'add supervisors in other rooms at the same time period
                Dim StartTime As DateTime = CType(dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value, DateTime)
                ' Selects supervisors on the same date, from both tables, whose StartTime text
                ' does not begin with the session's HH:mm. UNION removes repeated names.
                Dim SQLstr = "SELECT Supervisor FROM tblExams_Students
        JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
        WHERE ExamDate='" & SqlDate.ToString("yyyy/MM/dd") & "' AND StartTime not Like '" & StartTime.ToString("HH:mm") & "%'
        UNION
        SELECT Supervisor FROM tblExams_ExtraRooms
        WHERE ExamDate='" & SqlDate.ToString("yyyy/MM/dd") & "' AND StartTime not Like '" & StartTime.ToString("HH:mm") & "%'"
                Dim dt As DataTable = RunSqlAccessR(SQLstr, -10, 0)
                For Each row As DataRow In dt.Rows
                    If IsNothing(PartialSupervisors) Then
                        ReDim PartialSupervisors(0)
                    Else
                        ReDim Preserve PartialSupervisors(PartialSupervisors.Length)
                    End If
                    ' Every returned value goes into the exclusion array, including empty strings,
                    ' but only non-empty names are also recorded in BusySupervisors.
                    PartialSupervisors(PartialSupervisors.Length - 1) = row("Supervisor")
                    If row("Supervisor") <> "" Then
                        If IsNothing(BusySupervisors) Then
                            ReDim BusySupervisors(0)
                        Else
                            ReDim Preserve BusySupervisors(BusySupervisors.Length)
                        End If
                        BusySupervisors(BusySupervisors.Length - 1) = row("Supervisor")
                    End If
                Next
                Dim UnAvailableTeachers() As String = Nothing
                ' Only rooms whose "Σχόλια" cell holds one of these two values also exclude the
                ' teachers of the students seated in that room.
                Select Case CStr(dgvRoomsForExams.CurrentRow.Cells("Σχόλια").Value)
                    Case "Διευκολύνσεις", "Μεταγραφέας"
                        ' The "Μάθημα" cell holds subjects separated by ", ". Example: "Math,
                        ' O'Neil Lit" is quote-doubled, split into two items and joined with
                        ' "','". The outer quotes in the SQL then yield IN ('Math','O''Neil Lit').
                        Dim Subjects = Split(Replace(dgvRoomsForExams.CurrentRow.Cells("Μάθημα").Value, "'", "''"), ", ")
                        Dim SubjectsS = Join(Subjects, "','")
                        Dim Classroom As String = Replace(dgvRoomsForExams.CurrentRow.Cells("Αίθουσα").Value, "'", "''")
                        Dim allSuccessores = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " WHERE TmSynd IN (SELECT [Class] FROM [Students] WHERE AM IN (SELECT AM FROM tblExams_Students WHERE ExamsSubject IN ('" & SubjectsS & "') AND ExamRoom='" & Classroom & "') 
UNION
SELECT [Choice] AS Class FROM [StudentChoices] JOIN Students on StudentChoices.StudentID=Students.StudentID WHERE AM IN (SELECT AM FROM tblExams_Students WHERE ExamsSubject IN ('" & SubjectsS & "') AND ExamRoom='" & Classroom & "')) AND Subject IN ('" & SubjectsS & "') "
                        ' Teachers of these subjects for the classes (TmSynd) of the room's
                        ' students, reached directly through Students.Class or through
                        ' StudentChoices. Students are matched on the rightmost AM_Length
                        ' characters of AM, and rows with facilities=1 are left out.
                        allSuccessores = "SELECT DISTINCT TeacherName
  FROM [Students] JOIN " & TimeTable2Use & " on Class=TmSynd JOIN tblExams_Students ON RIGHT([Students].AM," & AM_Length & ")=tblExams_Students.AM
  WHERE RIGHT([Students].AM," & AM_Length & ") IN (SELECT AM FROM tblExams_Students WHERE ExamsSubject IN ('" & SubjectsS & "') AND ExamRoom='" & Classroom & "') AND facilities<>1 AND Subject IN ('" & SubjectsS & "')  AND ExamsSubject IN ('" & SubjectsS & "') 

  UNION
  SELECT DISTINCT TeacherName
  FROM [StudentChoices] JOIN Students on StudentChoices.StudentID=Students.StudentID JOIN " & TimeTable2Use & " on Choice=TmSynd JOIN tblExams_Students ON RIGHT([Students].AM," & AM_Length & ")=tblExams_Students.AM
  WHERE RIGHT([Students].AM," & AM_Length & ") IN (SELECT AM FROM tblExams_Students WHERE ExamsSubject IN ('" & SubjectsS & "') AND ExamRoom='" & Classroom & "') AND facilities<>1 AND Subject IN ('" & SubjectsS & "')  AND ExamsSubject IN ('" & SubjectsS & "') "
                        Dim DtAllSuccessors As DataTable = RunSqlAccessR(allSuccessores, -10, 0)
                        'add teachers that have available all Successors for those lessons
                        'add also those teachers that have facilities
                        For Each row As DataRow In DtAllSuccessors.Rows
                            ' A teacher not already excluded is added to both the exclusion array
                            ' and UnAvailableTeachers, so each name enters these arrays at most
                            ' once from this query.
                            If IsNothing(PartialSupervisors) OrElse Not PartialSupervisors.Contains(row("TeacherName")) Then
                                If IsNothing(PartialSupervisors) Then
                                    ReDim PartialSupervisors(0)
                                Else
                                    ReDim Preserve PartialSupervisors(PartialSupervisors.Length)
                                End If
                                PartialSupervisors(PartialSupervisors.Length - 1) = row("TeacherName")
                                If IsNothing(UnAvailableTeachers) Then
                                    ReDim UnAvailableTeachers(0)
                                Else
                                    ReDim Preserve UnAvailableTeachers(UnAvailableTeachers.Length)
                                End If
                                UnAvailableTeachers(UnAvailableTeachers.Length - 1) = row("TeacherName")
                            End If
                        Next
                End Select
                ' Recomputed outside the Select Case so the subject list exists for every "Σχόλια"
                ' value.
                Dim Subjects2 = Split(Replace(dgvRoomsForExams.CurrentRow.Cells("Μάθημα").Value, "'", "''"), ", ")
                Dim SubjectsS2 = Join(Subjects2, "','")

                Dim FreeDatesT() As String = Nothing
                'Add those leassons that are free that day
                SQLstr = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " WHERE Subject IN ('" & SubjectsS2 & "')"
                ' All teachers who teach any of the room's subjects anywhere in the timetable in
                ' use.
                Dim dtF As DataTable = RunSqlAccessR(SQLstr, -10, 0)
                'Add those teachers that don't have a lesson in this period
                For Each row As DataRow In dtF.Rows
                    ' Those not already excluded are excluded now, and they are also passed to
                    ' GetAvailableTeachers through FreeDatesT, unless they are in
                    ' UnAvailableTeachers.
                    If IsNothing(PartialSupervisors) OrElse Not PartialSupervisors.Contains(row("TeacherName")) Then
                        If IsNothing(PartialSupervisors) Then
                            ReDim PartialSupervisors(0)
                        Else
                            ReDim Preserve PartialSupervisors(PartialSupervisors.Length)
                        End If
                        PartialSupervisors(PartialSupervisors.Length - 1) = row("TeacherName")
                        If IsNothing(UnAvailableTeachers) OrElse Not UnAvailableTeachers.Contains(row("TeacherName")) Then
                            If IsNothing(FreeDatesT) Then
                                ReDim FreeDatesT(0)
                            Else
                                ReDim Preserve FreeDatesT(FreeDatesT.Length)
                            End If
                            FreeDatesT(FreeDatesT.Length - 1) = row("TeacherName")
                        End If
                    End If
                Next

                ' Items are cleared before refilling so that names from the previous edit do not
                ' carry over.
                Do While combo.Items.Count > 0
                    combo.Items.RemoveAt(0)
                Loop
                Dim addBlack As Boolean = False
                ' Supervisor names that match no teachers.FullName are listed first, unless
                ' excluded. A blank entry is added after them only if at least one was added,
                ' separating them from the teacher names.
                Dim ForeignTeachers As DataTable = GetForeignTeachers()
                For Each row As DataRow In ForeignTeachers.Rows
                    If IsNothing(PartialSupervisors) OrElse Not PartialSupervisors.Contains(row("Supervisor")) Then
                        comboBox.Items.Add(row("Supervisor"))
                        addBlack = True
                    End If
                Next
                If addBlack Then comboBox.Items.Add("")
                ' Any of the four arrays may still be Nothing here, and the returned table must
                ' have a FullName column.
                Dim AvailableTeachers As DataTable = GetAvailableTeachers(PartialSupervisors, UnAvailableTeachers, BusySupervisors, FreeDatesT)
                For Each addRow As DataRow In AvailableTeachers.Rows
                    comboBox.Items.Add(addRow("FullName"))
                Next
                combo.Text = CurrentRoom_Supervisor
            End If
            ' The changed flag is set as soon as the editor opens, whether or not a value is
            ' edited; CmdSaveSups_Click clears it.
            dgvRoomsForExams_Changed = True
        End If
    End Sub
    ''' <summary>
    ''' A DataGridViewComboBoxCell rejects a value that is not among its items. Typed text is
    ''' therefore inserted at the top of the column's items before the value is committed; empty
    ''' text is never inserted. The cell value is then set directly to the formatted text.
    ''' </summary>
    Private Sub dgvRoomsForExams_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvRoomsForExams.CellValidating
        If Not IsNothing(dgvRoomsForExams.Columns("Επιτηρητής")) Then
            If dgvRoomsForExams.CurrentCell.ColumnIndex = dgvRoomsForExams.Columns("Επιτηρητής").Index Then
                Dim combo As DataGridViewComboBoxColumn = CType(dgvRoomsForExams.Columns.Item(e.ColumnIndex), DataGridViewComboBoxColumn)
                If Not IsDBNull(combo) Then
                    If Not combo.Items.Contains(e.FormattedValue) Then
                        If e.FormattedValue <> "" Then combo.Items.Insert(0, e.FormattedValue)
                    End If
                End If

                Dim cellComboBox As DataGridViewComboBoxCell = CType(dgvRoomsForExams(e.ColumnIndex, e.RowIndex), DataGridViewComboBoxCell)
                cellComboBox.Value = e.FormattedValue
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns one Supervisor column of names used in either table that match no teachers.FullName.
    ''' Empty names are excluded, UNION removes duplicates, and the result is sorted by name.
    ''' </summary>
    Private Function GetForeignTeachers()
        Dim SQLstr = "SELECT DISTINCT [Supervisor]
  FROM [tblExams_Students] WHERE Supervisor NOT IN (SELECT [FullName] FROM [teachers]) AND Supervisor<>''
  UNION
  SELECT DISTINCT [Supervisor] FROM [tblExams_ExtraRooms] WHERE Supervisor NOT IN (SELECT [FullName] FROM [teachers]) AND Supervisor<>''
   
  order by supervisor"
        Dim dt As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        Return dt
    End Function
    ''' <summary>
    ''' For each grid row: ID 0 updates every tblExams_Students row for this date, start time and
    ''' room through an ID subquery; otherwise the single extra-room row is updated. LoaddgvTotals
    ''' then refreshes the totals, and the changed flag is cleared.
    ''' </summary>
    Private Sub CmdSaveSups_Click(sender As Object, e As EventArgs) Handles cmdSaveSups.Click
        Me.Cursor = Cursors.WaitCursor
        ' The session whose rooms are shown: when the unsaved-changes prompt calls this, the
        ' current row of dgvRoomsPerDateTime has already moved to the session clicked.
        Dim ExamDate As String = dgvRoomsForExams_Date
        Dim SqlDate = DateTime.ParseExact(ExamDate, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
        Dim StartTime As DateTime = dgvRoomsForExams_Time
        For Each row As DataGridViewRow In dgvRoomsForExams.Rows
            Dim Room As String = row.Cells("Αίθουσα").Value
            'when selecting a blank cell in combobox it is considered a DBNull value. So we are checking this and replace it with an empty string
            Dim Supervisor As String = If(IsDBNull(row.Cells("Επιτηρητής").Value), "", row.Cells("Επιτηρητής").Value)
            Dim ExtraRoomID As Integer = row.Cells("tblExams_ExtraRoomsID").Value
            If ExtraRoomID = 0 Then
                ' Like 'HH:mm%' matches stored times with extra text; for example "09:00" matches
                ' "09:00:00".
                Dim SQLstr = "SELECT tblExams_StudentsID
                FROM tblExams_Students
                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                WHERE ExamDate='" & SqlDate.ToString("yyyy/MM/dd") & "' AND tblExams_Subjects.StartTime Like '" & StartTime.ToString("HH:mm") & "%' AND ExamRoom='" & Replace(Room, "'", "''") & "'"
                SQLstr = "UPDATE tblExams_Students SET Supervisor = '" & Replace(Supervisor, "'", "''") & "' WHERE tblExams_StudentsID IN (" & SQLstr & ")"
                RunSqlAccessR(SQLstr, -10, 0)
            Else

                Dim SQLstr = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & Replace(Supervisor, "'", "''") & "' WHERE tblExams_ExtraRoomsID =" & ExtraRoomID
                RunSqlAccessR(SQLstr, -10, 0)
            End If

        Next
        LoaddgvTotals(False)
        dgvRoomsForExams_Changed = False
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub CmdDeleteAllSups_Click(sender As Object, e As EventArgs) Handles cmdDeleteAllSups.Click
        Me.Cursor = Cursors.WaitCursor
        ' Answering No restores the cursor and exits with nothing changed. Yes blanks every
        ' supervisor in both tables for every date, then reloads the current session's grid.
        If MsgBox("Έχετε επιλέξει να διαγράψετε ΟΛΕΣ τις επιτηρήσεις για ΟΛΕΣ τις ημερομηνίες." & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            Dim SQLstr = "UPDATE tblExams_Students SET Supervisor=''"
            RunSqlAccessR(SQLstr, -10, 0)
            SQLstr = "UPDATE tblExams_ExtraRooms SET Supervisor=''"
            RunSqlAccessR(SQLstr, -10, 0)
            DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub CmdDeleteSups_Click(sender As Object, e As EventArgs) Handles cmdDeleteSups.Click
        DeleteSupsForSelectedDates()
    End Sub
    ''' <summary>
    ''' Asks two questions: whether to proceed, and whether to remove extra rooms as well. Then, for
    ''' each selected session row, it clears supervisors for every room returned by
    ''' GetRoomsForDateTime. Supervisor is always the constant "", so it needs no quote escaping.
    ''' </summary>
    Private Sub DeleteSupsForSelectedDates()
        Me.Cursor = Cursors.WaitCursor
        If MsgBox("Έχετε επιλέξει να διαγράψετε ΟΛΕΣ τις επιτηρήσεις για τις επιλεγμένες ημερομηνίες." & vbCrLf & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim DeleteAddSups As Boolean = False
        If MsgBox("Θέλετε να διαγραφούν και οι επιπρόσθετες επιτηρήσεις όπως Αναπληρώσεις, Διευκολύνσεις κλπ;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή Επιπρόσθετων") = MsgBoxResult.Yes Then DeleteAddSups = True
        For Each row As DataGridViewRow In dgvRoomsPerDateTime.SelectedRows
            Dim ExamDate As String = row.Cells("Ημερομηνία").Value
            Dim SqlDate = DateTime.ParseExact(ExamDate, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
            Dim StartTime As DateTime = CType(row.Cells("Ώρα Έναρξης").Value, DateTime)
            Dim DtRoomsForDateTime = GetRoomsForDateTime(ExamDate, StartTime)
            Dim NewRow As DataRow
            ' The extra row with an empty room and ID 0 makes the loop also clear
            ' tblExams_Students rows whose ExamRoom is empty for this session.
            NewRow = DtRoomsForDateTime.NewRow()
            NewRow("tblExams_ExtraRoomsID") = 0
            NewRow("Αίθουσα") = ""
            DtRoomsForDateTime.Rows.Add(NewRow)
            For Each DR As DataRow In DtRoomsForDateTime.Rows
                Dim Room As String = DR("Αίθουσα")
                Dim Supervisor As String = ""
                Dim ExtraRoomID As Integer = DR("tblExams_ExtraRoomsID")
                If ExtraRoomID = 0 Then
                    Dim SQLstr = "SELECT tblExams_StudentsID
                FROM tblExams_Students
                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                WHERE ExamDate='" & SqlDate.ToString("yyyy/MM/dd") & "' AND tblExams_TimeTable.StartTime Like '" & StartTime.ToString("HH:mm") & "%' AND ExamRoom='" & Replace(Room, "'", "''") & "'"
                    SQLstr = "UPDATE tblExams_Students SET Supervisor = '" & Supervisor & "' WHERE tblExams_StudentsID IN (" & SQLstr & ")"
                    RunSqlAccessR(SQLstr, -10, 0)
                Else

                    Dim SQLstr = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & Supervisor & "' WHERE tblExams_ExtraRoomsID =" & ExtraRoomID
                    RunSqlAccessR(SQLstr, -10, 0)
                End If
                ' Only after a Yes to the second question, this deletes the extra-room rows
                ' matching the date, the exact HH:mm StartTime text and the room. It runs once per
                ' room, including the appended empty room.
                If DeleteAddSups Then
                    Dim SQLstr = "DELETE FROM tblExams_ExtraRooms WHERE ExamDate='" & SqlDate.ToString("yyyy/MM/dd") & "' AND StartTime='" & StartTime.ToString("HH:mm") & "' AND ExamRoom='" & Replace(Room, "'", "''") & "'"
                    RunSqlAccessR(SQLstr, -10, 0)
                End If
            Next
        Next
        DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub CmdAddCustomSubject_Click(sender As Object, e As EventArgs) Handles cmdAddCustomSubject.Click
        Me.Cursor = Cursors.WaitCursor
        ' An empty text box does nothing apart from the cursor change.
        If txtCustomSubject.Text <> "" Then
            AddSubject(Me.txtCustomSubject.Text)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Only the quote-escaped name is used in SQL. A subject not yet in tblExams_TimeTable is added
    ''' with the date from dtExamDate and the subject list is reloaded. An existing subject has its
    ''' ExamDate updated, the list is reloaded, AddToExamTimeTable is still called, and a message
    ''' box tells the user.
    ''' </summary>
    Private Sub AddSubject(Subject As String)
        Dim SafeSubject As String = Replace(Subject, "'", "''")
        Dim SQLstr As String = "SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamsSubject='" & SafeSubject & "'"
        Dim dt As DataTable = RunSqlAccessR(SQLstr, -10, 0)
        If dt.Rows.Count = 0 Then
            AddToExamTimeTable(Subject, dtExamDate.Value, True)
            LoadExamSubjects()
        Else
            SQLstr = "UPDATE tblExams_TimeTable SET ExamDate='" & dtExamDate.Value.ToString("yyyy/MM/dd") & "' WHERE ExamsSubject='" & SafeSubject & "'"
            dt = RunSqlAccessR(SQLstr, -10, 0)
            LoadExamSubjects()
            AddToExamTimeTable(Subject, dtExamDate.Value, True)
            MsgBox("Το μάθημα υπάρχει ήδη. Ενημερώθηκε η ημερομηνία", MsgBoxStyle.Information, "Υπάρχει το μάθημα")
        End If
    End Sub


End Class
