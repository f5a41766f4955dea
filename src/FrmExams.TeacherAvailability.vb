' Manages teacher availability for exam supervision and the views that depend on it.
' Load_dgvTeacherAvailability builds a grid with one row per teacher in the timetable named by
' TimeTable2Use and one three-state checkbox column per exam date and start time. It fills that
' grid from the stored rows in tblExams_AvailableTeachers, and cmdSaveAvailableTeachers_Click
' writes the grid back, adding, replacing or deleting rows. Both methods first refresh the
' in-memory copy tblExams_AvailableTeachers_ through CopyTabletblExams_AvailableTeachers, and both
' build column names with the same "ddd - dd/MM HH:mm" text, so the two formats must stay
' identical. The file also marks a teacher's unavailable slots in dgvRoomsPerDateTime and runs the
' automatic supervisor assignment, then reports how many supervisions are assigned and how many
' are not.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub makedgvRoomsPerDateTimeSelectedTeacherLight(ByVal teach As String)

        ' colour the datagrid cell from dgvRoomsPerDateTime of the selected teacher, if the selected teacher is already charged for an exam subject from another supervision

        Dim tableCopy2 As DataTable
        ' Gets the distinct slots stored with available=0 for this teacher; quotes in the name are
        ' doubled so the SQL literal stays valid.
        Dim sql As String = "SELECT DISTINCT [ExamDate], [StartTime] FROM [tblExams_AvailableTeachers] WHERE available=0 AND TeacherName='" & Replace(teach, "'", "''") & "'"
        tableCopy2 = RunSqlAccessR(sql, -10, 0)

        ' Every cell's text goes back to black first, so marks left from the previously selected
        ' teacher disappear before the new ones are applied.
        For Each r As DataGridViewRow In dgvRoomsPerDateTime.Rows
            For Each c As DataGridViewCell In r.Cells
                'WRITE BACK ALL NOT AVAILABLE
                c.Style.ForeColor = Color.Black
            Next
        Next

        For Each row As DataRow In tableCopy2.Rows
            Dim date0 As String = CDate(row.Item("ExamDate")).ToString("dd/MM/yyyy")
            Dim time0 As String = CDate(row.Item("StartTime")).ToString("HH:mm")
            For Each r As DataGridViewRow In dgvRoomsPerDateTime.Rows
                ' Slots are matched on formatted text, so only the day and the minute count; for
                ' example, a stored 09:00 matches a grid 09:00 whatever seconds either value
                ' holds.
                If CDate(r.Cells("Ημερομηνία").Value).ToString("dd/MM/yyyy") = date0 And CDate(r.Cells("Ώρα Έναρξης").Value).ToString("HH:mm") = time0 Then
                    For Each c As DataGridViewCell In r.Cells
                        c.Style.ForeColor = Color.LightGray
                        ' Each cell in a matched row is struck through at 12 points, and a cell
                        ' whose font is already bold keeps its bold alongside the strikeout.
                        Dim s As Font = New Font(DefaultFont.Name, 12.0F, FontStyle.Strikeout)
                        If Not IsNothing(c.Style.Font) Then
                            If c.Style.Font.Bold Then
                                s = New Font(DefaultFont.Name, 12.0F, FontStyle.Strikeout Or FontStyle.Bold)
                            End If
                        End If
                        c.Style.Font = s
                    Next

                End If
            Next
        Next


        ' Slots stored with available=2 are only greyed, with no strikeout, so they stay visibly
        ' different from the available=0 slots above.
        sql = "SELECT DISTINCT [ExamDate], [StartTime] FROM [tblExams_AvailableTeachers] WHERE available=2 AND TeacherName='" & Replace(teach, "'", "''") & "'"
        tableCopy2 = RunSqlAccessR(sql, -10, 0)

        For Each row As DataRow In tableCopy2.Rows
            Dim date0 As String = CDate(row.Item("ExamDate")).ToString("dd/MM/yyyy")
            Dim time0 As String = CDate(row.Item("StartTime")).ToString("HH:mm")
            For Each r As DataGridViewRow In dgvRoomsPerDateTime.Rows
                If CDate(r.Cells("Ημερομηνία").Value).ToString("dd/MM/yyyy") = date0 And CDate(r.Cells("Ώρα Έναρξης").Value).ToString("HH:mm") = time0 Then
                    For Each c As DataGridViewCell In r.Cells
                        c.Style.ForeColor = Color.LightGray
                    Next
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Clears the selection and the background colours, then reapplies the bold and light marks for
    ''' the name held in selected_Teacher_for_addColoursToDates.
    ''' </summary>
    Private Sub dgvTotals_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvTotals.CellDoubleClick
        Dim clickedCell As DataGridViewCell = Me.dgvTotals.CurrentCell
        dgvTotalsClearSelection()

        selected_Teacher_for_addColoursToDates = ""

        If clickedCell.RowIndex = e.RowIndex And clickedCell.ColumnIndex = e.ColumnIndex Then
            dgvTotalsClearSelection()
        End If

        makedgvRoomsForExamsSelectedTeacherBold(selected_Teacher_for_addColoursToDates)
        makedgvRoomsPerDateTimeSelectedTeacherBold(selected_Teacher_for_addColoursToDates)
        makedgvRoomsPerDateTimeSelectedTeacherLight(selected_Teacher_for_addColoursToDates)

    End Sub

    Private Sub dgvTotalsClearSelection()
        dgvTotals.ClearSelection()
        ' Clearing the selection also resets every background in dgvRoomsPerDateTime to white.
        setdgvRoomsPerDateTimecolour_White()

    End Sub

    Private Sub setdgvRoomsPerDateTimecolour_White()
        For i As Integer = 0 To dgvRoomsPerDateTime.RowCount - 1
            For c As Integer = 0 To dgvRoomsPerDateTime.ColumnCount - 1
                dgvRoomsPerDateTime.Item(c, i).Style.BackColor = Color.White
            Next
        Next
    End Sub

    Private Sub chkShowAllAvailableorNot_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllAvailableorNot.CheckedChanged
        ' Rebuilds dgvTotals when the checkbox changes, then puts the cursor back to normal once
        ' the load returns.
        LoaddgvTotals(False)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TabPage25_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage25.VisibleChanged
        ' The grid is rebuilt from the database each time the tab becomes visible, so checkbox
        ' edits that were not saved are discarded.
        If TabPage25.Visible = True Then
            Load_dgvTeacherAvailability()
        End If
    End Sub

    Private Sub Load_dgvTeacherAvailability()
        Me.Cursor = Cursors.WaitCursor

        ' Unbinding and removing every column keeps the slot columns from a previous load from
        ' piling up alongside the new ones.
        dgvTeacherAvailability.DataSource = Nothing
        While dgvTeacherAvailability.Columns.Count > 0
            dgvTeacherAvailability.Columns.RemoveAt(0)
        End While
        ' Sized again at the end. Mono's grid sizes each added column over rows that do not yet
        ' hold its cell, and fails while all-cells sizing is on.
        dgvTeacherAvailability.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        ' Only teachers present in the timetable in use get a row, in name order.
        Dim sql As String = "SELECT DISTINCT TeacherName FROM " & TimeTable2Use & " ORDER BY TeacherName"
        Dim teacherNames As DataTable = RunSqlAccessR(sql, -10, 0)

        Dim dt As DataTable = New DataTable
        dt.Columns.Add("Ονοματεπώνυμο", Type.GetType("System.String"))

        Dim ri As Integer = 1
        For Each row As DataRow In teacherNames.Rows
            Dim nr As DataRow = dt.NewRow
            nr("Ονοματεπώνυμο") = row("TeacherName")
            dt.Rows.Add(nr)
        Next
        ' The bound table holds only the name column. The slot columns below are added on top of
        ' it, and dt has no column matching their DataPropertyName.
        dgvTeacherAvailability.DataSource = dt

        sql = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate, StartTime"
        Dim datestimes As DataTable = RunSqlAccessR(sql, -10, 0)

        For Each row As DataRow In datestimes.Rows
            Dim xx As String = CDate(row("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row("StartTime")).ToString("HH:mm")
            ' Name, header and property all use the same slot text so that cells can be looked up
            ' by it. ThreeState allows the three stored codes.
            Dim newColumn1 = New DataGridViewCheckBoxColumn With {.DataPropertyName = xx, .HeaderText = xx, .Name = xx, .ThreeState = True}
            dgvTeacherAvailability.Columns.Add(newColumn1)
        Next

        'final update available teaachers copy table
        CopyTabletblExams_AvailableTeachers()

        For Each r As DataGridViewRow In dgvTeacherAvailability.Rows
            Dim tName As String = CStr(r.Cells("Ονοματεπώνυμο").Value)
            For Each c As DataGridViewCell In r.Cells
                ' Every slot defaults to 1, so a teacher with no stored row for a slot shows as
                ' available.
                If Not c.OwningColumn.Name = "Ονοματεπώνυμο" Then
                    c.Value = 1
                End If
            Next


            ' Collects this teacher's stored rows. When there are none, the row keeps all its
            ' defaults.
            Dim rows = tblExams_AvailableTeachers_.AsEnumerable.Where(Function(row) row.Field(Of String)("TeacherName") = tName).Select(Function(av) av)

            If rows.Any Then
                Dim notAvail = rows.CopyToDataTable

                For Each row As DataRow In notAvail.Rows
                    Dim myGridColumn As String
                    myGridColumn = CDate(row("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row("StartTime")).ToString("HH:mm")
                    ' A stored row whose slot no longer appears in tblExams_TimeTable has no
                    ' column and is skipped.
                    If dgvTeacherAvailability.Columns.Contains(myGridColumn) Then
                        r.Cells(myGridColumn).Value = row("available")
                    End If

                Next
            End If
        Next

        dgvTeacherAvailability.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ' Freezing the name column keeps it in view while the many slot columns scroll sideways.
        dgvTeacherAvailability.Columns("Ονοματεπώνυμο").Frozen = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdSaveAvailableTeachers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveAvailableTeachers.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_TimeTable ORDER BY ExamDate, StartTime"
        Dim datestimes As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim dt As DataTable = dgvTeacherAvailability.DataSource

        ' Refreshing the copy here makes the comparisons below use the stored state from before
        ' this save.
        CopyTabletblExams_AvailableTeachers()

        ' The outer loop walks the timetable slots and the inner loop walks the teachers, so each
        ' cell is visited once. Each slot text is rebuilt with the same format the column names
        ' use.
        For Each row As DataRow In datestimes.Rows
            Dim myDateTime As String = CDate(row("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row("StartTime")).ToString("HH:mm")
            For Each r As DataGridViewRow In dgvTeacherAvailability.Rows
                Dim tName = CStr(r.Cells("Ονοματεπώνυμο").Value)
                Dim result As IEnumerable(Of DataRow)
                Dim notAvail As DataTable = Nothing

                result = tblExams_AvailableTeachers_.AsEnumerable.Where(Function(row2) row2.Field(Of String)("TeacherName") = tName).Select(Function(av) av)
                Dim resultIsEmpty As Boolean = False

                If result.Any Then
                    notAvail = result.CopyToDataTable
                    resultIsEmpty = True
                End If

                Dim myCellValue = r.Cells(myDateTime).Value

                ' The cell value is read as an integer code. 1 means available, which is stored as
                ' no row at all.
                Dim selValue As Integer = CInt(r.Cells(myDateTime).Value)
                If selValue = 1 Then    'Available for exam
                    If Not IsNothing(notAvail) Then
                        For Each row2 As DataRow In notAvail.Rows
                            Dim myDateTime2 As String = CDate(row2("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row2("StartTime")).ToString("HH:mm")
                            If myDateTime = myDateTime2 Then
                                ' Deleting the stored row for an available slot restores the
                                ' default. The slot values come from the timetable row, and row2
                                ' is used only for matching.
                                sql = "DELETE FROM tblExams_AvailableTeachers WHERE TeacherName='" & Replace(tName, "'", "''") & "' AND ExamDate='" & row("ExamDate") & "' AND StartTime='" & row("StartTime") & "'"
                                RunSqlAccessR(sql, -10, 0)
                            End If
                        Next

                    End If

                End If

                ' An existing row with the same code is kept. A row with a different code is
                ' deleted and rowKept goes back to False, so a fresh row is inserted.
                If selValue = 0 Then 'Missing

                    Dim rowKept As Boolean = False
                    If Not IsNothing(notAvail) Then
                        For Each row2 As DataRow In notAvail.Rows
                            Dim myDateTime2 As String = CDate(row2("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row2("StartTime")).ToString("HH:mm")
                            If myDateTime = myDateTime2 Then
                                rowKept = True
                                ' A stored 2 is replaced by 0. A stored 0 leaves rowKept True, so no
                                ' duplicate row is inserted.
                                If row2("available") <> 0 Then
                                    sql = "DELETE FROM tblExams_AvailableTeachers WHERE TeacherName='" & Replace(tName, "'", "''") & "' AND ExamDate='" & row("ExamDate") & "' AND StartTime='" & row("StartTime") & "'"
                                    RunSqlAccessR(sql, -10, 0)
                                    rowKept = False
                                End If
                            End If
                        Next

                    End If

                    If rowKept = False Then
                        sql = "INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES ('" & Replace(tName, "'", "''") & "', '" & row("ExamDate") & "', '" & row("StartTime") & "', 0)"
                        RunSqlAccessR(sql, -10, 0)
                    End If

                End If

                ' Same pattern as code 0. For example, a stored 0 with the grid now at 2 is
                ' deleted, rowKept drops to False, and a fresh row with 2 is inserted.
                If selValue = 2 Then    'available covering 2nd supervisor
                    Dim rowKept As Boolean = False
                    If Not IsNothing(notAvail) Then
                        For Each row2 As DataRow In notAvail.Rows
                            Dim myDateTime2 As String = CDate(row2("ExamDate")).ToString("ddd - dd/MM") & " " & CDate(row2("StartTime")).ToString("HH:mm")
                            If myDateTime = myDateTime2 Then
                                rowKept = True
                                ' A stored 2 is left as it is, which avoids inserting a duplicate.
                                If row2("available") <> 2 Then
                                    sql = "DELETE FROM tblExams_AvailableTeachers WHERE TeacherName='" & Replace(tName, "'", "''") & "' AND ExamDate='" & row("ExamDate") & "' AND StartTime='" & row("StartTime") & "'"
                                    RunSqlAccessR(sql, -10, 0)
                                    rowKept = False
                                End If

                            End If
                        Next

                    End If

                    If rowKept = False Then
                        sql = "INSERT INTO tblExams_AvailableTeachers (TeacherName, ExamDate, StartTime, available) VALUES ('" & Replace(tName, "'", "''") & "', '" & row("ExamDate") & "', '" & row("StartTime") & "', 2)"
                        RunSqlAccessR(sql, -10, 0)
                    End If

                End If
            Next

        Next


        ' Availability rows for teachers no longer in the timetable in use are removed after all inserts.
        sql = "DELETE FROM tblExams_AvailableTeachers WHERE TeacherName NOT IN (SELECT DISTINCT TeacherName FROM " & TimeTable2Use & ")"
        ' Runs once after both loops, so it also removes rows for names that the grid never
        ' listed.
        RunSqlAccessR(sql, -10, 0)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub chkDoNotPrintRoomNameStudents_CheckedChanged(sender As Object, e As EventArgs) Handles chkDoNotPrintRoomNameStudents.CheckedChanged
        ' The warning appears only when the box is checked. It says that, if the attendance
        ' website is enabled, students will be able to see the room.
        If chkDoNotPrintRoomNameStudents.Checked = True Then
            MsgBox("ΠΡΟΣΟΧΗ" + vbNewLine + "Αν έχετε ενεργοποιημένη την ιστοσελίδα του Απουσιολογίου, οι μαθητές θα μπορούν να βλέπουν την αίθουσα.", MsgBoxStyle.OkOnly, "ΠΡΟΣΟΧΗ")
        End If

    End Sub

    Private Sub btAutoSup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAutoSup.Click
        run_AutoSup()
    End Sub

    Private Sub run_AutoSup()
        Dim visible As Boolean = False

        ' Holding Shift when the button is clicked switches to a single run of AutoSup(3, True)
        ' instead of the four silent passes.
        If My.Computer.Keyboard.ShiftKeyDown Then visible = True


        If MsgBox("Θέλετε σίγουρα να προχωρήσετε με αυτόματη ανάθεση επιτηρητών;", vbYesNo + vbInformation, "Αυτόματη Ανάθεση") = MsgBoxResult.Yes Then
            If visible = False Then
                ' DoEvents lets the form repaint after the dialog closes and before the long
                ' passes begin.
                Application.DoEvents()
                ProgressBar3.Maximum = 4


                ' The passes run in the fixed order 2, 1, 3, 4, and the progress bar advances one
                ' step before each one, then returns to 0 at the end.
                ProgressBar3.Value = 1
                AutoSup(2, False)
                ProgressBar3.Value = 2
                AutoSup(1, False)
                ProgressBar3.Value = 3
                AutoSup(3, False)
                ProgressBar3.Value = 4
                AutoSup(4, False)

                ProgressBar3.Value = 0
            Else
                AutoSup(3, visible)
            End If


            Dim sql As String
            Dim table As DataTable
            Dim signedCount As Integer = 0
            Dim notsignedCount As Integer = 0

            ' The unassigned count adds extra rooms with an empty Supervisor to the distinct
            ' student room, date and time combinations with an empty Supervisor and a named room.
            sql = "  SELECT  ExamRoom, Comment, ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Supervisor=''"
            table = RunSqlAccessR(sql, -10, 0)
            notsignedCount = table.Rows.Count

            sql = "SELECT DISTINCT ExamRoom, '', ExamDate, StartTime FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject where Supervisor='' AND ExamRoom<>''"
            table = RunSqlAccessR(sql, -10, 0)
            notsignedCount += table.Rows.Count

            ' The assigned count is built the same way from rows whose Supervisor is not empty.
            sql = "  SELECT  ExamRoom, Comment, ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Supervisor<>''"
            table = RunSqlAccessR(sql, -10, 0)
            signedCount = table.Rows.Count

            sql = "SELECT DISTINCT ExamRoom, '', ExamDate, StartTime FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject where Supervisor<>'' "
            table = RunSqlAccessR(sql, -10, 0)
            signedCount += table.Rows.Count

            MsgBox("Επιτηρήσεις που έχουν ανατεθεί: " & signedCount & vbNewLine & "Επιτηρήσεις που ΔΕΝ έχουν ανατεθεί: " & notsignedCount, MsgBoxStyle.Information, "Τέλος ανάθεσης")
        Else
            ' Answering No skips the assignment and the counts, and only shows the cancellation
            ' message.
            MsgBox("Η αυτόματη ανάθεση ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση ανάθεσης")

        End If

    End Sub

End Class
