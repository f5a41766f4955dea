' Filters the activities grid by date, period, teacher and student, and deletes or copies the
' selected activity. The date and period change handlers call FilterActivities. FilterActivities
' makes every row visible, clears the selection, hides each row that fails an active criterion and
' rebuilds the filter label. When no criterion is active, it hands over to LblRemoveFilter_Click,
' which resets the controls with their change handlers detached. Deletion passes approval, rights
' and recorded-absence checks, then updates both the database and the in-memory Activities_ table
' before reloading the grid.
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unless past activities are allowed, a date earlier than the server's current date-time is
    ''' pulled forward to it. The handler is detached around that assignment so setting Value does
    ''' not re-enter this method.
    ''' </summary>
    Private Sub DtpDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpDate.ValueChanged
        If cbPastActivities.Checked = False And dtpDate.Value < GetDateTimeFromSQLServer() Then
            RemoveHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
            dtpDate.Value = GetDateTimeFromSQLServer()
            AddHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
        End If

        'Διαβάζει το SchoolType από τη μνήμη
        Dim SchoolType = From Settings In Settings_ Select Settings("SchoolType")
        ' Only the first row of days8 is used: its text is split on ';' and each part is compared
        ' with GetDayNameByDate, so Settings_ must hold at least one row.
        Dim days = From Settings In Settings_ Select Settings("days8")
        Dim vDays = Split(days(0), ";")

        ' Period 8 is offered only on the listed days. The Contains check stops it being added
        ' twice. Otherwise it is removed, and if 8 was selected the selection first moves to index
        ' 0; that fires CbPeriod_SelectedIndexChanged, so filtering can run twice in one change.
        If (vDays).Contains(GetDayNameByDate(dtpDate.Value)) Then
            If Not cbPeriod.Items.Contains(8) Then cbPeriod.Items.Add(8)
        Else
            If cbPeriod.SelectedItem IsNot Nothing AndAlso cbPeriod.SelectedItem.Equals(8) Then cbPeriod.SelectedIndex = 0
            cbPeriod.Items.Remove(8)
        End If

        FilterActivities()
    End Sub

    Private Sub CbPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPeriod.SelectedIndexChanged
        FilterActivities()
    End Sub

    ''' <summary>
    ''' Rebuilds the visible set from scratch. Each criterion only narrows rows that are still
    ''' visible, so the result is the AND of all active filters. Index 0 in a combo, or an unchecked
    ''' chkDate, turns that criterion off.
    ''' </summary>
    Private Sub FilterActivities()
        Dim sql = "SELECT * FROM Activities_ActAM"
        ' Loaded once per call and reused for every row of the student filter, rather than
        ' querying once per row.
        Dim ActAMDT As DataTable = RunSqlAccessR(sql, -10, 0)

        'Εμφάνισε όλες τις Γραμμές
        For Each aGRow As DataGridViewRow In dgvActivities.Rows
            aGRow.Visible = True
        Next

        Dim ActivitiesDT As DataTable = dgvActivities.DataSource

        ' The selection is cleared with SelectionChanged detached. The handler is then called once
        ' explicitly with no current cell, so it reacts to the cleared state a single time.
        RemoveHandler dgvActivities.SelectionChanged, AddressOf DgvActivities_SelectionChanged
        dgvActivities.ClearSelection()
        AddHandler dgvActivities.SelectionChanged, AddressOf DgvActivities_SelectionChanged

        dgvActivities.CurrentCell = Nothing
        DgvActivities_SelectionChanged(dgvActivities, Nothing)

        For Each aRow As DataGridViewRow In dgvActivities.Rows
            ' Entries are compared as text with the picker date formatted yyyy/MM/dd, so a stored
            ' date only matches if it uses exactly that format.
            Dim Days() As String = Split(aRow.Cells("Ημερομηνία(ες)").Value, ";")

            Dim Periods() As String = Nothing
            Dim PeriodsIndex As Integer = 0
            ' The after-school text becomes the single period "99". Any other value is read as
            ' "start-end" and expanded to every period in between; for example, "2-4" gives 2, 3
            ' and 4, stored as strings.
            If aRow.Cells("Περίοδος(οι)").Value = "Εκτός ωραρίου σχολείου" Then
                ReDim Periods(0)
                Periods(0) = "99"
            Else
                For pr = Int(Split(aRow.Cells("Περίοδος(οι)").Value, "-")(0)) To Int(Split(aRow.Cells("Περίοδος(οι)").Value, "-")(1)) Step 1
                    ReDim Preserve Periods(PeriodsIndex)
                    Periods(PeriodsIndex) = pr
                    PeriodsIndex += 1
                Next
            End If


            If chkDate.Checked And aRow.Visible Then
                ' Exact text match against any of the row's dates; a row with dates
                ' "2024/05/02;2024/05/03" stays visible for either day.
                aRow.Visible = Days.Contains(dtpDate.Value.ToString("yyyy/MM/dd"))
            End If

            If cbPeriod.SelectedIndex <> 0 And aRow.Visible Then
                ' The combo's after-school text is mapped to "99" so it matches the value built
                ' above. Choosing 3 keeps a row whose period cell reads "2-4".
                aRow.Visible = Periods.Contains(If(cbPeriod.Text = "Εκτός ωραρίου σχολείου", "99", cbPeriod.Text))
            End If

            If cbTeacher.SelectedIndex <> 0 And aRow.Visible Then
                ' The row stays visible only on an exact text match between the teacher combo and
                ' the Καταχωρήθηκε από column.
                aRow.Visible = aRow.Cells("Καταχωρήθηκε από").Value = cbTeacher.Text
            End If

            If cbStudent.SelectedIndex <> 0 And aRow.Visible Then
                'Student selected - Filter for the current row
                'First get the name without the Current selected School and Class (If existing)
                Dim MyStudentFullName As String = cbStudent.Text.Split(New Char() {" "c})(0)

                ' The row stays visible if any Activities_ActAM record links this ActivityID to a
                ' value whose first space-separated word equals the selected student's.
                Dim bIsVisible As Boolean = (From Activities_ActAM In ActAMDT
                                             Where Activities_ActAM!ActivityID = aRow.Cells("ActivityID").Value _
                                             And Activities_ActAM!ActAM.ToString.Split(New Char() {" "c})(0) = MyStudentFullName
                                             Select Activities_ActAM).Count > 0
                aRow.Visible = bIsVisible
            End If
        Next

        'Define the Filter text
        lblFilterText.Text = "Φίλτρο: "
        ' Stays False when no criterion is active. In that case the reset below replaces this
        ' label with the show-all text and restores the controls.
        Dim bAtLeastOneValueChanged = False

        If chkDate.Checked Then
            lblFilterText.Text += "Ημερομηνία: " & dtpDate.Value.ToString("dddd, dd MMMM yyyy") & " "
            bAtLeastOneValueChanged = True
        End If

        If cbPeriod.SelectedIndex <> 0 Then
            lblFilterText.Text += "Περίοδος: " & cbPeriod.Text & " "
            bAtLeastOneValueChanged = True
        End If

        If cbTeacher.SelectedIndex <> 0 Then
            lblFilterText.Text += "Καθηγητής: " & cbTeacher.Text & " "
            bAtLeastOneValueChanged = True
        End If

        If cbStudent.SelectedIndex <> 0 Then
            lblFilterText.Text += "Μαθητής: " & cbStudent.Text & " "
            bAtLeastOneValueChanged = True
        End If

        If bAtLeastOneValueChanged = False Then LblRemoveFilter_Click(lblRemoveFilter, Nothing)
    End Sub

    ''' <summary>
    ''' Shows every row and restores defaults: the date becomes the server's current date-time and
    ''' each combo returns to index 0.
    ''' </summary>
    Private Sub LblRemoveFilter_Click(sender As Object, e As EventArgs) Handles lblRemoveFilter.Click
        For Each aGRow As DataGridViewRow In dgvActivities.Rows
            aGRow.Visible = True
        Next

        ' All four change handlers are detached while the values are reset. Otherwise each
        ' assignment would re-run filtering, and FilterActivities calls back into this method
        ' whenever no filter is active.
        RemoveHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
        RemoveHandler cbPeriod.SelectedIndexChanged, AddressOf CbPeriod_SelectedIndexChanged
        RemoveHandler cbTeacher.SelectedIndexChanged, AddressOf CbTeacher_SelectedIndexChanged
        RemoveHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged

        dtpDate.Value = GetDateTimeFromSQLServer()
        cbPeriod.SelectedIndex = 0
        cbTeacher.SelectedIndex = 0
        cbStudent.SelectedIndex = 0

        AddHandler cbPeriod.SelectedIndexChanged, AddressOf CbPeriod_SelectedIndexChanged
        AddHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
        AddHandler cbTeacher.SelectedIndexChanged, AddressOf CbTeacher_SelectedIndexChanged
        AddHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged

        lblFilterText.Text = "Εμφανίζονται όλες οι δραστηριότητες"
    End Sub

    ''' <summary>
    ''' Deletion proceeds only when all of these hold: a row is selected, the activity is not
    ''' approved by ΔΔΚ, the rights check does not return 1, no assigned student has a recorded
    ''' absence in its dates and periods, and the user confirms.
    ''' </summary>
    Private Sub CmdDeleteActivity_Click(sender As Object, e As EventArgs) Handles cmdDeleteActivity.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String

        'Ελέγχει αρχικά αν η δραστηριότητα δεν έχει εγκριθεί από το ΔΔΚ, αν έχει εγκριθεί δεν επιτρέπει την Διαγραφή
        If IsNothing(dgvActivities.CurrentRow) = False Then
            Dim ActivityID As Integer = dgvActivities.CurrentRow.Cells("ActivityID").Value

            ' A rights value of 1 blocks deletion and names the other teacher. A value of 2 shows
            ' a notice but lets deletion continue. Any other value continues silently.
            Dim CurrentTeacherRights As Integer = CurrentTeacherHasRightToEditActivity(ActivityID)

            If IsApprovedByDDK(ActivityID) Then
                MsgBox("Η δραστηριότητα έχει ήδη εγκριθεί από τον υπεύθυνο του ΔΔΚ και δεν μπορούν να γίνουν αλλαγές. Επεξεργασία/Διαγρφή μπορεί να γίνει μόνο αν αναιρεθεί η έγκριση.", MsgBoxStyle.OkOnly, "Δραστηριότητα Κλειδωμένη")
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf CurrentTeacherRights = 1 Then
                ' Apostrophes in the current teacher's name are doubled for the SQL literal. If no
                ' other teacher's row comes back, the message shows an empty name.
                sql = "SELECT ActTeacherName FROM Activities WHERE ActivityID=" & ActivityID & " AND ActTeacherName <> '" & Replace(TeacherName, "'", "''") & "'"

                Dim EditLimitedToTeacher As DataTable = RunSqlAccessR(sql, -10, 0)
                Dim OtherTeacherName As String = ""
                If EditLimitedToTeacher.Rows.Count > 0 Then
                    OtherTeacherName = EditLimitedToTeacher.Rows(0)!ActTeacherName
                End If

                MsgBox("Η δραστηριότητα είναι κλειδωμένη. Επεξεργασία/Διαγρφή μπορεί να γίνει μόνο από τον/την:" & vbNewLine & OtherTeacherName, MsgBoxStyle.OkOnly, "Δραστηριότητα Κλειδωμένη")
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf CurrentTeacherRights = 2 Then
                MsgBox("Η δραστηριότητα είναι κλειδωμένη." & vbNewLine & "Ως διαχειριστής μπορείτε να επεξεργαστείτε την δραστηριότητα.", MsgBoxStyle.OkOnly, "Δραστηριότητα Κλειδωμένη")
            End If

            sql = "SELECT ActAM FROM Activities_ActAM where ActivityID=" & ActivityID
            Dim StudentsAssignedDT As DataTable = RunSqlAccessR(sql, -10, 0)

            Dim StudentsAssigned As String = ""
            For Each Row As DataRow In StudentsAssignedDT.Rows
                StudentsAssigned += Row!ActAM & ","
            Next
            If StudentsAssigned.Length > 0 Then StudentsAssigned = Strings.Left(StudentsAssigned, StudentsAssigned.Length - 1)

            Dim DaysString() As String = Split(dgvActivities.CurrentRow.Cells("Ημερομηνία(ες)").Value, ";")

            'New way handling Activities Days
            Dim DaysDT() As Date
            Dim DaysDTCounter As Integer
            ' Each date string is converted to Date on assignment, so a text that is not a valid
            ' date throws here.
            For Each aDay As String In DaysString
                ReDim Preserve DaysDT(DaysDTCounter)
                DaysDT(DaysDTCounter) = aDay
                DaysDTCounter += 1
            Next

            Dim bActivityisAfterSchoolHours As Boolean = False
            If dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value = "99;99" Then bActivityisAfterSchoolHours = True

            Dim PeriodsStart As Integer = 0
            Dim PeriodsEnd As Integer = 0
            ' A value containing " - " gives a start and end period. The after-school text leaves
            ' both at 0. Any other value is one period used as both bounds; for example, "5" gives
            ' 5 to 5.
            If InStr(dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value, " - ") Then
                Dim PeriodsString() As String = Split(dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value, " - ")
                PeriodsStart = PeriodsString(0)
                PeriodsEnd = PeriodsString(1)
            ElseIf dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value = "Εκτός ωραρίου σχολείου" Then
            Else
                PeriodsStart = CType(dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value, Integer)
                PeriodsEnd = CType(dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value, Integer)
            End If

            Dim CountStudentsWithPresenceChecked As Integer = 0
            ' The absence check is skipped only when the period cell reads "99;99".
            If bActivityisAfterSchoolHours = False Then
                'Θέλουμε να βρούμε τους μαθητές που είναι μέσα στη Δραστηριότητα.
                'H ημερομηνία είναι ξεχωριστή από την Περίοδο.
                Dim ArrayCheckStudentsAssigned() As String = Nothing

                ' Collects the assigned students' ActAM values, growing the array by one slot per
                ' row; it stays Nothing when no students are assigned.
                sql = "SELECT ActAM FROM Activities_ActAM WHERE ActivityID=" & ActivityID & ""
                Dim CheckStudentsAssignedDT As DataTable = RunSqlAccessR(sql, -10, 0)
                For Each CheckStudentsAssignedRow As DataRow In CheckStudentsAssignedDT.Rows
                    If IsNothing(ArrayCheckStudentsAssigned) Then
                        ReDim ArrayCheckStudentsAssigned(0)
                    Else
                        ReDim Preserve ArrayCheckStudentsAssigned(ArrayCheckStudentsAssigned.Length)
                    End If
                    ArrayCheckStudentsAssigned(ArrayCheckStudentsAssigned.Length - 1) = CheckStudentsAssignedRow!ActAM
                Next


                Dim ArrayDates() As String = Nothing
                For Each aDate In DaysDT
                    If IsNothing(ArrayDates) Then
                        ReDim ArrayDates(0)
                    Else
                        ReDim Preserve ArrayDates(ArrayDates.Length)
                    End If
                    ' Each date is quoted for the SQL IN list; two days give
                    ' 'yyyy/MM/dd','yyyy/MM/dd'.
                    ArrayDates(ArrayDates.Length - 1) = "'" & aDate.ToString("yyyy/MM/dd") & "'"
                Next
                Dim DateString2 As String = Join(ArrayDates, ",")


                ' Returns students with an Absence record on any of the activity's dates, within
                ' the inclusive period range.
                sql = "SELECT Class, AM, LastName, FirstName FROM Students" & " WHERE StudentID IN (SELECT StudentID FROM Absence WHERE AbDate IN (" & DateString2 & ") AND Period>=" & PeriodsStart & " AND Period<=" & PeriodsEnd & " )"
                Dim via_db As DataTable = RunSqlAccessR(sql, -10, 0)
                If via_db.Rows.Count > 0 Then
                    Dim Message2 As String = ""
                    Dim bAtLeast As Boolean = False

                    For Each aRow As DataRow In via_db.Rows
                        ' Only absent students who are also assigned count, matched by AM against
                        ' ActAM. The first 24 are listed, the 25th adds a single "and others"
                        ' line, and later ones are only counted.
                        If IsNothing(ArrayCheckStudentsAssigned) = False AndAlso ArrayCheckStudentsAssigned.Contains(aRow!AM) Then
                            CountStudentsWithPresenceChecked += 1
                            If CountStudentsWithPresenceChecked < 25 Then
                                Dim cRow As String = aRow!Class & " " & aRow!AM & " " & aRow!LastName & " " & aRow!FirstName
                                Message2 = Message2 & cRow & vbNewLine
                                bAtLeast = True
                            ElseIf CountStudentsWithPresenceChecked = 25 Then
                                Message2 = Message2 & "και άλλοι..." & vbNewLine
                            End If
                        End If
                    Next

                    ' Any assigned student with a recorded absence blocks the whole deletion.
                    If bAtLeast = True Then
                        Message2 = Message2 & "Για τους πιο πάνω μαθητές έχουν ήδη περαστεί απουσίες." & vbNewLine & "Η διαγραφή δεν μπορεί να συνεχίσει."
                        MsgBox(Message2, MsgBoxStyle.OkOnly, "Αδύνατη διαγραφή")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
            End If


            If MsgBox("Σίγουρα θέλετε να διαγράψετε την επιλεγμένη δραστηριότητα;" & vbNewLine & "Όνομα Δραστηριότητας: " & dgvActivities.CurrentRow.Cells("Όνομα").Value & vbNewLine & "Περιγραφή: " & dgvActivities.CurrentRow.Cells("Περιγραφή").Value, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Επιβεβαίωση διαγραφής") = MsgBoxResult.Yes Then
                ' The activity row is deleted first. It is then removed from the cached
                ' Activities_ table, and Activities_ActAM rows whose ActivityID no longer exists
                ' are purged before the grid reloads. That purge query removes orphan links of any
                ' activity, not only this one.
                sql = "DELETE FROM Activities WHERE ActivityID=" & dgvActivities.CurrentRow.Cells("ActivityID").Value & ";"
                RunSqlAccessR(sql, -10, 0)

                ' CurrentRow can still be read here because the grid is not reloaded until
                ' LoadActivities runs.
                Dim ActivitiesActivityID As DataRow() = Activities_.Select("ActivityID = " & dgvActivities.CurrentRow.Cells("ActivityID").Value)
                For Each row As DataRow In ActivitiesActivityID
                    Activities_.Rows.Remove(row)
                Next

                sql = "DELETE FROM Activities_ActAM WHERE ActivityID NOT IN (SELECT ActivityID FROM Activities)"
                RunSqlAccessR(sql, -10, 0)
                LoadActivities()
            Else
                MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση διαγραφής")
            End If
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα.", MsgBoxStyle.Information, "Επιλέξτε δραστηριότητα")
        End If
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Keeps a selection near CurrentlySelectedRow after rows are hidden. A cell's Visible is False
    ''' when its row is hidden, so the method scans forward for a visible row and scans backward if
    ''' it runs off the end. Each index is clamped to RowCount-1 so the scan can pass the end
    ''' safely. Example: with 5 rows, a start of 3 and rows 3 and 4 hidden, the forward scan reaches
    ''' 5, then the backward scan stops at row 2. A value of -1 selects nothing, but the selection
    ''' handler still runs.
    ''' </summary>
    Private Sub SelectAppropriateRow(CurrentlySelectedRow As Integer)
        If CurrentlySelectedRow <> -1 Then
            If dgvActivities.RowCount > 0 Then
                Dim SelectRow As Boolean = False
                While (dgvActivities.Rows(If(CurrentlySelectedRow <= dgvActivities.RowCount - 1, CurrentlySelectedRow, dgvActivities.RowCount - 1)).Cells("Όνομα").Visible = False And CurrentlySelectedRow <= dgvActivities.RowCount - 1)
                    CurrentlySelectedRow += 1
                End While

                If CurrentlySelectedRow = dgvActivities.RowCount Then
                    While (dgvActivities.Rows(If(CurrentlySelectedRow <= dgvActivities.RowCount - 1, CurrentlySelectedRow, dgvActivities.RowCount - 1)).Cells("Όνομα").Visible = False And CurrentlySelectedRow >= 0)
                        CurrentlySelectedRow -= 1
                        If CurrentlySelectedRow < 0 Then
                            Exit While
                        End If
                    End While
                    ' If every row is hidden, the backward scan ends below 0 and nothing is
                    ' selected.
                    If CurrentlySelectedRow >= 0 Then SelectRow = True
                Else
                    SelectRow = True
                End If

                If SelectRow = True Then
                    ' The current cell is set only when the row found is visible.
                    If dgvActivities.Rows(If(CurrentlySelectedRow <= dgvActivities.RowCount - 1, CurrentlySelectedRow, dgvActivities.RowCount - 1)).Cells("Όνομα").Visible = True Then dgvActivities.CurrentCell = dgvActivities.Rows(If(CurrentlySelectedRow <= dgvActivities.RowCount - 1, CurrentlySelectedRow, dgvActivities.RowCount - 1)).Cells("Όνομα")
                End If
            End If
        End If
        DgvActivities_SelectionChanged(dgvActivities, Nothing)
    End Sub

    Private Sub DgvActivities_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvActivities.CellDoubleClick
        ' A RowIndex of -1 is the column header, so double-clicking it does not open the editor.
        If e.RowIndex <> -1 Then EditActivity()
    End Sub

    Private Sub CmdCopyActivity_Click(sender As Object, e As EventArgs) Handles cmdCopyActivity.Click
        If IsNothing(dgvActivities.CurrentRow) = False Then
            If MsgBox("Σίγουρα θέλετε να αντιγράψετε την επιλεγμένη δραστηριότητα;" & vbNewLine & "Όνομα Δραστηριότητας: " & dgvActivities.CurrentRow.Cells("Όνομα").Value & vbNewLine & "Περιγραφή: " & dgvActivities.CurrentRow.Cells("Περιγραφή").Value, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Επιβεβαίωση αντιγραφής") = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor

                ' FrmAddActivity gets the selected ActivityID with CopyActivity set, is shown
                ' modally and then disposed; the grid reloads afterwards to show the copy.
                With FrmAddActivity
                    .ActivityID = dgvActivities.CurrentRow.Cells("ActivityID").Value
                    .CopyActivity = True
                    .ShowDialog()
                    .Dispose()
                End With

                LoadActivities()

                Me.Cursor = Cursors.Default
            Else
                MsgBox("Η αντιγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση αντιγραφής")
            End If
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα.", MsgBoxStyle.Information, "Επιλέξτε δραστηριότητα")
        End If
    End Sub
End Class
