' Supports three grids on the exams form: supervisor room assignment in dgvTeacherSup, subject and
' facilities picking in dgvStudentParameters, and start and end time picking in
' dgvSubjectProperties. For supervisors, EditingControlShowing fills the room combo through
' GetRoomsForSups, and CellValidating then writes the chosen room to tblExams_Students and
' tblExams_ExtraRooms before the cell commits. Right-clicks on the other two grids rebuild
' dgvStudentParametersContextMenu from scratch and attach it to the grid. That one menu is shared
' by both grids and is cleared on every build. In the supervisor grid, a column's date and time
' come from its name, not from its cells.
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the room choices for one exam slot, merged by UNION. The first part gives rooms that
    ''' students sit in for subjects starting at that time on that date, minus ExcludedRooms, each
    ''' with id '0'. The second gives extra rooms for the same slot that are unassigned or already
    ''' held by Supervisor. The last part adds a blank room row. The result has an id column and a
    ''' Room column, which the caller binds by its Room column.
    ''' </summary>
    Private Function GetRoomsForSups(ExcludedRooms() As String, dt As Date, tm As Date, Supervisor As String)
        Dim RoomsTable As DataTable
        Dim excludedList As String
        Dim strsql As String
        Dim safeRooms() As String = Nothing
        ' Quotes are doubled so each name can sit in the IN list; for example {"R1","O'Neil"}
        ' joins to R1','O''Neil, and the outer quotes make it ('R1','O''Neil').
        If ExcludedRooms IsNot Nothing Then safeRooms = Array.ConvertAll(ExcludedRooms, Function(room) Replace(room, "'", "''"))
        excludedList = Join(safeRooms, "','")
        ' StartTime is matched by prefix, so tm 09:00 matches stored values such as 09:00 or
        ' 09:00:00. Grouping extra rooms by id keeps separate records of the same room name as
        ' separate rows.
        strsql = "SELECT '0' AS tblExams_ExtraRoomsID, [ExamRoom] AS Room " &
                    " FROM tblExams_Students " &
                    "WHERE ExamsSubject IN (SELECT DISTINCT(ExamsSubject) FROM tblExams_Subjects WHERE StartTime Like '" & tm.ToString("HH:mm") & "%' AND ExamsSubject IN (SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & dt.ToString("yyyy/MM/dd") & "')) " &
                           " AND ExamRoom<>'' AND ExamRoom NOT IN ('" & excludedList & "') " &
                    "GROUP BY ExamRoom " &
                    "UNION SELECT tblExams_ExtraRoomsID, [ExamRoom] AS Room " &
                           " FROM tblExams_ExtraRooms " &
                           "WHERE tblExams_ExtraRooms.StartTime Like '" & tm.ToString("HH:mm") & "%' AND tblExams_ExtraRooms.ExamDate='" & dt.ToString("yyyy/MM/dd") & "'" &
                           " AND (Supervisor ='' OR Supervisor ='" & Replace(Supervisor, "'", "''") & "')" &
                           " GROUP BY ExamRoom,tblExams_ExtraRoomsID,Comment " &
                           "UNION SELECT  '0' AS tblExams_ExtraRoomsID, ''"
        RoomsTable = RunSqlAccessR(strsql, -10, 0)
        Return RoomsTable
    End Function
    ''' <summary>
    ''' Refills a room combo when an editor opens in column 9 or later. Rooms already chosen by
    ''' other rows in the same column are excluded, so each room is offered to one supervisor per
    ''' slot. The current cell's own room stays offered because values equal to the combo text are
    ''' skipped.
    ''' </summary>
    Private Sub DgvTeacherSup_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvTeacherSup.EditingControlShowing
        If dgvTeacherSup.CurrentCell.ColumnIndex < 9 Then Exit Sub
        Dim RoomCmb As ComboBox
        Dim ExcludeList() As String
        Dim strtemp As String
        RoomCmb = CType(e.Control, ComboBox)
        If RoomCmb Is Nothing Then Exit Sub
        ' Captured before rebinding and written back at the end, so the new DataSource does not
        ' replace the room the cell shows.
        Dim oldVal As String = RoomCmb.Text
        Dim dt As Date
        Dim tm As Date
        Dim ColHeader() As String
        Dim sups As String
        ' Only the current column is scanned, and only if it is a combo column. Blank cells are
        ' skipped.
        For Each col As DataGridViewColumn In dgvTeacherSup.Columns
            If col.CellType Is GetType(DataGridViewComboBoxCell) Then
                If col.Index = dgvTeacherSup.CurrentCell.ColumnIndex Then
                    For Each row As DataGridViewRow In dgvTeacherSup.Rows
                        If IsNothing(row.Cells.Item(col.Index).Value) Then Continue For
                        If RoomCmb.Text = row.Cells.Item(col.Index).Value.ToString Then Continue For
                        ' The array grows by one slot per room; for example, rows holding R1, R2
                        ' and the current R1 give {R2}.
                        If IsNothing(ExcludeList) Then
                            ReDim ExcludeList(0)
                        Else
                            ReDim Preserve ExcludeList(ExcludeList.Length)
                        End If
                        ExcludeList(ExcludeList.Length - 1) = row.Cells.Item(col.Index).Value
                    Next
                End If
            End If
        Next
        ' The column name must have at least three space-separated parts: the second is parsed as
        ' the date with the form's format, and the third is read by CDate as the start time.
        ColHeader = Split(dgvTeacherSup.CurrentCell.OwningColumn.Name, " ")
        strtemp = ColHeader(1)
        dt = Date.ParseExact(strtemp, format, CultureInfo.InvariantCulture, DateTimeStyles.None)
        tm = CDate(ColHeader(2))
        ' Passed so that extra rooms this supervisor already holds stay in the list alongside the
        ' free ones.
        sups = dgvTeacherSup.CurrentRow.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
        RoomCmb.DataSource = GetRoomsForSups(ExcludeList, dt, tm, sups)
        RoomCmb.DisplayMember = "Room"
        RoomCmb.Text = oldVal
    End Sub

    ''' <summary>
    ''' Writes the supervisor's room choice to the database while the cell is still validating, for
    ''' columns 12 and later. Student rows are updated first, then one extra room record is claimed
    ''' or released. Both steps run even when validation later succeeds unchanged.
    ''' </summary>
    Private Sub DgvTeacherSup_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvTeacherSup.CellValidating
        If e.ColumnIndex < 12 Then Exit Sub
        Dim ColHeader() As String
        Dim strtemp As String
        Dim dt As Date
        Dim tm As Date
        Dim sups As String
        Dim newRoom As String
        If Not dgvTeacherSup.Columns.Contains("ΟΝΟΜΑΤΕΠΩΝΥΜΟ") Then Exit Sub
        ColHeader = Split(dgvTeacherSup.Columns(e.ColumnIndex).Name, " ")
        strtemp = ColHeader(1)
        dt = Date.ParseExact(strtemp, format, CultureInfo.InvariantCulture, DateTimeStyles.None)
        tm = CDate(ColHeader(2))
        newRoom = e.FormattedValue
        ' Supervisor name comes from the row's ΟΝΟΜΑΤΕΠΩΝΥΜΟ cell and is the key written to both
        ' tables.
        sups = dgvTeacherSup.Rows(e.RowIndex).Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
        'Validate rooms with Students
        If e.FormattedValue = "" Then
            ' A cleared cell turns the update into a release. newRoom becomes the room the cell
            ' held and sups becomes blank. For example, clearing R1 makes the second update set
            ' Supervisor to blank for that slot's students in R1.
            newRoom = dgvTeacherSup.Rows(e.RowIndex).Cells.Item(e.ColumnIndex).Value
            sups = ""
        End If
        ' Nothing to do when the cell had no room and is being cleared.
        If IsNothing(newRoom) AndAlso sups = "" Then Exit Sub
        Dim strsql As String
        ' First update: within this slot, students in any room other than newRoom lose this
        ' supervisor, so one supervisor covers one room per slot.
        strsql = "SELECT tblExams_StudentsID
                FROM tblExams_Students
                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                WHERE ExamDate='" & dt.ToString("yyyy/MM/dd") & "' AND tblExams_Subjects.StartTime Like '" & tm.ToString("HH:mm") & "%' AND ExamRoom<>'" & Replace(newRoom, "'", "''") & "'"
        strsql = "UPDATE tblExams_Students SET Supervisor = '' WHERE Supervisor = '" & Replace(sups, "'", "''") & "' AND tblExams_StudentsID IN (" & strsql & ")"
        RunSqlAccessR(strsql, -10, 0)
        ' Second update: every student of the slot sitting in newRoom gets sups, replacing any
        ' other supervisor they had.
        strsql = "SELECT tblExams_StudentsID
                FROM tblExams_Students
                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                WHERE ExamDate='" & dt.ToString("yyyy/MM/dd") & "' AND tblExams_Subjects.StartTime Like '" & tm.ToString("HH:mm") & "%' AND ExamRoom='" & Replace(newRoom, "'", "''") & "'"
        strsql = "UPDATE tblExams_Students SET Supervisor = '" & Replace(sups, "'", "''") & "' WHERE tblExams_StudentsID IN (" & strsql & ")"
        RunSqlAccessR(strsql, -10, 0)
        Dim oldRoom As String
        ' Values are read again because the cleared-cell case overwrote newRoom and sups above.
        oldRoom = dgvTeacherSup.Rows(e.RowIndex).Cells.Item(e.ColumnIndex).Value
        newRoom = e.FormattedValue
        sups = dgvTeacherSup.Rows(e.RowIndex).Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
        ' Extra rooms are matched by room name, date and time. A
        ' supervisor claims the first free extra room of that name only when the cell had no room
        ' before. Changing from one room to another only releases the old extra room.
        If IsNothing(oldRoom) Then
            ' Takes one free extra room record of that name in the slot; if none exists, only the
            ' student rows were updated.
            strsql = "SELECT TOP 1 tblExams_ExtraRoomsID FROM tblExams_ExtraRooms WHERE ExamRoom='" & Replace(newRoom, "'", "''") & "' AND Supervisor=''" &
                " AND StartTime Like '" & tm.ToString("HH:mm") & "%' AND ExamDate='" & dt.ToString("yyyy/MM/dd") & "'"
            Dim oDt As DataTable
            oDt = RunSqlAccessR(strsql, -10, 0)
            If oDt.Rows.Count > 0 Then
                Dim ComId As Integer
                ComId = oDt.Rows(0)("tblExams_ExtraRoomsID")
                strsql = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & Replace(sups, "'", "''") & "' WHERE tblExams_ExtraRoomsID=" & ComId
                RunSqlAccessR(strsql, -10, 0)
            End If
        Else
            ' Same room chosen again: the extra room record is left as it is.
            If oldRoom = newRoom Then
            Else
                ' Releases one record of the old room held by this supervisor. A cleared cell also
                ' lands here, since its new value is blank and differs from the old room.
                strsql = "SELECT TOP 1 tblExams_ExtraRoomsID FROM tblExams_ExtraRooms WHERE ExamRoom='" & Replace(oldRoom, "'", "''") & "' AND Supervisor='" & Replace(sups, "'", "''") & "'" &
                    " AND StartTime Like '" & tm.ToString("HH:mm") & "%' AND ExamDate='" & dt.ToString("yyyy/MM/dd") & "'"
                Dim oDt As DataTable
                oDt = RunSqlAccessR(strsql, -10, 0)
                If oDt.Rows.Count > 0 Then
                    Dim ComId As Integer
                    ComId = oDt.Rows(0)("tblExams_ExtraRoomsID")
                    strsql = "UPDATE tblExams_ExtraRooms SET Supervisor = '' WHERE tblExams_ExtraRoomsID=" & ComId
                    RunSqlAccessR(strsql, -10, 0)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' With the all option checked, the calendar is disabled, and the opposite of the check state
    ''' is passed to LoadcbPrintWhat_Time.
    ''' </summary>
    Private Sub ChkDailyReportAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkDailyReportAll.CheckedChanged
        MCDailyReport.Enabled = Not chkDailyReportAll.Checked
        LoadcbPrintWhat_Time(Not chkDailyReportAll.Checked)
    End Sub
    ''' <summary>
    ''' Right-click only. Clicks on headers or outside cells report -1 and just reset the cursor.
    ''' Otherwise the clicked cell becomes current, so ShowAllItem_Click can later find it, and the
    ''' menu is built in its filtered form.
    ''' </summary>
    Private Sub DgvStudentParameters_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvStudentParameters.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim ht As DataGridView.HitTestInfo = dgvStudentParameters.HitTest(e.X, e.Y)
            If ht.ColumnIndex = -1 Or ht.RowIndex = -1 Then
                Cursor = Cursors.Default
                Exit Sub
            End If
            dgvStudentParameters.CurrentCell = Nothing
            dgvStudentParameters.CurrentCell = dgvStudentParameters.Item(ht.ColumnIndex, ht.RowIndex)
            Dim columnIndex As Integer = ht.ColumnIndex
            Dim rowIndex As Integer = ht.RowIndex
            displaydgvStudentParametersContextMenu(columnIndex, rowIndex, False)
        End If
    End Sub
    ''' <summary>
    ''' Builds the context menu for one cell. The student's OMP is looked up by the row's AM and
    ''' narrows the subject lists when it is not blank. A column whose name contains "Μάθημα " gets
    ''' plain subject names, and one whose name contains "Δ" gets subject @ facilities items.
    ''' showAll True drops the OMP filter and the "Εμφάνιση Όλων" item.
    ''' </summary>
    Private Sub displaydgvStudentParametersContextMenu(columnIndex As Integer, rowIndex As Integer, showAll As Boolean)
        Cursor = Cursors.WaitCursor
        dgvStudentParametersContextMenu.Items.Clear()
        dgvStudentParameters.CurrentCell = Nothing
        dgvStudentParameters.CurrentCell = dgvStudentParameters.Item(columnIndex, rowIndex)
        Dim AM As String
        AM = dgvStudentParameters.Rows.Item(rowIndex).Cells("AM").Value
        Dim strsql As String
        Dim oDt As DataTable
        strsql = "SELECT OMP FROM Students WHERE AM='" & Replace(AM, "'", "''") & "'"
        oDt = RunSqlAccessR(strsql, -10, 0)
        Dim StudentOmp As String
        StudentOmp = ""
        ' No matching student, or a blank OMP, leaves StudentOmp blank, which selects the
        ' unfiltered queries below.
        If oDt.Rows.Count > 0 Then StudentOmp = oDt.Rows.Item(0).Item("OMP").ToString
        If dgvStudentParameters.Columns(columnIndex).Name.Contains("Μάθημα ") Then
            dgvStudentParameters.ContextMenuStrip = dgvStudentParametersContextMenu
            Dim strSQLFirstPart As String
            Dim dt As Date
            dt = GetDateTimeFromSQLServer()
            Dim strtemp As String
            strtemp = dt.ToString("yyyy/MM/dd")
            ' Subjects with no timetable entry are always listed. Timetabled subjects are listed
            ' only from the date of GetDateTimeFromSQLServer onward. With an OMP, only subjects
            ' with that OMP or a blank OMP are kept, and matching ones sort first through the CASE
            ' ranking 1 before 2.
            If StudentOmp = "" Or showAll Then
                strSQLFirstPart = "SELECT ExamsSubject FROM (SELECT ExamsSubject FROM tblExams_Students WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable) UNION SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate>='" & strtemp & "') AS Set1 ORDER BY ExamsSubject"
            Else
                strSQLFirstPart = "SELECT ExamsSubject FROM (SELECT ExamsSubject, '' AS ExamsSubjectOMP FROM tblExams_Students WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable) UNION SELECT tblExams_TimeTable.ExamsSubject, ExamsSubjectOMP FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE ExamDate>='" & strtemp & "' AND (ExamsSubjectOMP='" & Replace(StudentOmp, "'", "''") & "' OR ExamsSubjectOMP='')) AS Set1 ORDER BY CASE WHEN Set1.ExamsSubjectOMP = '' THEN 2 ELSE 1 END, ExamsSubject"
            End If
            oDt = RunSqlAccessR(strSQLFirstPart, -10, 0)
            ' If nothing qualifies, the same query runs again without the date limit, so past
            ' subjects are offered instead of an empty list.
            If oDt.Rows.Count = 0 Then
                If StudentOmp = "" Then
                    strSQLFirstPart = "SELECT ExamsSubject FROM (SELECT ExamsSubject FROM tblExams_Students WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable) UNION SELECT ExamsSubject FROM tblExams_TimeTable ) AS Set1 ORDER BY ExamsSubject"
                Else
                    strSQLFirstPart = "SELECT ExamsSubject FROM (SELECT ExamsSubject, '' AS ExamsSubjectOMP FROM tblExams_Students WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable) UNION SELECT tblExams_TimeTable.ExamsSubject, ExamsSubjectOMP FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE (ExamsSubjectOMP='" & Replace(StudentOmp, "'", "''") & "' OR ExamsSubjectOMP='')) AS Set1 ORDER BY CASE WHEN Set1.ExamsSubjectOMP = '' THEN 2 ELSE 1 END, ExamsSubject"
                End If
                oDt = RunSqlAccessR(strSQLFirstPart, -10, 0)
            End If
            ' Fixed items come before the subject names. "Εμφάνιση Όλων" reopens the menu with
            ' showAll True through ShowAllItem_Click.
            dgvStudentParametersContextMenu.Items.Add("Διαγραφή")
            If showAll = False Then
                Dim subMenuItem As ToolStripMenuItem
                subMenuItem = New ToolStripMenuItem("Εμφάνιση Όλων")
                AddHandler subMenuItem.Click, AddressOf ShowAllItem_Click
                dgvStudentParametersContextMenu.Items.Add(subMenuItem)
            End If
            ' And a separator
            dgvStudentParametersContextMenu.Items.Add("-----------------")
            For Each dr As DataRow In oDt.Rows
                dgvStudentParametersContextMenu.Items.Add(dr("ExamsSubject"))
            Next
        End If
        ' The subject is read from the column to the left, so this column must not be the first.
        ' Only facilities values other than 1 are listed. Rows of the selected subject get
        ' SortColumn 1, and the others must be upcoming timetabled subjects, also filtered by OMP
        ' when it is not blank.
        If dgvStudentParameters.Columns(columnIndex).Name.Contains("Δ") Then
            Dim strSQLFirstPart As String
            Dim oDt2 As DataTable
            Dim newDt As String
            newDt = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")
            dgvStudentParameters.ContextMenuStrip = dgvStudentParametersContextMenu

            Dim selectedExamsubject As String
            selectedExamsubject = dgvStudentParameters(columnIndex - 1, rowIndex).Value.ToString
            If StudentOmp = "" Or showAll Then
                strSQLFirstPart = "SELECT DISTINCT ExamsSubject,facilities, 1 AS SortColumn FROM tblExams_Students Where facilities<>1 AND ExamsSubject = '" & Replace(selectedExamsubject, "'", "''") & "' UNION SELECT DISTINCT ExamsSubject,facilities, 2 AS SortColumn FROM tblExams_Students Where facilities<>1 AND ExamsSubject <> '" & Replace(selectedExamsubject, "'", "''") & "'  AND ExamsSubject IN (SELECT DISTINCT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate>='" & newDt & "')" &
                    " ORDER BY ExamsSubject, facilities, SortColumn  ASC"
            Else
                strSQLFirstPart = "SELECT DISTINCT ExamsSubject,facilities, 1 AS SortColumn FROM tblExams_Students Where facilities<>1 AND ExamsSubject = '" & Replace(selectedExamsubject, "'", "''") & "' UNION SELECT DISTINCT ExamsSubject,facilities, 2 AS SortColumn FROM tblExams_Students Where facilities<>1 AND ExamsSubject <> '" & Replace(selectedExamsubject, "'", "''") & "'  AND ExamsSubject IN (SELECT ExamsSubject FROM tblExams_Students WHERE ExamsSubject NOT IN (SELECT ExamsSubject FROM tblExams_TimeTable) UNION SELECT tblExams_TimeTable.ExamsSubject FROM tblExams_TimeTable JOIN tblExams_Subjects ON tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE ExamDate>='" & newDt & "' AND (ExamsSubjectOMP='" & Replace(StudentOmp, "'", "''") & "' OR ExamsSubjectOMP='')) ORDER BY  ExamsSubject, facilities, SortColumn  ASC"
            End If
            oDt2 = RunSqlAccessR(strSQLFirstPart, -10, 0)
            If showAll = False Then
                Dim subMenuItem As ToolStripMenuItem
                subMenuItem = New ToolStripMenuItem("Εμφάνιση Όλων")
                AddHandler subMenuItem.Click, AddressOf ShowAllItem_Click
                dgvStudentParametersContextMenu.Items.Add(subMenuItem)
            End If
            ' And a separator
            dgvStudentParametersContextMenu.Items.Add("-----------------")
            For Each dr As DataRow In oDt2.Rows
                ' Menu text has the form subject @ facilities.
                dgvStudentParametersContextMenu.Items.Add(dr("ExamsSubject") & " @ " & dr("facilities"))
            Next
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Reuses the current cell set by the mouse-down handler, rebuilds the menu unfiltered and
    ''' shows it again at the pointer.
    ''' </summary>
    Private Sub ShowAllItem_Click(sender As Object, e As EventArgs)
        Dim ColumnIndex As Integer = dgvStudentParameters.CurrentCell.ColumnIndex
        Dim RowIndex As Integer = dgvStudentParameters.CurrentCell.RowIndex
        displaydgvStudentParametersContextMenu(ColumnIndex, RowIndex, True)
        dgvStudentParametersContextMenu.Show(Cursor.Position)
    End Sub
    ''' <summary>
    ''' On right-click, offers each distinct start or end time already used in the grid as a menu
    ''' item to apply to the selection. The shared menu is cleared before any exit, so a click
    ''' outside a cell leaves it empty.
    ''' </summary>
    Private Sub dgvSubjectProperties_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvSubjectProperties.MouseDown
        Dim showContext As Boolean

        If e.Button = MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            dgvStudentParametersContextMenu.Items.Clear()
            Dim ht As DataGridView.HitTestInfo = dgvSubjectProperties.HitTest(e.X, e.Y)
            If ht.RowIndex < 0 Or ht.ColumnIndex < 0 Then
                Cursor = Cursors.Default
                Exit Sub
            End If
            ' A click on an already selected cell keeps the multi-cell selection. Any other click
            ' replaces it with the clicked cell.
            If dgvSubjectProperties(ht.ColumnIndex, ht.RowIndex).Selected = False Then
                dgvSubjectProperties.ClearSelection()
                dgvSubjectProperties(ht.ColumnIndex, ht.RowIndex).Selected = True
            End If
            ' Only columns 2 and 3 get a menu; their names then decide between start times and end
            ' times.
            showContext = CBool(ht.ColumnIndex = 2 Or ht.ColumnIndex = 3)
            If Not showContext Then
                Cursor = Cursors.Default
                Exit Sub
            End If
            If dgvSubjectProperties.Columns(ht.ColumnIndex).Name.Contains("Ώρα Έναρξης") Then
                dgvSubjectProperties.ContextMenuStrip = dgvStudentParametersContextMenu
                Dim StartTimes() As Date
                ' Every row's value in the start time column is gathered, one array slot per row.
                For Each Row As DataGridViewRow In dgvSubjectProperties.Rows
                    For Each Cell As DataGridViewCell In Row.Cells
                        If Cell.OwningColumn.Name = "Ώρα Έναρξης" Then
                            If IsNothing(StartTimes) Then
                                ReDim StartTimes(0)
                                StartTimes(0) = CDate(Cell.Value)
                            Else
                                ReDim Preserve StartTimes(StartTimes.Length)
                                StartTimes(StartTimes.Length - 1) = CDate(Cell.Value)
                            End If
                        End If
                    Next
                Next

                ' The exchange sort puts times in ascending order, so equal values end up next to
                ' each other for the duplicate pass.
                For u As Integer = 0 To StartTimes.Length - 2
                    For v As Integer = u To StartTimes.Length - 1
                        If StartTimes(v) < StartTimes(u) Then
                            Dim temp As Date = StartTimes(v)
                            StartTimes(v) = StartTimes(u)
                            StartTimes(u) = temp
                        End If
                    Next
                Next
                ' Keeps a value only when it differs from the last kept one; for example, 09:00,
                ' 11:00, 09:00 sorts to 09:00, 09:00, 11:00 and yields 09:00 and 11:00. Whole Date
                ' values are compared, so values that differ only in seconds stay separate.
                Dim ActualSTimes(0) As Date
                Dim Count As Integer = 0
                ActualSTimes(0) = StartTimes(0)
                Count += 1
                For x As Integer = 1 To StartTimes.Length - 1
                    If StartTimes(x) <> ActualSTimes(Count - 1) Then
                        ReDim Preserve ActualSTimes(Count)
                        ActualSTimes(Count) = StartTimes(x)
                        Count += 1
                    End If
                Next

                For Each strline As Date In ActualSTimes
                    Dim strText As String
                    ' Each item shows the time as HH:mm.
                    strText = "Να οριστεί στα επιλεγμένα ως ώρα έναρξης η: " & strline.ToString("HH:mm")
                    dgvStudentParametersContextMenu.Items.Add(strText)
                Next
            End If
            If dgvSubjectProperties.Columns(ht.ColumnIndex).Name.Contains("Ώρα Λήξης") Then
                dgvSubjectProperties.ContextMenuStrip = dgvStudentParametersContextMenu
                Dim EndTimes() As Date
                ' Same gather, sort and duplicate steps as for start times, applied to the end
                ' time column.
                For Each Row As DataGridViewRow In dgvSubjectProperties.Rows
                    For Each Cell As DataGridViewCell In Row.Cells
                        If Cell.OwningColumn.Name = "Ώρα Λήξης" Then
                            If IsNothing(EndTimes) Then
                                ReDim EndTimes(0)
                                EndTimes(0) = CDate(Cell.Value)
                            Else
                                ReDim Preserve EndTimes(EndTimes.Length)
                                EndTimes(EndTimes.Length - 1) = CDate(Cell.Value)
                            End If
                        End If
                    Next
                Next

                For k As Integer = 0 To EndTimes.Length - 2
                    For p As Integer = k To EndTimes.Length - 1
                        If EndTimes(p) < EndTimes(k) Then
                            Dim temp As Date = EndTimes(p)
                            EndTimes(p) = EndTimes(k)
                            EndTimes(k) = temp
                        End If
                    Next
                Next
                ' Duplicate end times are removed here, relying on the sort just above.
                Dim ActualETimes(0) As Date
                Dim Count As Integer = 0
                ActualETimes(0) = EndTimes(0)
                Count += 1
                For x As Integer = 1 To EndTimes.Length - 1
                    If EndTimes(x) <> ActualETimes(Count - 1) Then
                        ReDim Preserve ActualETimes(Count)
                        ActualETimes(Count) = EndTimes(x)
                        Count += 1
                    End If
                Next

                For Each strline As Date In ActualETimes
                    Dim strText As String
                    strText = "Να οριστεί στα επιλεγμένα ως ώρα λήξης η: " & strline.ToString("HH:mm")
                    dgvStudentParametersContextMenu.Items.Add(strText)
                Next
            End If
            ' Restores the cursor set to wait at the start of the right-click handling.
            Me.Cursor = Cursors.Default
        End If
    End Sub
End Class
