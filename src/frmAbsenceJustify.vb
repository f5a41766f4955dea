' Shows, for one school class and one date, which students were absent in each teaching period,
' and lets the user set a justification per period that is saved to tblJustifyAbsence. Loading the
' form fills the class list, and a change of class or date rebuilds the week grid through
' ShowClassAbsents. Combo edits in that grid mark the form dirty. SaveChanges, ShowClassAbsents
' and FormClosing share the is_Dirty flag and the "(*)" title marker: each either saves or
' discards pending edits and then clears both. Selecting a student row refreshes the per-student
' totals panel, and the print button renders a landscape page header.
Imports System.Globalization

Public Class frmAbsenceJustify

    ''' <summary>
    ''' Class name shown as the only row of the class list when chkShowAll is unchecked; it has to
    ''' be set before the form loads, because LoadClasses reads it during Load.
    ''' </summary>
    Public Property YTClass As String
    ''' <summary>
    ''' Set by SetIsDirty on any grid cell value change. It is cleared after a save, after a discard
    ''' in either prompt, and at the end of every grid rebuild.
    ''' </summary>
    Dim is_Dirty As Boolean = False

    ''' <summary>
    ''' Appends "(*)" to the title only when the last three characters are not already "(*)", so
    ''' repeated edits never stack the marker. Every reset path strips exactly those three
    ''' characters.
    ''' </summary>
    Private Sub SetIsDirty(sender As Object, e As EventArgs)
        is_Dirty = True
        If Microsoft.VisualBasic.Right(Me.Text, 3) <> "(*)" Then Me.Text &= "(*)"
        Me.lblSaveMessage.Text = "Τα στοιχεία που εμφανίζονται δεν περιλαμβάνουν τις αλλαγές που δεν είναι αποθηκευμένες."
    End Sub
    ''' <summary>
    ''' Walks the control tree recursively and hooks SetIsDirty to CellValueChanged on every
    ''' DataGridView it finds, nested ones included. It runs once from Load, after LoadClasses, so
    ''' the first grid fill happens before this hook exists.
    ''' </summary>
    Private Sub AddDirtyEvent(ByVal ctrl As Control)
        For Each c As Control In ctrl.Controls
            If TypeOf c Is DataGridView Then
                Dim dgv As DataGridView = c
                AddHandler dgv.CellValueChanged, AddressOf SetIsDirty
            End If
            If c.Controls.Count > 0 Then AddDirtyEvent(c)
        Next
    End Sub

    Private Sub FrmAbsenceJustify_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Moves focus off the grid first, so an open cell edit is ended and its value change can
        ' set is_Dirty before the flag is checked.
        cmdSave.Focus()
        ' Yes saves and lets the form close. No drops the marker and closes without saving. Cancel
        ' sets e.Cancel, which keeps the form open with the edits intact.
        If is_Dirty Then
            Dim response = MsgBox("Υπάρχουν αλλαγές που χρειάζονται αποθήκευση." & vbNewLine &
                                  "Θέλετε να αποθηκεύσετε τις αλλαγές;",
                                  MsgBoxStyle.Information + MsgBoxStyle.YesNoCancel, "Αποθήκευση")
            If response = vbYes Then
                SaveChanges()
            ElseIf response = vbNo Then
                is_Dirty = False
                If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
                    Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
                End If
                Me.lblSaveMessage.Text = ""
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the justifications for the selected date. Only students whose DataRow has changed
    ''' are touched, and each is rewritten in full: every existing row for that student and date is
    ''' deleted, then one row per period is inserted.
    ''' </summary>
    Private Sub SaveChanges()
        If Not is_Dirty Then
            MsgBox("Δεν υπάρχουν αλλαγές που να χρειάζονται αποθήκευση." & vbNewLine &
                   "Η αποθήκευση ακυρώθηκε.", MsgBoxStyle.Information, "Αποθήκευση")
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        ' With no bound table there is nothing to read. The cursor is restored here because the
        ' normal reset further down is skipped.
        If IsNothing(dgvWeek.DataSource) Then
            MsgBox("Δεν υπάρχουν αρκετά δεδομένα για να προχωρήσει η αποθήκευση", vbInformation, "Αδύνατη αποθήκευση")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim targetTable As DataTable = dgvWeek.DataSource
        ' GetChanges returns only added or modified rows, or Nothing when the table has no
        ' changes.
        Dim myTableC As DataTable = targetTable.GetChanges()
        Dim sql As String
        ' The number of periods written per student comes from DecideOrario for the picked date.
        ' If it returns 7, columns "Χαρ. 1" to "Χαρ. 7" are read and seven rows are inserted.
        Dim DayPeriods As Integer = DecideOrario(Me.DateTimePicker1.Value)

        If Not IsNothing(myTableC) Then
            For Each dr As DataRow In myTableC.Rows
                ' A deleted DataRow cannot be read for its current StudentID, so it is skipped
                ' rather than rewritten.
                If dr.RowState = DataRowState.Deleted Then Continue For
                ' Deleting first makes the later inserts replace the date's entries instead of
                ' adding duplicates. After a save, each changed student has exactly DayPeriods
                ' rows for that date, and empty cells are stored as empty text.
                sql = "DELETE FROM tblJustifyAbsence " & _
                " WHERE StudentID = " & dr("StudentID") & " AND AbDate = '" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "';"
                RunSqlAccessR(sql, -10, 0)

                For iper As Integer = 1 To DayPeriods
                    sql = "INSERT INTO tblJustifyAbsence (StudentID, Period, AbDate, AbJustification) " & _
                        "VALUES (" & dr("StudentID") & "," & iper & ",'" & DateTimePicker1.Value.ToString("yyyy/MM/dd") & "', '" & Replace(dr("Χαρ. " & iper).ToString(), "'", "''") & "');"
                    RunSqlAccessR(sql, -10, 0)
                Next
            Next
        Else
            ' When the table reports no changes, no SQL runs, but the same success message and
            ' marker reset below still follow.
            is_Dirty = False
        End If
        Me.Cursor = Cursors.Default
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία.", vbInformation, "Αποθήκευση")

        is_Dirty = False
        If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
            Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
        End If
        Me.lblSaveMessage.Text = ""
    End Sub

    Private Sub FrmAbsenceJustify_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Clears the totals labels so nothing is shown until CalculateTotals fills them for a
        ' selected row.
        lbltotAbs.Text = ""
        lblTotDel.Text = ""
        lblUnc.Text = ""
        lblUnjustified.Text = ""
        lblJustified.Text = ""
        lblNotClassified.Text = ""
        lblJustifyDoctor.Text = ""
        lblJustifyParent.Text = ""
        lblExpelled.Text = ""

        ' LoadClasses builds the grid for the current picker date. If the server date differs,
        ' assigning the picker raises ValueChanged, and that rebuilds the grid again for the
        ' server date.
        LoadClasses()
        AddDirtyEvent(Me)
        ' The dates are compared as "yyyy/MM/dd" strings, so only the day counts and the time of
        ' day is ignored. When the days already match, no second rebuild happens.
        If DateTimePicker1.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            DateTimePicker1.Value = GetDateTimeFromSQLServer()
        End If

    End Sub

    Private Sub LoadClasses()
        ' The Handles-clause subscription is detached while the new DataSource is bound, so the
        ' selection change raised by binding does not rebuild the week grid halfway through. It is
        ' reattached afterwards, and the rebuild is then done once, explicitly.
        RemoveHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        Dim TableAbsents As New DataTable
        TableAbsents.Columns.Add("Τμήμα", Type.GetType("System.String"))

        ' When checked, every class from GetYTClasses is listed. Otherwise only YTClass is listed.
        ' An empty list leaves dgvClasses without a current cell, and ShowClassAbsents then skips
        ' the grid build.
        If chkShowAll.Checked Then
            For Each tmima As String In GetYTClasses()
                Dim row = TableAbsents.NewRow()
                row("Τμήμα") = tmima
                TableAbsents.Rows.Add(row)
            Next
        Else
            Dim row = TableAbsents.NewRow()
            row("Τμήμα") = YTClass
            TableAbsents.Rows.Add(row)
        End If

        dgvClasses.DataSource = TableAbsents
        AddHandler dgvClasses.SelectionChanged, AddressOf DgvClasses_SelectionChanged
        ' Called directly because rebinding may leave the selection unchanged, and the week grid
        ' must still follow the new list.
        DgvClasses_SelectionChanged(dgvClasses, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds dgvWeek for the selected class and date. It finds the students, adds a lesson
    ''' column and a justification combo per period, colours the period cells from the timetable and
    ''' the absence records, merges rows that belong to the same short AM, and loads the saved
    ''' justifications. Pending edits are saved or discarded first, because the rebind replaces the
    ''' table they live in.
    ''' </summary>
    Private Sub ShowClassAbsents()
        Dim datePeriod As String = DateTimePicker1.Value.ToString("yyyy/MM/dd")
        Dim TotalPeriod As Integer
        Dim sqlWeekDayName As String

        If is_Dirty Then
            ' This prompt offers only Yes or No, so a rebuild can never be cancelled. No throws
            ' the edits away.
            Dim response = MsgBox("Υπάρχουν αλλαγές που χρειάζονται αποθήκευση." & vbNewLine &
                                  "Θέλετε να αποθηκεύσετε τις αλλαγές;", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Αποθήκευση")
            If response = vbYes Then
                SaveChanges()
            Else
                is_Dirty = False
                If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
                    Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
                End If
                Me.lblSaveMessage.Text = ""
            End If
        End If

        ' Without a selected class the grid is left as it is, and only the dirty state is reset
        ' below.
        If Not IsNothing(dgvClasses.CurrentCell) Then
            'find Max limit of delays to excuse
            '---------------------------------------
            Dim tDelay2Count As Integer = 0
            Dim sql = "SELECT Delay2Count FROM Settings"
            Dim t As DataTable = RunSqlAccessR(sql, -10, 0)
            ' A null or zero Delay2Count leaves the threshold at 0. Settings must hold at least
            ' one row, because Rows(0) is read unconditionally.
            If Not IsDBNull(t.Rows(0)("Delay2Count")) AndAlso t.Rows(0)("Delay2Count") <> 0 Then
                tDelay2Count = CInt(t.Rows(0)("Delay2Count"))
            End If
            '---------------------------------------

            TotalPeriod = DecideOrario(Me.DateTimePicker1.Value)

            ' The class cell value is the class name used in all later class queries.
            Dim ClassName As String = dgvClasses.CurrentCell.Value

            sqlWeekDayName = GetDayNameByDate(DateTimePicker1.Value)

            Me.Cursor = Cursors.WaitCursor

            'στην Parousies αποθηκεύονται μόνο τα ΑΜ των μαθητών που έκαναν παρουσίες
            'αυτά τα ΑΜ μπορεί να δηλώνονται από το τμήμα όπου ανήκει ο μαθητής ή από την επιλογή του μαθητή
            'στην πρώτη περίπτωση το ΑΜ είναι πλήρες και στην δεύτερη το ΑΜ μπορεί να είναι μικρότερο του πλήρους
            'ενδιαφερόμαστε για απουσίες από την επιλογή του μαθητή στην δεύτερη περίπτωση (το πολύ για την πρώτη)

            'βρίσκουμε ποιοι μαθητές είτε ανήκουν στο τμήμα ή έχουν επίλεξει το μάθημα που δίνει το τμήμα
            sql = "SELECT AM FROM Students WHERE Class='" & Replace(ClassName, "'", "''") & "'"
            Dim tStudents As DataTable = RunSqlAccessR(sql, -10, 0)
            ' s0 lists the class members' AM values. "NULL" replaces an empty list so that IN
            ' (NULL) stays valid SQL and matches nothing.
            Dim s0 As String = String.Join(",", tStudents.AsEnumerable.Select(Function(row) row("AM")).ToArray())
            If s0 = "" Then s0 = "NULL"

            'προσθέτουμε και μαθητές που δεν αποτελούν μέλη του τμήματος αλλά κάνουν μάθημα (αν τους έχουν περάσει παρουσίες)
            sql = "SELECT AM FROM Students WHERE RIGHT(AM," & AM_Length & ") IN (" & s0 & ") " & _
                  " OR AM IN (" & s0 & ")"
            ' Widens the set to students whose AM ends with a member's AM. For example, with
            ' AM_Length 3 and a member AM of 123, a student whose AM is 45123 is also included.
            Dim tStudentsAll As DataTable = RunSqlAccessR(sql, -10, 0)
            Dim sall As String = String.Join(",", tStudentsAll.AsEnumerable.Select(Function(row) row("AM")).ToArray())
            If sall = "" Then sall = "NULL"

            ' Keeps only students with an absence record on the date that counts. Either Delay is
            ' above the threshold, or Delay is 0 and Uniform, Disturb and GoneToActivity are all
            ' 0. With a threshold of 2, Delay 3 is kept and Delay 1 is dropped. DISTINCT gives one
            ' row per student.
            sql = "SELECT DISTINCT Students.StudentID, AM, LastName AS Επώνυμο, FirstName AS Όνομα" & _
         " FROM Students" & _
         " JOIN Absence on Students.StudentID=Absence.StudentID" & _
        " WHERE AM IN (" & sall & ") AND AbDate='" & datePeriod & "' AND ((Delay > " & tDelay2Count & ") OR (Delay = 0 AND (Uniform=0 And Disturb=0 And GoneToActivity=0)))"

            Dim TableStudents As DataTable = RunSqlAccessR(sql, -10, 0)

            Dim sstudents As String = String.Join(",", TableStudents.AsEnumerable.Select(Function(row) row("StudentID")).ToArray())
            ' sstudents holds StudentIDs for the IN clauses below. sstudentsIDs holds the matching
            ' AM values for the membership test that follows.
            Dim sstudentsIDs() As Object = TableStudents.AsEnumerable.Select(Function(row) row("AM")).ToArray()

            Dim selectString As String = "AM>" & AM_Kanenas & ""
            ' For each long AM whose last AM_Length characters are not yet among the listed AMs,
            ' the student with that short AM is looked up and added. This gives the merge step
            ' further down a target row. The lookup assumes such a student exists, because it
            ' reads Rows(0).
            Dim fl() As DataRow = TableStudents.Select(selectString)
            For Each tRow In fl
                If Not sstudentsIDs.Contains(Microsoft.VisualBasic.Right(tRow("AM"), AM_Length)) Then
                    sstudents += "," & RunSqlAccessR("SELECT StudentID FROM Students WHERE AM = " & Microsoft.VisualBasic.Right(tRow("AM"), AM_Length), -10, 0).Rows(0).Item("StudentID")
                End If
            Next

            ' When no student qualifies, TableStudents keeps the shape of the earlier query, with
            ' no period columns, and the grid shows it as it is.
            If sstudents <> "" Then
                ' Builds blank text columns in pairs, "Nη Περ." for the lesson and "Χαρ. N" for
                ' the justification, plus the all-periods column "Χ". Eight pairs are built when
                ' TotalPeriod is 8, and seven otherwise.
                If TotalPeriod = 8 Then
                    sql = "SELECT DISTINCT Students.StudentID, AM, LastName AS Επώνυμο, FirstName AS Όνομα," &
                            " '' AS [1η Περ.], '' AS [Χαρ. 1]," &
                            " '' AS [2η Περ.], '' AS [Χαρ. 2]," &
                            " '' AS [3η Περ.], '' AS [Χαρ. 3]," &
                            " '' AS [4η Περ.], '' AS [Χαρ. 4]," &
                            " '' AS [5η Περ.], '' AS [Χαρ. 5]," &
                            " '' AS [6η Περ.], '' AS [Χαρ. 6]," &
                            " '' AS [7η Περ.], '' AS [Χαρ. 7]," &
                            " '' AS [8η Περ.], '' AS [Χαρ. 8]," &
                            " '' AS Χ" &
                            " FROM Students" &
                            " WHERE StudentID IN (" & sstudents & ")" &
                            " ORDER BY LastName, FirstName, AM"
                    TableStudents = RunSqlAccessR(sql, -10, 0)
                Else
                    sql = "SELECT DISTINCT Students.StudentID, AM, LastName AS Επώνυμο, FirstName AS Όνομα," &
                        " '' AS [1η Περ.], '' AS [Χαρ. 1]," &
                        " '' AS [2η Περ.], '' AS [Χαρ. 2]," &
                        " '' AS [3η Περ.], '' AS [Χαρ. 3]," &
                        " '' AS [4η Περ.], '' AS [Χαρ. 4]," &
                        " '' AS [5η Περ.], '' AS [Χαρ. 5]," &
                        " '' AS [6η Περ.], '' AS [Χαρ. 6]," &
                        " '' AS [7η Περ.], '' AS [Χαρ. 7]," &
                        " '' AS Χ" &
                        " FROM Students" &
                        " WHERE StudentID IN (" & sstudents & ")" &
                        " ORDER BY LastName, FirstName, AM"
                    TableStudents = RunSqlAccessR(sql, -10, 0)
                End If
            End If
            ' Clearing the columns first drops the combo columns inserted for the previous class
            ' or date, so auto-generation starts fresh from the new table.
            dgvWeek.Columns.Clear()
            dgvWeek.DataSource = TableStudents

            ' Every column starts read-only and unsortable. Only the combo columns inserted below
            ' are made editable.
            For Each column As DataGridViewColumn In dgvWeek.Columns
                column.ReadOnly = 1 'True
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            dgvWeek.Columns("StudentID").Visible = 0 'False

            Dim ColIndex As Integer

            For i As Integer = 1 To TotalPeriod
                If dgvWeek.Columns.Contains(i & "η Περ.") Then
                    dgvWeek.Columns(i & "η Περ.").ReadOnly = True
                    dgvWeek.Columns(i & "η Περ.").SortMode = DataGridViewColumnSortMode.NotSortable
                End If
                If dgvWeek.Columns.Contains("Χαρ. " & i) Then
                    ' The text column is swapped for a combo column at the same index.
                    ' DataPropertyName keeps it bound to the same DataTable column, so a choice
                    ' lands where SaveChanges reads it.
                    ColIndex = dgvWeek.Columns("Χαρ. " & i).Index
                    dgvWeek.Columns.Remove("Χαρ. " & i)
                    'insert new column in the current column index
                    Dim cn As New DataGridViewComboBoxColumn
                    With cn
                        .Width = 150
                        .Items.Add("Αχαρακτήριστη")
                        .Items.Add("Αδικαιολόγητη")
                        .Items.Add("Αποβολή")
                        .Items.Add("Δικαιολογημένη Ιατρού")
                        .Items.Add("Δικαιολογημένη Γονέα/Κηδεμόνα")
                        .Name = "Χαρ. " & i
                        .DataPropertyName = "Χαρ. " & i
                        .HeaderText = "Χαρ."
                        .ReadOnly = 0 'False
                        .SortMode = DataGridViewColumnSortMode.NotSortable
                    End With

                    dgvWeek.Columns.Insert(ColIndex, cn)
                End If
            Next

            ' "Χ" gets the same five choices. Cb_selectedIndexChanged copies a choice made here
            ' into every "Χαρ. N" cell of the row.
            If dgvWeek.Columns.Contains("Χ") Then
                ColIndex = dgvWeek.Columns("Χ").Index
                dgvWeek.Columns.Remove("Χ")
                Dim cn As New DataGridViewComboBoxColumn
                With cn
                    .Width = 150
                    .Items.Add("Αχαρακτήριστη")
                    .Items.Add("Αδικαιολόγητη")
                    .Items.Add("Αποβολή")
                    .Items.Add("Δικαιολογημένη Ιατρού")
                    .Items.Add("Δικαιολογημένη Γονέα/Κηδεμόνα")
                    .Name = "Χ"
                    .DataPropertyName = "Χ"
                    .HeaderText = "Χαρ. Όλων"
                    .ReadOnly = 0 'False
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                End With

                dgvWeek.Columns.Insert(ColIndex, cn)
            End If

            ' SetIsDirty is detached while cells are filled from the database, so loading never
            ' marks the form dirty. It is reattached once filling ends.
            RemoveHandler dgvWeek.CellValueChanged, AddressOf SetIsDirty
            Dim tableSubjects As DataTable = Nothing
            If sstudents <> "" Then
                ' Collects, for each listed student, the lessons on this weekday, reached through
                ' their class or through their StudentChoices entries. The teacher name is written
                ' in red into the matching period cell to mark a scheduled lesson.
                sql = "SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd" & _
                                " FROM TimeTable" & _
                                " JOIN (SELECT StudentID, Class AS TmSynd FROM Students WHERE StudentID IN (" & sstudents & ") UNION SELECT StudentID, Choice AS TmSynd FROM StudentChoices WHERE StudentID IN (" & sstudents & ")) AS A on a.TmSynd=TimeTable.TmSynd" & _
                                " WHERE Day='" & sqlWeekDayName & "' ORDER BY Period"
                tableSubjects = RunSqlAccessR(sql, -10, 0)
            End If

            If Not IsNothing(tableSubjects) Then
                For Each rSubject As DataRow In tableSubjects.Rows
                    For Each rStudent As DataGridViewRow In dgvWeek.Rows
                        If rStudent.Cells("StudentID").Value = rSubject("StudentID") Then
                            rStudent.Cells(rSubject("Period") & "η Περ.").Value = rSubject("TeacherName")
                            rStudent.Cells(rSubject("Period") & "η Περ.").Style.ForeColor = Color.Red
                        End If
                    Next
                Next
            End If

            Dim tableAbsents As DataTable = Nothing
            If sstudents <> "" Then
                ' Absence records on the date for lessons in the students' timetables, joined by
                ' period and TmSynd, first through class and then through choices. A.StudentID is
                ' the student timetabled for the lesson, and abStudentID is the student the record
                ' belongs to.
                sql = "SELECT DISTINCT A.StudentID, Absence.StudentID AS abStudentID, Teacher, Absence.Period, Absence.Subject, Absence.TmSynd, Delay, ExcusePermit, Uniform, Disturb" & _
                            " FROM Absence" & _
                            " JOIN (SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd" & _
                            " FROM [TimeTable]" & _
                            " JOIN (SELECT StudentID, [Class] AS TmSynd FROM [Students] WHERE StudentID IN (" & sstudents & ")) AS A on a.TmSynd=TimeTable.TmSynd" & _
                            " WHERE Day='" & sqlWeekDayName & "' ) AS A on a.Period=Absence.Period and a.TmSynd=Absence.TmSynd" & _
                            " WHERE AbDate='" & datePeriod & "'" & _
                            " UNION" & _
                            " SELECT DISTINCT A.StudentID, Absence.StudentID AS abStudentID, Teacher, Absence.Period, Absence.Subject, Absence.TmSynd, Delay, ExcusePermit, Uniform, Disturb" & _
                            " FROM absence" & _
                            " JOIN (SELECT Studentid, TeacherName, Period, Subject, TimeTable.TmSynd" & _
                            " FROM [TimeTable]" & _
                            " JOIN (SELECT StudentID, [Choice] AS TmSynd FROM [StudentChoices] WHERE StudentID IN (" & sstudents & ")) AS A on a.TmSynd=TimeTable.TmSynd" & _
                            " WHERE Day='" & sqlWeekDayName & "' ) AS A on a.Period=Absence.Period and a.TmSynd=Absence.TmSynd" & _
                            " WHERE AbDate='" & datePeriod & "'" & _
                            " ORDER BY Period"
                tableAbsents = RunSqlAccessR(sql, -10, 0)
            End If

            If Not IsNothing(tableAbsents) Then
                For Each rAbsent As DataRow In tableAbsents.Rows
                    For Each rStudent As DataGridViewRow In dgvWeek.Rows
                        ' Every timetabled student of that lesson gets black text, so a red name
                        ' means no record exists for that period. The recorded student's cell
                        ' background is then set below.
                        If rStudent.Cells("StudentID").Value = rAbsent("StudentID") Then
                            rStudent.Cells(rAbsent("Period") & "η Περ.").Value = rAbsent("Teacher")
                            rStudent.Cells(rAbsent("Period") & "η Περ.").Style.ForeColor = Color.Black
                        End If
                    Next
                    ' Delay 0 means a red background, which is overwritten with yellow when
                    ' Uniform or Disturb is set. Any nonzero Delay means green. Because the
                    ' records arrive ordered by period, a later record for the same cell
                    ' overwrites an earlier one.
                    If rAbsent("Delay") = 0 Then
                        For Each rStudent As DataGridViewRow In dgvWeek.Rows
                            If rStudent.Cells("StudentID").Value = rAbsent("abStudentID") Then
                                rStudent.Cells(rAbsent("Period") & "η Περ.").Value = rAbsent("Teacher")
                                rStudent.Cells(rAbsent("Period") & "η Περ.").Style.BackColor = Color.Red
                            End If
                        Next
                        If rAbsent("Uniform") Or rAbsent("Disturb") Then
                            For Each rStudent As DataGridViewRow In dgvWeek.Rows
                                If rStudent.Cells("StudentID").Value = rAbsent("abStudentID") Then
                                    rStudent.Cells(rAbsent("Period") & "η Περ.").Value = rAbsent("Teacher")
                                    rStudent.Cells(rAbsent("Period") & "η Περ.").Style.BackColor = Color.Yellow
                                End If
                            Next
                        End If
                    Else
                        For Each rStudent As DataGridViewRow In dgvWeek.Rows
                            If rStudent.Cells("StudentID").Value = rAbsent("abStudentID") Then
                                rStudent.Cells(rAbsent("Period") & "η Περ.").Value = rAbsent("Teacher")
                                rStudent.Cells(rAbsent("Period") & "η Περ.").Style.BackColor = Color.Green
                            End If
                        Next
                    End If
                Next
            End If

            'organize data to a single row with its respective columns for students with AM lenght>AM_Length
            Dim isAMgt3fixed As Boolean = False
            ' Copies the non-empty cells and colours of each row with a long AM onto the row whose
            ' AM equals its last AM_Length characters, then removes the long row. For example, the
            ' marks on row 45123 move to row 123. Removing a row breaks the For Each, so the scan
            ' restarts until a full pass merges nothing. A long row with no short match stays.
            Do Until isAMgt3fixed = True
                isAMgt3fixed = True
                For Each rStudent As DataGridViewRow In dgvWeek.Rows
                    If rStudent.Cells("AM").Value.ToString.Length > AM_Length Then
                        'search am students to merge
                        For Each tRowMerge As DataGridViewRow In dgvWeek.Rows
                            If tRowMerge.Cells("AM").Value.ToString = Microsoft.VisualBasic.Right(rStudent.Cells("AM").Value.ToString, AM_Length) Then
                                For Each tCell As DataGridViewCell In tRowMerge.Cells
                                    If Not IsNothing(rStudent.Cells(tCell.ColumnIndex).Value) _
                                                AndAlso rStudent.Cells(tCell.ColumnIndex).Value.ToString <> "" _
                                                And tCell.OwningColumn.Name <> "StudentID" And tCell.OwningColumn.Name <> "AM" Then
                                        tRowMerge.Cells(tCell.ColumnIndex).Value = rStudent.Cells(tCell.ColumnIndex).Value
                                        tRowMerge.Cells(tCell.ColumnIndex).Style.ForeColor = rStudent.Cells(tCell.ColumnIndex).Style.ForeColor
                                        tRowMerge.Cells(tCell.ColumnIndex).Style.BackColor = rStudent.Cells(tCell.ColumnIndex).Style.BackColor
                                    End If
                                Next

                                dgvWeek.Rows.Remove(rStudent)
                                isAMgt3fixed = False
                                Exit For
                            End If
                        Next

                        If isAMgt3fixed = False Then
                            Exit For
                        End If
                    End If
                Next
            Loop

            Dim tableExcuses As DataTable = Nothing
            If sstudents <> "" Then
                ' Saved justifications for the date are loaded into the matching "Χαρ. N" cells.
                ' An empty saved text is shown as "Αχαρακτήριστη", which is the inverse of the ''
                ' that SaveChanges writes for an empty cell.
                sql = "SELECT JustifyAbsenceID, StudentID, Period, AbDate, AbJustification" & _
                                  " FROM tblJustifyAbsence" & _
                                  " WHERE AbDate='" & datePeriod & "' AND StudentID IN (" & sstudents & ")" & _
                                  " ORDER BY Period"
                tableExcuses = RunSqlAccessR(sql, -10, 0)
            End If

            If Not IsNothing(tableExcuses) Then
                For Each rExcuse As DataRow In tableExcuses.Rows
                    If rExcuse("AbJustification") <> "" Then
                        For Each rStudent As DataGridViewRow In dgvWeek.Rows
                            If rStudent.Cells("StudentID").Value = rExcuse("StudentID") Then
                                rStudent.Cells("Χαρ. " & rExcuse("Period")).Value = rExcuse("AbJustification")
                            End If
                        Next
                    Else
                        For Each rStudent As DataGridViewRow In dgvWeek.Rows
                            If rStudent.Cells("StudentID").Value = rExcuse("StudentID") Then
                                rStudent.Cells("Χαρ. " & rExcuse("Period")).Value = "Αχαρακτήριστη"
                            End If
                        Next
                    End If
                Next
            End If
            AddHandler dgvWeek.CellValueChanged, AddressOf SetIsDirty

            Me.Cursor = Cursors.Default
        End If
        ' The grid now matches the database, so the flag and the title marker are cleared,
        ' including the path where no class was selected.
        is_Dirty = False
        If Microsoft.VisualBasic.Right(Me.Text, 3) = "(*)" Then
            Me.Text = Microsoft.VisualBasic.Left(Me.Text, Me.Text.Length - 3)
        End If
        Me.lblSaveMessage.Text = ""
        ' Freezing index 3 keeps StudentID, AM, surname and first name in place during horizontal
        ' scrolling. The guard covers a grid with fewer columns.
        If dgvWeek.Columns.Count > 3 Then dgvWeek.Columns(3).Frozen = True
    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' A date change always rebuilds the grid, and that first goes through the save-or-discard
        ' prompt.
        ShowClassAbsents()
    End Sub

    Private Sub DgvClasses_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvClasses.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        ' Opens the totals form modally, in class mode, for the class in the current cell.
        Dim totalsForm As New frmTotals
        totalsForm.chkClass.Checked = True
        totalsForm.lblTeacherOrClass.Text = dgvClasses.CurrentCell.Value
        totalsForm.ShowDialog()
        Me.Cursor = Cursors.Default

        totalsForm = Nothing
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvClasses_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvClasses.DataSourceChanged
        dgvClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    Private Sub ChkShowAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAll.CheckedChanged
        ' Toggling the checkbox rebuilds the class list, which in turn rebuilds the week grid.
        LoadClasses()
    End Sub

    Private Sub DgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged
        ShowClassAbsents()
    End Sub

    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' Totals are refreshed after saving because the saved justifications feed the per-student
        ' counts.
        SaveChanges()
        CalculateTotals()
    End Sub

    Private Sub DgvWeek_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvWeek.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvWeek.CurrentRow) Then
            Dim am As Integer = dgvWeek.CurrentRow.Cells("AM").Value
            ' Resolves the row's AM to a StudentID through Students_. First throws if no entry has
            ' that AM.
            Dim selectedStudentID =
            (From Students In Students_
            Where Students("AM") = dgvWeek.CurrentRow.Cells("AM").Value Select Students("StudentID")).First

            Dim detailsForm As New frmStudentAbsenceDetails
            detailsForm.chkCurrentTeacherOnly.Checked = 0 'False
            detailsForm.chkShowTotalAbsents.Checked = 1 'True
            detailsForm.lblID.Text = selectedStudentID
            detailsForm.ShowDialog()

            Me.Cursor = Cursors.Default
            detailsForm = Nothing
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The grid reuses one editing ComboBox across cells. Removing the handler before adding it
    ''' keeps exactly one subscription, no matter how many times editing starts.
    ''' </summary>
    Private Sub DgvWeek_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvWeek.EditingControlShowing
        Dim cb As System.Windows.Forms.ComboBox = TryCast(e.Control, System.Windows.Forms.ComboBox)
        If Not IsNothing(cb) Then
            RemoveHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
            AddHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Keeps each row's "Χ" cell consistent with its period choices. GetEditedFormattedValue reads
    ''' the pending editor value, so the check sees a selection before it is committed. If the
    ''' edited "Χ" value differs from its stored value, it is first copied into every "Χαρ. N" cell.
    ''' </summary>
    Private Sub Cb_selectedIndexChanged(sender As Object, e As EventArgs)
        Dim targetTable As DataTable
        targetTable = dgvWeek.DataSource

        Dim DayPeriods As Integer = DecideOrario(Me.DateTimePicker1.Value)

        If Not IsNothing(targetTable) Then
            For Each drAbsent As DataRow In targetTable.Rows
                ' Rows deleted from the table have no readable StudentID, so they are skipped.
                If drAbsent.RowState = DataRowState.Deleted Then Continue For
                Dim isSameAbsence As Boolean = True
                Dim newValue As String = Nothing

                For Each rStudent As DataGridViewRow In dgvWeek.Rows
                    If rStudent.Cells("StudentID").Value = drAbsent("StudentID") Then
                        For Each tCell As DataGridViewCell In rStudent.Cells
                            For iper As Integer = 1 To DayPeriods
                                If tCell.OwningColumn.Name = "Χαρ. " & iper Then
                                    Dim tt = tCell.GetEditedFormattedValue(rStudent.Index, DataGridViewDataErrorContexts.Commit)
                                    ' The first period value becomes the reference, and any later
                                    ' period that differs clears isSameAbsence. With seven periods
                                    ' all set to "Αδικαιολόγητη", the flag stays True.
                                    If Not IsNothing(newValue) Then
                                        If newValue <> tt Then
                                            isSameAbsence = False
                                        End If
                                    Else
                                        newValue = tt
                                    End If
                                ElseIf tCell.OwningColumn.Name = "Χ" Then
                                    Dim tt = tCell.GetEditedFormattedValue(rStudent.Index, DataGridViewDataErrorContexts.Commit)
                                    If tt <> tCell.Value Then
                                        Dim r As Integer = tCell.OwningRow.Index
                                        Dim d As Integer = tCell.OwningColumn.Index
                                        For kper As Integer = 1 To DayPeriods
                                            rStudent.Cells("Χαρ. " & kper).Value = tt
                                        Next
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next

                Dim cb As System.Windows.Forms.ComboBox = sender
                ' The handler is detached around each "Χ" write so that setting the cell does not
                ' re-enter this method through the same ComboBox.
                If isSameAbsence Then
                    For Each rStudent As DataGridViewRow In dgvWeek.Rows
                        If rStudent.Cells("StudentID").Value = drAbsent("StudentID") Then
                            RemoveHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
                            ' Because every period matched, "Χαρ. 1" stands for all of them.
                            rStudent.Cells("Χ").Value = rStudent.Cells("Χαρ. 1").GetEditedFormattedValue(rStudent.Index, DataGridViewDataErrorContexts.Commit)
                            AddHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
                        End If
                    Next
                Else
                    For Each rStudent As DataGridViewRow In dgvWeek.Rows
                        If rStudent.Cells("StudentID").Value = drAbsent("StudentID") Then
                            RemoveHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
                            ' Mixed period choices leave "Χ" blank, since no single value applies
                            ' to the whole row.
                            rStudent.Cells("Χ").Value = ""
                            AddHandler cb.SelectedIndexChanged, AddressOf Cb_selectedIndexChanged
                        End If
                    Next
                End If
            Next
        Else
            ' With no bound table there is nothing to save, so the flag is cleared.
            is_Dirty = False
        End If
    End Sub

    Private Sub DgvWeek_SelectionChanged(sender As Object, e As EventArgs) Handles dgvWeek.SelectionChanged
        CalculateTotals()
    End Sub

    ''' <summary>
    ''' Fills the totals panel for the current row from CalculateAbsenceTotals, and clears it when
    ''' no row is current.
    ''' </summary>
    Private Sub CalculateTotals()
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvWeek.CurrentRow) Then
            Dim tDelay2Count As Integer = 0
            Dim sql = "SELECT Delay2Count FROM Settings"
            ' The same Delay2Count lookup as in ShowClassAbsents. It only decides here whether
            ' lblDelay2Count is shown.
            Dim t As DataTable = RunSqlAccessR(sql, -10, 0)
            If Not IsDBNull(t.Rows(0)("Delay2Count")) AndAlso t.Rows(0)("Delay2Count") <> 0 Then
                tDelay2Count = CInt(t.Rows(0)("Delay2Count"))
            End If

            If tDelay2Count > 0 Then
                lblDelay2Count.Visible = True
            Else
                lblDelay2Count.Visible = False
            End If

            Dim totals As New List(Of Integer)
            Dim StudentID As Integer = dgvWeek.CurrentRow.Cells("StudentID").Value
            ' Passing Nothing and Date.MinValue for the remaining arguments requests totals for
            ' this student without further restriction, as far as these arguments go. The indexes
            ' read below must exist in the returned list.
            totals = CalculateAbsenceTotals(StudentID, Nothing, Date.MinValue, Date.MinValue)

            lblAM.Text = dgvWeek.CurrentRow.Cells("AM").Value
            ' Each label is placed right after the previous one using Left plus Width, so values
            ' of varying width do not overlap.
            lblLastName.Left = lblAM.Left + lblAM.Width
            lblLastName.Text = dgvWeek.CurrentRow.Cells("Επώνυμο").Value
            lblFirstName.Left = lblLastName.Left + lblLastName.Width
            lblFirstName.Text = dgvWeek.CurrentRow.Cells("Όνομα").Value
            lbltotAbs.Text = totals(0)
            lblTotDel.Text = totals(1)
            lblUnc.Text = totals(3)
            lblUnjustified.Text = totals(5)
            lblExpelled.Text = totals(6)
            lblJustifyDoctor.Text = totals(7)
            lblJustifyParent.Text = totals(8)
            ' The justified total is the sum of totals(7) and totals(8), and the remainder of
            ' totals(0) is shown as not classified. For example, 10, 2 and 3 give 5 justified and
            ' 5 not classified.
            lblJustified.Text = totals(7) + totals(8)
            lblNotClassified.Text = totals(0) - totals(7) - totals(8)
            lblJustifyDoctor.Left = Label13.Left + Label13.Width
            Label15.Left = lblJustifyDoctor.Left + lblJustifyDoctor.Width
            lblJustifyParent.Left = Label15.Left + Label15.Width
            Label14.Left = lblJustifyParent.Left + lblJustifyParent.Width
            lblExpelled.Left = Label14.Left + Label14.Width
            Label17.Left = lblExpelled.Left + lblExpelled.Width
        Else
            lblAM.Text = ""
            lblLastName.Text = ""
            lblFirstName.Text = ""
            lbltotAbs.Text = ""
            lblTotDel.Text = ""
            lblUnc.Text = ""
            lblUnjustified.Text = ""
            lblExpelled.Text = ""
            lblJustifyDoctor.Text = ""
            lblJustifyParent.Text = ""
            lblJustified.Text = ""
            lblNotClassified.Text = ""
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        PrintAbsenceLandscape()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Prints on landscape A4 when the printer lists that paper size; otherwise the printer's
    ''' default size is kept. The margins are in hundredths of an inch.
    ''' </summary>
    Public Sub PrintAbsenceLandscape()
        Dim pr As New Printing.PrintDocument
        AddHandler pr.PrintPage, AddressOf PrintDocument2Landscape_PrintPage

        Dim pdg As New PrintDialog

        pr.DefaultPageSettings.Landscape = True
        For i As Integer = 0 To pr.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If pr.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i).Kind = Printing.PaperKind.A4 Then
                pr.DefaultPageSettings.PaperSize = pr.DefaultPageSettings.PrinterSettings.PaperSizes.Item(i)
                Exit For
            End If
        Next
        pr.DefaultPageSettings.Margins.Left = 54
        pr.DefaultPageSettings.Margins.Right = 54
        pr.DefaultPageSettings.Margins.Top = 50
        pr.DefaultPageSettings.Margins.Bottom = 50
        pdg.Document = pr
        Dim answer As DialogResult
        answer = pdg.ShowDialog()

        ' Any result other than OK, including Cancel, opens a print preview of the same document
        ' instead.
        If answer = Windows.Forms.DialogResult.OK Then
            pr.Print()
        Else
            Dim previewDialog As New PrintPreviewDialog
            previewDialog.Document = pr
            previewDialog.ShowDialog()
            previewDialog.Dispose()
        End If
        ' Both dialogs and the document are disposed here, so the page handler must not hold onto
        ' them.
        pdg.Dispose()
        pr.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one page with a header band 22 units high: school name on the left, the title centred
    ''' and the school year on the right, then a framed date cell below. e.HasMorePages is never
    ''' set, so output is always a single page.
    ''' </summary>
    Public Sub PrintDocument2Landscape_PrintPage(sender As Object, e As Printing.PrintPageEventArgs)
        Dim startX As Single = e.MarginBounds.Left
        Dim startY As Single = e.MarginBounds.Top

        Dim fontSize As Integer = 12
        Dim myFont As String = "Arial"
        Dim myFontBold As FontStyle = FontStyle.Bold
        Dim myFontUnderline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim printFontHead As Font = New Font(myFont, fontSize, myFontBold)
        Dim printFontTitle As Font = New Font(myFont, fontSize, myFontUnderline)
        Dim printFontFooters As Font = New Font(myFont, 8, myFontBold)
        Dim printFontBrowseInfo As Font = New Font(myFont, 6, myFontBold)
        Dim GreyBr As Brush = System.Drawing.Brushes.Black
        Dim strFormat As New StringFormat(StringFormatFlags.LineLimit)
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Alignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        Dim locThickDottedPen As Pen = New Pen(Color.Black)
        locThickDottedPen.DashPattern = {1, 2}
        Dim locThickDotted = locThickDottedPen
        Dim isCheck(2) As Boolean
        ' The school name and year come from Settings_. The first row is used for the header.
        Dim Students_ = (From Settings In Settings_ Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))

        'make a footer table
        Dim footerTable As New DataTable
        footerTable.Columns.Add("SchoolName", Type.GetType("System.String"))
        footerTable.Columns.Add("SchoolYear", Type.GetType("System.String"))
        For Each tstudent In Students_
            Dim tRow = footerTable.NewRow()
            tRow("SchoolName") = tstudent.SchoolName
            tRow("SchoolYear") = tstudent.SchoolYear
            footerTable.Rows.Add(tRow)
        Next
        ' Without settings rows nothing is drawn. The fonts and pen are disposed before the early
        ' exit, because the cleanup at the end is skipped.
        If footerTable.Rows.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbNewLine & _
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            printFontHead.Dispose()
            printFontTitle.Dispose()
            printFontFooters.Dispose()
            printFontBrowseInfo.Dispose()
            locThickDottedPen.Dispose()
            Exit Sub
        End If

        strFormat.Alignment = StringAlignment.Near
        Dim Rect = New RectangleF(startX, startY, 400, 22)
        e.Graphics.DrawString(footerTable.Rows(0)("SchoolName"), printFontFooters, Brushes.Black, Rect, strFormat)

        strFormat.Alignment = StringAlignment.Center
        Rect = New RectangleF(startX, startY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΑΠΟΥΣΙΟΛΟΓΙΟ ΤΜΗΜΑΤΟΣ", printFontHead, Brushes.Black, Rect, strFormat)

        strFormat.Alignment = StringAlignment.Far
        Rect = New RectangleF(startX, startY, e.MarginBounds.Width, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & footerTable.Rows(0)("SchoolYear"), printFontFooters, Brushes.Black, Rect, strFormat)
        startY += Rect.Height

        Dim culEL As New CultureInfo("el-Gr", True)
        Dim xx As String = DateTimePicker1.Value.ToShortDateString
        ' ParseExact succeeds only if the short date text has day, month and year separated by
        ' slashes. Any other short date format throws here.
        Dim classDate As DateTime = DateTime.ParseExact(xx, "d/M/yyyy", culEL)
        Dim WkDay As Integer = Weekday(CDate(xx), FirstDayOfWeek.Sunday)
        ' Weekday with Sunday first returns 1 to 7, and minus 1 indexes DayNames, which starts at
        ' Sunday. Monday gives 2, so DayNames(1).
        Dim clsAbsDayName As String = culEL.DateTimeFormat.DayNames(WkDay - 1)

        startX = e.MarginBounds.Left
        '*************************************************************************
        strFormat.Alignment = StringAlignment.Center
        ' The frame is two bands tall, and the caption fills only the top band.
        Rect = New RectangleF(startX, startY, 120, 22 * 2)
        e.Graphics.DrawRectangle(Pens.Black, Rect.Left, Rect.Top, Rect.Width, Rect.Height)
        Rect = New RectangleF(startX, startY, 120, 22)
        e.Graphics.DrawString("ΗΜΕΡΟΜΗΝΙΑ", printFontFooters, GreyBr, Rect, strFormat)
        strFormat.LineAlignment = StringAlignment.Center

        printFontHead.Dispose()
        printFontTitle.Dispose()
        printFontFooters.Dispose()
        printFontBrowseInfo.Dispose()
        locThickDottedPen.Dispose()
    End Sub
End Class
