' Handles exam rooms and their supervisors on the exam form: it loads saved supervisors into the
' room grid, builds teacher lists, clears room assignments and adds extra supervised rooms to
' tblExams_ExtraRooms. Regular rooms are found through tblExams_Students joined to the timetable
' by subject, date and start time, while extra rooms are rows of tblExams_ExtraRooms, and a grid
' row whose tblExams_ExtraRoomsID is 0 stands for a regular room. Date and start time come from
' the current row of dgvRoomsPerDateTime, written as yyyy/MM/dd and HH:mm, with start times
' matched as a prefix through Like. The single-row dgvExtraSup grid is filled column by column,
' its validation handler proposes a comment, quantity and subject, and AddSup hands that row to
' AutoAddSup, which inserts the rows and refreshes the view. Room, subject, comment and teacher
' values pass through SqlQuote before being placed inside quoted SQL literals.
Imports System.ComponentModel
Imports System.Globalization


Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal, e.g. a'b becomes
    ''' a''b; the caller still supplies the surrounding quotes.
    ''' </summary>
    Private Shared Function SqlQuote(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Private Sub LoadSavedSups()
        Dim sqlstring As String
        Dim dt As DataTable
        ' The date cell holds text in the layout given by the form's format field, so it is parsed
        ' with the invariant culture before being rewritten as yyyy/MM/dd for the queries.
        Dim ExamDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
        Dim Edate As Date = DateTime.ParseExact(ExamDate, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Nothing)
        Dim Stime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value
        ' Each room row of dgvRoomsForExams is filled independently, and a row gets a supervisor
        ' only when a query returns one, so rows with no match keep their current cell value.
        For Each r As DataGridViewRow In dgvRoomsForExams.Rows
            Dim room As String = r.Cells("Αίθουσα").Value
            Dim ExtraRoomID As Integer = r.Cells("tblExams_ExtraRoomsID").Value
            ' An ID of 0 marks a regular room, so its supervisor is read from the students seated
            ' there in this slot; otherwise the supervisor is read from its own
            ' tblExams_ExtraRooms row.
            If ExtraRoomID = 0 Then
                ' The start time may match either the subject's own StartTime or the timetable's,
                ' and only the first distinct supervisor returned is shown, so a room with several
                ' stored supervisors displays one of them.
                sqlstring = "SELECT DISTINCT Supervisor
                FROM tblExams_Students
                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                WHERE ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND (tblExams_Subjects.StartTime Like '" & Stime.ToString("HH:mm") & "%' OR tblExams_TimeTable.StartTime Like '" & Stime.ToString("HH:mm") & "%') AND ExamRoom='" & SqlQuote(room) & "'"
                dt = RunSqlAccessR(sqlstring, -10)
                If dt.Rows.Count > 0 Then
                    r.Cells("Επιτηρητής").Value = dt(0)("Supervisor")
                End If
            Else
                sqlstring = "SELECT Supervisor FROM tblExams_ExtraRooms WHERE tblExams_ExtraRoomsID =" & ExtraRoomID
                dt = RunSqlAccessR(sqlstring, -10)
                If dt.Rows.Count > 0 Then
                    r.Cells("Επιτηρητής").Value = dt(0)("Supervisor")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns every teacher's FullName plus one empty entry; ORDER BY places the empty string
    ''' ahead of all names, giving a blank first choice.
    ''' </summary>
    Private Function CalculateEpitirites(dt As Date, tm As Date)

        Dim sqlstring As String = "SELECT FullName FROM Teachers UNION SELECT '' AS FullName ORDER BY FullName"
        Dim Epitirites As DataTable = RunSqlAccessR(sqlstring, -10)

        Return Epitirites
    End Function

    Private Sub CmdDeleteRooms_Click(sender As Object, e As EventArgs) Handles cmdDeleteRooms.Click
        Me.Cursor = Cursors.WaitCursor

        If MsgBox("Έχετε επιλέξει να διαγράψετε τις αναθέσεις αιθουσών για την επιλεγμένη ημερομηνία και κατά συνέπεια όλα τα δεδομένα στις επόμενες οθόνες και να ξεκινήσετε από την αρχή." & Chr(13) & Chr(10) & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim index As Integer
        ' dgvStudentsPerRoom holds one block of six columns per room, starting at column 1: column
        ' col holds the student AM and col + 4 the subject text, so step 6 visits the AM column of
        ' each block.
        For col As Integer = 1 To dgvStudentsPerRoom.ColumnCount - 1 Step 6
            ' Only the first Room_Vacancies rows are read, the number of seats shown per room
            ' block.
            For row = 0 To Room_Vacancies - 1
                If Not IsDBNull(dgvStudentsPerRoom(col, row).Value) AndAlso dgvStudentsPerRoom(col, row).Value <> "" Then
                    Dim AM As String = dgvStudentsPerRoom(col, row).Value
                    Dim st_row_subject As String = dgvStudentsPerRoom(col + 4, row).Value
                    Dim roomNo As String = ""
                    Dim sqlstring As String
                    ' A student taking several exams in this slot has the subjects joined with " |
                    ' ", so each subject gets its own UPDATE; roomNo is empty, so every matched
                    ' row loses both its room and supervisor.
                    If st_row_subject.Contains(" | ") Then
                        Dim myArray() As String
                        myArray = Split(st_row_subject, " | ")
                        For Each subj In myArray
                            sqlstring = "UPDATE tblExams_Students SET ExamRoom= '" & roomNo & "', Supervisor = '' WHERE AM = '" & SqlQuote(AM) & "' AND ExamsSubject = '" & SqlQuote(subj) & "'"
                            RunSqlAccessR(sqlstring, -10)
                        Next
                    Else
                        sqlstring = "UPDATE tblExams_Students SET ExamRoom= '" & roomNo & "', Supervisor = '' WHERE AM = '" & SqlQuote(AM) & "' AND ExamsSubject = '" & SqlQuote(st_row_subject) & "'"
                        RunSqlAccessR(sqlstring, -10)
                    End If
                End If
            Next
        Next

        If Not IsNothing(dgvExamDates.CurrentRow) Then
            index = dgvExamDates.CurrentRow.Cells(0).RowIndex
            Dim dt_tm() As String = GetdgvExamsDateSelectedDate(index)
            ' Extra rooms are removed only for the selected date and a start time beginning with
            ' the selected time, so other slots keep theirs.
            Dim sql As String = "DELETE FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt_tm(0) & "' AND StartTime Like '" & dt_tm(1) & "%'"
            RunSqlAccessR(sql, -10)
        End If

        'να ενημερωθει ο mydatagrid ωστε να ειναι ενημερωμενος και για PickRoom_Click
        If Not IsNothing(dgvExamDates.CurrentRow) Then
            Dim ExamDate_time() As String = GetdgvExamsDateSelectedDate(dgvExamDates.CurrentRow.Cells(0).RowIndex)
            FilldgvStudentsPerRoomPerDate(ExamDate_time)
        End If

        ' The pending room-change list is emptied because the rooms it refers to were just
        ' cleared.
        If ExamRoomChanges IsNot Nothing Then
            ExamRoomChanges.Clear()
        End If

        Label3.Text = "Η ανάθεση αιθουσών έγινε αυτόματα"
        MsgBox("Η Διαγραφή ολοκληρώθηκε με επιτυχία", MsgBoxStyle.Information, "Διαγραφή")
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub CmdDeleteRoomAll_Click(sender As Object, e As EventArgs) Handles cmdDeleteRoomAll.Click

        Me.Cursor = Cursors.WaitCursor

        If MsgBox("Έχετε επιλέξει να διαγράψετε ολες τις αναθέσεις αιθουσών για όλες τις ημερομηνίες και κατά συνέπεια όλα τα δεδομένα στις επόμενες οθόνες και να ξεκινήσετε από την αρχή." & Chr(13) & Chr(10) & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The UPDATE has no WHERE clause, so every student row in every date loses its room and
        ' supervisor.
        Dim sqlstring As String = "UPDATE tblExams_Students SET ExamRoom ='', Supervisor = '' "
        RunSqlAccessR(sqlstring, -10)
        If Not IsNothing(dgvExamDates.CurrentRow) Then
            Dim ExamDate_time() As String = GetdgvExamsDateSelectedDate(dgvExamDates.CurrentRow.Cells(0).RowIndex)
            FilldgvStudentsPerRoomPerDate(ExamDate_time)
        End If

        If ExamRoomChanges IsNot Nothing Then
            ExamRoomChanges.Clear()
        End If

        ' Likewise removes every extra room for all dates, not just the selected slot.
        Dim sql As String = "DELETE FROM [tblExams_ExtraRooms]"
        RunSqlAccessR(sql, -10)
        Label3.Text = "Η ανάθεση αιθουσών έγινε αυτόματα"
        MsgBox("Η Διαγραφή ολοκληρώθηκε με επιτυχία", MsgBoxStyle.Information, "Διαγραφή")
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds the teacher list shown in a drop-down: IncludeTop names first, then the database
    ''' teachers not in ExcludedTeachers together with one empty entry, then a blank separator and
    ''' TodayOtherTimeTeachers, then a blank separator and IncludeBottom; each optional block is
    ''' skipped when its array is Nothing.
    ''' </summary>
    Private Function GetAvailableTeachers(ExcludedTeachers() As String, Optional ByVal IncludeTop() As String = Nothing, Optional ByVal TodayOtherTimeTeachers() As String = Nothing, Optional ByVal IncludeBottom() As String = Nothing)

        Dim sqlstring As String
        Dim quotedTeachers() As String = ExcludedTeachers
        If ExcludedTeachers IsNot Nothing Then
            quotedTeachers = Array.ConvertAll(ExcludedTeachers, Function(t) SqlQuote(t))
        End If
        ' Quoted names are joined so the IN list reads ('A','B''C') for the input A and B'C.
        Dim myExcludeString As String = Join(quotedTeachers, "','")
        sqlstring = "SELECT FullName FROM Teachers WHERE FullName NOT IN ('" & myExcludeString & "') UNION SELECT '' ORDER BY FullName"
        Dim dbAllTeachers As DataTable = RunSqlAccessR(sqlstring, -10)
        ' A fresh single-column table is built because the ordered query result must be wrapped by
        ' the extra top and bottom entries, which a single query here does not produce.
        Dim dtAllTeachers = New DataTable
        dtAllTeachers.Columns.Add("FullName", Type.GetType("System.String"))
        If Not IsNothing(IncludeTop) Then
            For Each st As String In IncludeTop
                Dim dr As DataRow = dtAllTeachers.NewRow
                dr("FullName") = st
                dtAllTeachers.Rows.Add(dr)
            Next
        End If

        For Each dr As DataRow In dbAllTeachers.Rows
            Dim r As DataRow = dtAllTeachers.NewRow
            r("FullName") = dr("FullName")
            dtAllTeachers.Rows.Add(r)
        Next
        If Not IsNothing(TodayOtherTimeTeachers) Then
            Dim r = dtAllTeachers.NewRow
            r("FullName") = ""
            dtAllTeachers.Rows.Add(r)
            For Each st As String In TodayOtherTimeTeachers
                Dim dr As DataRow = dtAllTeachers.NewRow
                dr("FullName") = st
                dtAllTeachers.Rows.Add(dr)
            Next
        End If

        If Not IsNothing(IncludeBottom) Then
            Dim r = dtAllTeachers.NewRow
            r("FullName") = ""
            dtAllTeachers.Rows.Add(r)
            For Each st As String In IncludeBottom
                Dim dr As DataRow = dtAllTeachers.NewRow
                dr("FullName") = st
                dtAllTeachers.Rows.Add(dr)
            Next
        End If
        Return dtAllTeachers
    End Function
    Private Sub DgvExtraSup_EditingControlShowing(sender As Object, e As Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvExtraSup.EditingControlShowing

        ' Column 0 (the room) gets a DropDown style so a room not yet in the list can be typed in;
        ' CellValidating then adds it to the column's items.
        If dgvExtraSup.CurrentCellAddress.X = 0 Then
            Dim comboBoxEx As ComboBox = e.Control
            If Not IsDBNull(comboBoxEx) Then
                comboBoxEx.DropDownStyle = ComboBoxStyle.DropDown
            End If
        End If
        'Show subjects only from the same room for the same examsdate/timestart 
        If dgvExtraSup.CurrentCellAddress.X = 3 Then
            Dim cbMath As ComboBox = e.Control
            While cbMath.Items.Count > 0
                cbMath.Items.RemoveAt(0)
            End While
            ' Only row 0 is read: the grid is used as a single entry row.
            Dim Room As String = dgvExtraSup.Rows(0).Cells(0).Value
            If Room <> "" Then 'επιλεγηκε αιθουσα
                Dim sqlstring As String
                Dim myExamDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
                Dim Edate As Date = DateTime.ParseExact(myExamDate, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Nothing)
                Dim Stime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value
                sqlstring = "SELECT DISTINCT(tblExams_Students.ExamsSubject) FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamRoom='" & SqlQuote(Room) & "' AND ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%' ORDER BY tblExams_Students.ExamsSubject"
                Dim dt As DataTable = RunSqlAccessR(sqlstring, -10)
                For Each c As DataRow In dt.Rows
                    cbMath.Items.Add(c.Item("ExamsSubject"))
                Next
                ' When the room has no students in this slot (e.g. a newly typed room), every
                ' subject in the slot's timetable is offered instead.
                If cbMath.Items.Count = 0 Then
                    sqlstring = "SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%' ORDER BY ExamsSubject"
                    dt = RunSqlAccessR(sqlstring, -10)
                    For Each c As DataRow In dt.Rows
                        cbMath.Items.Add(c.Item("ExamsSubject"))
                    Next
                End If
            End If
        End If
    End Sub
    Private Sub DgvExtraSup_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvExtraSup.CellValidating
        ' A typed room must be in the column's item list for the combo cell to accept it, so it is
        ' inserted at the top of the list first; an empty value is not added.
        If e.ColumnIndex = 0 Then 'New Room , Αίθουσα = e.FormattedValue
            Dim cbc As DataGridViewComboBoxColumn = dgvExtraSup.Columns(e.ColumnIndex)
            If Not IsDBNull(cbc) AndAlso Not cbc.Items.Contains(e.FormattedValue) Then
                If e.FormattedValue <> "" Then
                    cbc.Items.Insert(0, e.FormattedValue)
                End If
            End If
            Dim cell As DataGridViewComboBoxCell = dgvExtraSup(e.ColumnIndex, e.RowIndex)
            cell.Value = e.FormattedValue
            Dim st As String = e.FormattedValue
            ' Takes the text before the first space, or the whole value if there is none: for "12
            ' Lab" InStr returns 3 and Left keeps "12"; that text is put in the next column only
            ' if it is one of that column's items.
            Dim subject As String = Microsoft.VisualBasic.Left(e.FormattedValue, If(InStr(e.FormattedValue, " ") <> 0, InStr(e.FormattedValue, " ") - 1, e.FormattedValue.ToString.Length))
            Dim columnToUpdate As DataGridViewComboBoxColumn = dgvExtraSup.Columns(e.ColumnIndex + 1)

            If columnToUpdate.Items.Contains(subject) Then
                Dim comboBoxCell As DataGridViewComboBoxCell = dgvExtraSup(e.ColumnIndex + 1, e.RowIndex)
                comboBoxCell.Value = subject
            End If

            If st <> "" Then
                Dim myExamDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
                Dim Edate As Date = DateTime.ParseExact(myExamDate, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, Nothing)
                Dim Stime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value
                Dim sqlstring As String
                Dim dt As DataTable

                'Propose Comment
                Dim cbComment As DataGridViewComboBoxCell = dgvExtraSup(1, 0)
                ' A comment is proposed only when none is chosen: the comment used most often for
                ' this room in earlier extra-room rows is taken, and only if it is one of the
                ' cell's items.
                If IsNothing(cbComment.Value) OrElse cbComment.Value = "" Then
                    sqlstring = "SELECT [Comment], COUNT(*) AS cnt FROM [tblExams_ExtraRooms] WHERE ExamRoom='" & SqlQuote(st) & "' GROUP BY Comment ORDER BY cnt DESC"
                    dt = RunSqlAccessR(sqlstring, -10)
                    If dt.Rows.Count > 0 Then
                        Dim aa As String = dt.Rows(0)("comment")
                        If cbComment.Items.Contains(aa) Then
                            cbComment.Value = aa
                        End If
                    End If
                End If

                Dim cbQuantity As DataGridViewComboBoxCell = dgvExtraSup(2, 0)
                ' The quantity is replaced only while it is empty or 1, so a larger number the
                ' user already chose is kept.
                If IsNothing(cbQuantity.Value) Or cbQuantity.Value = 1 Then
                    If Not IsNothing(cbComment.Value) Then
                        Select Case cbComment.Value
                            ' For this comment the quantity is derived from the number of rooms
                            ' already used in the slot: distinct regular rooms plus existing
                            ' extra-room rows.
                            Case "Αναπλήρωση"
                                Dim EarlierRoom As Integer = 0
                                sqlstring = "SELECT DISTINCT ExamRoom FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%'"
                                dt = RunSqlAccessR(sqlstring, -10)
                                EarlierRoom += dt.Rows.Count
                                sqlstring = "SELECT [ExamRoom] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%'"
                                dt = RunSqlAccessR(sqlstring, -10)
                                EarlierRoom += dt.Rows.Count
                                Dim suggestedQuantity As Integer = 0
                                suggestedQuantity = CInt(Math.Ceiling(EarlierRoom * 25 / 100))
                                ' Convert.ToInt32 rounds to the nearest integer, halves to even: 9
                                ' rooms give 2.25 → 2, 10 give 2.5 → 2, 14 give 3.5 → 4; a result
                                ' of 0 (up to 2 rooms) becomes 2, and 30 rooms give 8, capped at
                                ' 5.
                                suggestedQuantity = Convert.ToInt32(EarlierRoom / 4)
                                If suggestedQuantity = 0 Then
                                    suggestedQuantity = 2
                                End If
                                If suggestedQuantity > 5 Then
                                    suggestedQuantity = 5
                                End If
                                cbQuantity.Value = suggestedQuantity
                            ' Any other chosen comment forces a quantity of 1.
                            Case Else
                                cbQuantity.Value = 1
                        End Select
                    End If
                End If

                Dim cbSubject As DataGridViewComboBoxCell = dgvExtraSup(3, 0)
                sqlstring = "SELECT DISTINCT tblExams_TimeTable.[ExamsSubject] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamRoom='" & SqlQuote(st) & "' AND ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%'"
                dt = RunSqlAccessR(sqlstring, -10)
                ' A subject is proposed only when exactly one subject is examined in this room at
                ' this slot; with several, the cell is left for the user to choose.
                If dt.Rows.Count = 1 Then
                    Dim aa As String = dt.Rows(0)("ExamsSubject")
                    If cbSubject.Items.Contains(aa) Then
                        cbSubject.Value = aa
                    End If
                End If

                ' A room with no students in the slot gets the subject whose exam in the slot
                ' lasts longest, measured in minutes between StartTime and EndTime.
                If dt.Rows.Count = 0 Then
                    sqlstring = "SELECT DISTINCT DATEDIFF(MINUTE, StartTime, EndTime) AS duration_in_minutes, tblExams_TimeTable.ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & Edate.ToString("yyyy/MM/dd") & "' AND StartTime Like '" & Stime.ToString("HH:mm") & "%' ORDER BY duration_in_minutes DESC"
                    dt = RunSqlAccessR(sqlstring, -10)
                    If dt.Rows.Count > 0 Then
                        Dim aa As String = dt.Rows(0)("ExamsSubject")
                        If cbSubject.Items.Contains(aa) Then
                            cbSubject.Value = aa
                        End If
                    End If

                End If
            End If
        End If
        ' When a comment is validated the quantity defaults to 1 if still empty; the ColumnCount
        ' check ensures column 2 exists.
        If e.ColumnIndex = 1 And dgvExtraSup.ColumnCount > 2 Then 'new comment
            Dim quantityCell As DataGridViewComboBoxCell = dgvExtraSup(2, e.RowIndex)
            If IsNothing(quantityCell.Value) Then
                quantityCell.Value = 1
            End If
        End If
    End Sub

    Private Sub CmdAddSup_Click(sender As Object, e As EventArgs) Handles cmdAddSup.Click
        ' The wait cursor is restored here as well, because AutoAddSup only resets it on its
        ' early-exit paths.
        Me.Cursor = Cursors.WaitCursor
        AddSup()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub AddSup()
        ' Nothing is added while the slot grid is empty, since the date and time come from its
        ' current row.
        If dgvRoomsPerDateTime.RowCount > 0 Then

            Dim sqlstring As String = "SELECT IDENT_CURRENT ('tblExams_ExtraRooms') AS Current_Identity"
            Dim dt As DataTable = RunSqlAccessR(sqlstring, -10)

            If dt.Rows.Count > 0 Then
                If Not IsDBNull(dt.Rows(0)("Current_Identity")) Then
                    ' When the table's current identity reads 0, a throwaway row is inserted and
                    ' then every row of the table is deleted (the DELETE has no WHERE), so rows
                    ' written afterwards are not numbered 0, the ID this form reads as a regular
                    ' room.
                    If dt.Rows(0)("Current_Identity") = 0 Then
                        sqlstring = "INSERT INTO tblExams_ExtraRooms DEFAULT VALUES"
                        RunSqlAccessR(sqlstring, -10)
                        sqlstring = "DELETE FROM tblExams_ExtraRooms"
                        RunSqlAccessR(sqlstring, -10)
                    End If
                End If
            End If

            'Write to tblExams_ExtraRooms
            Dim ExamRoom As String = dgvExtraSup.Rows(0).Cells("Αίθουσα").Value
            Dim ExamComment As String = dgvExtraSup.Rows(0).Cells("Σχόλια").Value
            Dim Quantity As Integer = dgvExtraSup.Rows(0).Cells("Ποσότητα").Value
            ' The single selected date and time are wrapped in one-element arrays because
            ' AutoAddSup takes parallel arrays of slots.
            Dim dt1() As DateTime = {dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value}
            Dim tm1() As DateTime = {dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value}
            Dim ExamsSubect As String = dgvExtraSup.Rows(0).Cells("Μάθημα").Value
            AutoAddSup(ExamRoom, ExamComment, Quantity, dt1, tm1, ExamsSubect)

        End If
    End Sub
    ''' <summary>
    ''' dt and tm are parallel: entry j of each forms one slot, so tm must be at least as long as
    ''' dt. Quantity rows are inserted per slot, all with the same room, comment and subject and an
    ''' empty supervisor.
    ''' </summary>
    Private Sub AutoAddSup(ExamRoom As String, ExamComment As String, Quantity As Integer, dt() As Date, tm() As Date, ExamsSubject As String, Optional askToContinue As Boolean = True)
        Dim sqlstring As String = "SELECT IDENT_CURRENT ('tblExams_ExtraRooms') AS Current_Identity"
        Dim dt2 As DataTable = RunSqlAccessR(sqlstring, -10)

        If dt2.Rows.Count > 0 Then
            If Not IsDBNull(dt2.Rows(0)("Current_Identity")) Then
                If dt2.Rows(0)("Current_Identity") = 0 Then
                    sqlstring = "INSERT INTO tblExams_ExtraRooms DEFAULT VALUES"
                    RunSqlAccessR(sqlstring, -10)
                    sqlstring = "DELETE FROM tblExams_ExtraRooms"
                    RunSqlAccessR(sqlstring, -10)
                End If
            End If
        End If

        ' Missing or empty input does not insert anything; it leads to AddAll instead, either
        ' after the user agrees or, with askToContinue False, without asking, since result starts
        ' as Yes.
        If (IsNothing(ExamComment) Or IsNothing(ExamRoom) Or IsNothing(Quantity) Or IsNothing(ExamsSubject) Or IsNothing(dt) Or IsNothing(tm)) OrElse ExamComment = "" OrElse ExamRoom = "" OrElse Quantity = 0 OrElse ExamsSubject = "" Then
            Dim result As MsgBoxResult = MsgBoxResult.Yes
            If askToContinue Then
                result = MsgBox("Δεν υπάρχουν αρκετά δεδομένα." & Chr(13) & Chr(10) & "Θέλετε να προστεθούν αυτόματα οι Διευκολύνσεις, Ακουστικό, Ορθογραφία, Αναπληρώσεις;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αυτόματη Προσθήκη")
            End If

            If result = MsgBoxResult.Yes Then
                AddAll()
                Me.Cursor = Cursors.Default
                Exit Sub
            Else
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        Else
            For j = 0 To dt.Length - 1
                Dim sql As String = "INSERT INTO tblExams_ExtraRooms (ExamRoom, Comment, ExamDate, StartTime, Supervisor, ExamsSubject) VALUES "
                ' One multi-row INSERT per slot: with Quantity 2 the text ends "VALUES (...),
                ' (...), ", and the Left call removes the final ", " before it runs.
                For i = 1 To Quantity
                    sql = sql & "('" & SqlQuote(ExamRoom) & "', '" & SqlQuote(ExamComment) & "', '" & dt(j).ToString("yyyy/MM/dd") & "', '" & tm(j).ToString("HH:mm") & "', '" & "', '" & SqlQuote(ExamsSubject) & "'), "
                Next
                sql = Microsoft.VisualBasic.Left(sql, sql.Length - 2)
                RunSqlAccessR(sql, -10)
            Next
            ' Calling the selection-changed handler directly reloads the room grid for the current
            ' slot so the new extra rooms appear.
            DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
        End If

    End Sub

    Private Sub DgvRoomsForExams_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvRoomsForExams.CellClick
        Me.Cursor = Cursors.WaitCursor
        ' Only extra-room rows (non-zero ID) can be removed, so the delete button is enabled just
        ' for them.
        If dgvRoomsForExams.CurrentRow.Cells("tblExams_ExtraRoomsID").Value <> 0 Then
            cmdDeleteSup.Enabled = True
        Else
            cmdDeleteSup.Enabled = False
        End If
        Me.Cursor = Cursors.Default
    End Sub
End Class
