''' <summary>
''' Records short student absences ("leaves") from the current teacher's lesson and keeps an archive
''' of them. selectStudents opens a selection dialog, parses the returned text into AMs and passes
''' them to LoaddgvStudentsData, which fills dgvStudents. btnSave_Click first asks
''' ThereIsOtherLeaveByThisTeacher about overlapping leaves, then writes one tblSmallLeave_Leave row
''' and one tblSmallLeave_Students row per student. Selecting a row in dgvLeaveArchive fills
''' dgvSelectedLeaveStudents, whose return time can be edited and is written straight back. The
''' isSelectedStudents field carries the dialog text between calls, and Load must seed the reasons
''' table before reading it.
''' </summary>
Public Class frmStudentSmallLeave
    ''' <summary>
    ''' Holds the text last accepted from the selection dialog so the dialog reopens with it; it is
    ''' reset to empty whenever dgvStudents ends up without data or after a save.
    ''' </summary>
    Dim isSelectedStudents As String = ""

    Private Sub LoaddgvStudentsData(ByVal AMs() As String)
        ' Με βάση τη λίστα ΑΜ που περνάμε ως arguments κάνουμε INNER JOIN με τους
        ' μαθητές και τα τμήματά τους σε έναν πίνακα.

        ' Παίρνουμε τα τμήματα των μαθητών που έχουν το επιλεγμένο ΑΜ
        Dim StudentClasses = (From Students In Students_
                              Where AMs.Contains(Students("AM"))
                              Select Students("Class") Distinct).ToList

        ' Φορτώνουμε τις εγκεκριμένες επιπλέον υπηρεσίες
        Dim sql As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
        ' The shared tblExtraDuties_ is replaced on every call with approved rows only, so any
        ' other code reading it afterwards sees this filtered set.
        tblExtraDuties_ = RunSqlAccessR(sql)

        ' Παίρνουμε τις υπηρεσίες των τμημάτων των μαθητών
        Dim Classes = From ExtraDuty In tblExtraDuties_
                      Where StudentClasses.Contains(ExtraDuty("dtClass"))
                      Select dtClass = ExtraDuty("dtClass"), dtTeacherName = ExtraDuty("dtTeacherName"), dtType = ExtraDuty("dtType")

        ' Συνδυάζουμε τους μαθητές με το τμήμα που μαθαίνουν ώστε να 
        ' επιστρέψουμε στη φόρμα μόνο τους μαθητές που μας ενδιαφέρουν
        Dim Result = From Students In Students_
                     Join Duty In Classes On Students("Class") Equals Duty.dtClass
                     Where AMs.Contains(Students("AM"))
                     Order By Students("Class"),
                              Students("LastName"),
                              Students("FirstName")
                     Select StudentID = Students("StudentID"),
                            [Class] = Students("Class"),
                            AM = Students("AM"),
                            LastName = Students("LastName"),
                            FirstName = Students("FirstName"),
                            Duty.dtTeacherName,
                            Duty.dtType


        ' Stays Nothing when Result is empty, which leaves dgvStudents without a data source and
        ' makes selectStudents clear the stored selection.
        Dim tblStudents As DataTable = Nothing

        For Each R In Result

            ' A one-row table is built per result and merged into the first one. Because
            ' tblStudents is keyed on StudentID, Merge overwrites an existing row instead of
            ' adding one, so a student matched to two duties appears once: student 12 joined twice
            ' gives a first table with row 12, then the second merge finds key 12 and leaves one
            ' row. Teacher name and duty type are not copied into the grid.
            Dim tblStudents2 As New DataTable
            tblStudents2.Columns.Add("StudentID", Type.GetType("System.Int32"))
            tblStudents2.Columns.Add("ΑΜ", Type.GetType("System.String"))
            tblStudents2.Columns.Add("Επίθετο", Type.GetType("System.String"))
            tblStudents2.Columns.Add("Όνομα", Type.GetType("System.String"))
            tblStudents2.Columns.Add("Τμήμα", Type.GetType("System.String"))
            ' Move data from Result to tblStudents
            Dim row = tblStudents2.NewRow()
            row("StudentID") = R.StudentID
            row("ΑΜ") = R.AM
            row("Επίθετο") = R.LastName
            row("Όνομα") = R.FirstName
            row("Τμήμα") = R.Class
            tblStudents2.Rows.Add(row)

            If IsNothing(tblStudents) Then
                tblStudents = tblStudents2
                ' The primary key is set only on the first table; later merges depend on it to
                ' collapse duplicates.
                tblStudents.PrimaryKey = New DataColumn() {tblStudents.Columns("StudentID")}
            Else
                tblStudents.Merge(tblStudents2)
            End If

        Next

        dgvStudents.DataSource = tblStudents

        If Not IsNothing(tblStudents) Then
            ' Κρύβουμε στήλες του dgvStudents
            dgvStudents.Columns.Item("StudentID").Visible = False
            ' The final mode is Fill; AutoResizeColumns then recalculates widths under it.
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvStudents.AutoResizeColumns()
        End If

    End Sub

    ''' <summary>
    ''' Copies reasons into a table with display column names; the hidden ID column is what
    ''' btnSave_Click reads from the current row as the reason key.
    ''' </summary>
    Private Sub LoadLeaveReasons()
        Dim sql As String = "SELECT tblSmallLeave_ReasonsID, slReason " &
                            "FROM tblSmallLeave_Reasons"
        Dim tblReasons As DataTable = RunSqlAccessR(sql)

        Dim tblReasons2 As New DataTable
        tblReasons2.Columns.Add("ID", Type.GetType("System.Int32"))
        tblReasons2.Columns.Add("Λόγος", Type.GetType("System.String"))
        For Each sqlrow As DataRow In tblReasons.Rows
            Dim row = tblReasons2.NewRow()
            row("ID") = sqlrow("tblSmallLeave_ReasonsID")
            row("Λόγος") = sqlrow("slReason")
            tblReasons2.Rows.Add(row)
        Next
        ' Sorting is on the DefaultView, which is what the grid binds to, so reasons show
        ' alphabetically without reordering the rows.
        tblReasons2.DefaultView.Sort = "Λόγος"

        dgvleaveReason.DataSource = tblReasons2
        dgvleaveReason.Columns.Item("ID").Visible = False
        dgvleaveReason.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub
    ''' <summary>
    ''' Looks up the class this teacher teaches at the picker's time to prefill the selection
    ''' dialog, then loads the chosen students.
    ''' </summary>
    Private Sub selectStudents()
        ' Ο χρήστης επιλέγει τους ΑΜ από το frmSelectStudent
        ' και επιστρέφει ο ΑΜ ως DataSource στο dgvStudents.

        Cursor = Cursors.WaitCursor

        ' Παίρνουμε την περίοδο και την ημέρα απουσίας παίρνοντας την ώρα του 
        ' dtpleaveTime control και από τη συνάρτηση παίρνουμε την περίοδο και
        ' την ημέρα
        Dim lessonPeriod As Integer = GetCurrentPeriod(dtpleaveTime.Value)
        Dim lessonDay As String = GetDayNameByDate(dtpleaveTime.Value)
        ' FirstOrDefault gives Nothing when the teacher has no timetable entry for that day and
        ' period, which selects the dialog constructor call with no class.
        Dim currentClass = (From tt In TimeTable_
                            Where tt("Day") = lessonDay AndAlso
                                  tt("Period") = lessonPeriod AndAlso
                                  tt("TeacherName") = TeacherName
                            Select tt("TmSynd")).FirstOrDefault


        Dim frmss As frmSelectStudent
        If Not IsNothing(currentClass) Then
            Dim leaveClass As String = CStr(currentClass)
            frmss = New frmSelectStudent(leaveClass, Nothing)
        Else
            frmss = New frmSelectStudent(Nothing, Nothing)
        End If


        frmss.GroupBox1.Text = "Επιλεγμένοι μαθητές:"
        ' Feeding the previous text back lets the user edit an existing selection instead of
        ' starting over.
        frmss.txtOffenders.Text = isSelectedStudents
        frmss.ShowDialog()
        If frmss.DialogResult = DialogResult.OK Then
            Dim selectedStudents = frmss.txtOffenders.Text
            If selectedStudents <> "" Then
                isSelectedStudents = selectedStudents
                ' Συγκεντρώνουμε τα ΑΜ σε array
                Dim AMs() As String = Nothing
                Dim asPointer = 0
                ' Each entry in the dialog text is expected as "AM rest", separated by ", "; the
                ' AM is everything before the first space, so "1234 LastName FirstName" gives
                ' InStr 5 and Left(…, 4) = "1234". Each entry must therefore contain a space after
                ' the AM.
                For Each student As String In Split(selectedStudents, ", ")
                    ReDim Preserve AMs(asPointer)
                    AMs(asPointer) = Strings.Left(student, InStr(student, " ") - 1)
                    asPointer += 1
                Next

                LoaddgvStudentsData(AMs)
            Else
                ' An accepted but empty selection clears both the stored text and the grid; a
                ' cancelled dialog changes neither.
                isSelectedStudents = ""
                dgvStudents.DataSource = Nothing
            End If
        End If

        ' Catches the case where LoaddgvStudentsData found no matching rows, so the stored text is
        ' not kept for students that are not shown.
        If IsNothing(dgvStudents.DataSource) Then
            isSelectedStudents = ""
            dgvStudents.DataSource = Nothing
        End If
        frmss.Dispose()


        Cursor = Cursors.Default

    End Sub

    Private Sub dgvStudents_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellClick
        ' RowIndex is -1 for header clicks, which are ignored; clicking any data row reopens the
        ' dialog with the current picker time.
        If Not e.RowIndex = -1 Then
            selectStudents()
        End If
    End Sub

    Private Sub btnSelectStudents_Click(sender As Object, e As EventArgs) Handles btnSelectStudents.Click
        ' The picker is reset to the server's clock before a fresh selection, so the period
        ' lookup, the conflict check and the saved times all start from server time.
        dtpleaveTime.Value = GetDateTimeFromSQLServer()
        selectStudents()
    End Sub

    Private Sub frmStudentSmallLeave_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Κρύβουμε το μενού Διερεύνηση ανάλογα με τα δικαιώματα του χρήστη
        If Not UserPrivilages() < 5 Then
            mnuMain.Visible = False
        End If

        ' Αρχικοποιούμε τον πίνακα tblSmallLeave_Reasons
        ' με τους λόγους αποχώρησης.
        fillSmallLeaveReasonsTable()

        ' Φορτώνουμε το Αρχείο αποχωρήσεων
        LoadLeaveArchive()

        ' Φορτώνουμε τους λόγους αποχώρησης από τον πίνακα
        ' tblSmallLeave_Reasons
        LoadLeaveReasons()
    End Sub

    Private Sub fillSmallLeaveReasonsTable()
        ' Αρχικοποιούμε τον πίνακα tblSmallLeave_Reasons
        ' με τους λόγους αποχώρησης.
        Dim sql As String = "SELECT tblSmallLeave_ReasonsID, slReason " &
                            "FROM tblSmallLeave_Reasons"
        Dim tblReasons As DataTable = RunSqlAccessR(sql)

        ' Seeds the four default reasons only when the table is empty; existing rows are never
        ' touched or duplicated.
        If tblReasons.Rows.Count = 0 Then
            Dim Reasons() As String = New String(3) _
                       {"Τουαλέτα",
                        "Επίσκεψη στην/στον Σ.Ε.Α.",
                        "Επίσκεψη σε γραφείο Β.Δ./Β.Δ.Α./Διευθυντή",
                        "Άλλος Λόγος"}
            For Each tReason As String In Reasons
                sql = "INSERT INTO tblSmallLeave_Reasons (slReason) " &
                      "VALUES ('" & tReason & "')"
                RunSqlAccessR(sql)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads all reasons once so each leave's stored reason key can be shown as its text, then
    ''' fills the archive grid for the current teacher only.
    ''' </summary>
    Private Sub LoadLeaveArchive()
        Dim sql As String = "SELECT tblSmallLeave_ReasonsID, slReason " &
                            "FROM tblSmallLeave_Reasons"
        Dim tblReasons As DataTable = RunSqlAccessR(sql)

        sql = "SELECT tblSmallLeave_LeaveID, slTeacherName, slLeaveDateTime, slReason " &
              "FROM tblSmallLeave_Leave " &
              "WHERE slTeacherName='" & Replace(TeacherName, "'", "''") & "'"
        Dim tblLeave As DataTable = RunSqlAccessR(sql)

        Dim tblLeave2 As New DataTable
        tblLeave2.Columns.Add("ID", Type.GetType("System.Int32"))
        tblLeave2.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
        tblLeave2.Columns.Add("Ώρα", Type.GetType("System.DateTime"))
        tblLeave2.Columns.Add("Λόγος Αποχώρησης", Type.GetType("System.String"))
        For Each sqlrow As DataRow In tblLeave.Rows
            Dim row = tblLeave2.NewRow()
            row("ID") = sqlrow("tblSmallLeave_LeaveID")
            ' Both columns are typed DateTime, so the formatted strings are converted back: the
            ' date column holds the day at midnight and the time column holds the time of day,
            ' which together drive the newest-first sort below.
            row("Ημερομηνία") = CDate(sqlrow("slLeaveDateTime")).ToString("dd/MM/yyyy")
            row("Ώρα") = CDate(sqlrow("slLeaveDateTime")).ToString("H:mm")
            Dim result_reason = From reasonRow In tblReasons
                                Where reasonRow("tblSmallLeave_ReasonsID") = sqlrow("slReason")
                                Select reasonRow("slReason")


            ' The stored key is the fallback text when no reasons row matches it.
            Dim leaveReason As String = sqlrow("slReason")
            If result_reason.Count > 0 Then
                leaveReason = result_reason(0)
            End If
            row("Λόγος Αποχώρησης") = leaveReason

            tblLeave2.Rows.Add(row)
        Next
        tblLeave2.DefaultView.Sort = "Ημερομηνία DESC, Ώρα DESC"

        dgvLeaveArchive.DataSource = tblLeave2
        dgvLeaveArchive.Columns.Item("ID").Visible = False
        ' Cell display format only; the underlying value remains a DateTime.
        dgvLeaveArchive.Columns.Item("Ώρα").DefaultCellStyle.Format = "HH:mm"
        dgvLeaveArchive.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill


    End Sub

    Private Sub dgvLeaveArchive_SelectionChanged(sender As Object, e As EventArgs) Handles dgvLeaveArchive.SelectionChanged
        ' Also fires when LoadLeaveArchive rebinds the grid, so the students panel follows the
        ' archive's current row.
        LoadSelectedLeaveStudents()
    End Sub
    Private Sub LoadSelectedLeaveStudents()
        ' Ανάλογα με το επιλεγμένο row στο dgvLeaveArchive
        ' φορτώνουμε το dgvSelectedLeaveStudents

        ' Clean the data grid first
        dgvSelectedLeaveStudents.DataSource = Nothing


        If Not IsNothing(dgvLeaveArchive.CurrentRow) Then
            ' The hidden ID column holds tblSmallLeave_LeaveID from LoadLeaveArchive.
            Dim leaveID As String = dgvLeaveArchive.CurrentRow.Cells("ID").Value
            Dim sql As String = "SELECT tblSmallLeave_StudentsID, LeaveID, slAM, " &
                                "LastName, FirstName, Class, slReturnDateTime " &
                                "FROM tblSmallLeave_Students " &
                                "JOIN Students ON slAM=AM " &
                                "WHERE LeaveID=" & leaveID
            Dim tbl As DataTable = RunSqlAccessR(sql)

            Dim tbl2 As New DataTable
            tbl2.Columns.Add("ID", Type.GetType("System.Int32"))
            tbl2.Columns.Add("ΑΜ", Type.GetType("System.String"))
            tbl2.Columns.Add("Επίθετο", Type.GetType("System.String"))
            tbl2.Columns.Add("Όνομα", Type.GetType("System.String"))
            tbl2.Columns.Add("Τμήμα", Type.GetType("System.String"))
            tbl2.Columns.Add("Ώρα Επιστροφής", Type.GetType("System.DateTime"))

            For Each sqlrow As DataRow In tbl.Rows
                Dim row = tbl2.NewRow()
                row("ID") = sqlrow("tblSmallLeave_StudentsID")
                row("ΑΜ") = sqlrow("slAM")
                row("Επίθετο") = sqlrow("LastName")
                row("Όνομα") = sqlrow("FirstName")
                row("Τμήμα") = sqlrow("Class")
                ' Only the time is kept here; dgvSelectedLeaveStudents_CellValueChanged rebuilds
                ' the full value from the archive row's date.
                row("Ώρα Επιστροφής") = CDate(sqlrow("slReturnDateTime")).ToString("H:mm")
                tbl2.Rows.Add(row)
            Next
            tbl2.DefaultView.Sort = "ΑΜ DESC, Ώρα Επιστροφής DESC"

            dgvSelectedLeaveStudents.DataSource = tbl2
            dgvSelectedLeaveStudents.Columns.Item("ID").Visible = False
            dgvSelectedLeaveStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvSelectedLeaveStudents.Columns.Item("Ώρα Επιστροφής").DefaultCellStyle.Format = "HH:mm"


            ' The grid is made editable, then every column except the return time is locked back
            ' to read-only.
            dgvSelectedLeaveStudents.ReadOnly = False
            ' Make read only every column except Ώρα Επιστροφής
            For Each c As DataGridViewColumn In dgvSelectedLeaveStudents.Columns
                Dim columns() As String = New String() {"Ώρα Επιστροφής"}
                If columns.Contains(c.Name) Then
                    c.ReadOnly = False
                Else
                    c.ReadOnly = True
                End If
            Next

        End If

    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If dgvStudents.RowCount > 0 Then
            ' A reason must be selected, because its hidden ID becomes slReason of the new leave.
            If Not IsNothing(dgvleaveReason.CurrentRow) Then
                Dim sql As String
                Dim i As Integer

                Dim leaveTime As Date = dtpleaveTime.Value
                ' The same "yyyy/MM/dd H:mm" text format is used for every date written by this
                ' form.
                Dim ddate As String = leaveTime.ToString("yyyy/MM/dd H:mm")

                ' Αποθηκεύουμε αποχώρηση στο tblSmallLeave_Leave
                If Not ThereIsOtherLeaveByThisTeacher() Then

                    Dim leaveReason As String = dgvleaveReason.CurrentRow.Cells("ID").Value
                    sql = "INSERT INTO tblSmallLeave_Leave (slTeacherName, slLeaveDateTime, slReason) " &
                          "VALUES ('" & Replace(TeacherName, "'", "''") & "', '" & ddate & "', '" & leaveReason & "')"
                    ' i is used right after as LeaveID for every student row, so this call must
                    ' fill it with the new leave's ID.
                    RunSqlAccessR(sql, i)

                    ' Αποθηκεύουμε αποχώρηση για κάθε επιλεγμένο μαθητή
                    For Each row As DataGridViewRow In dgvStudents.Rows
                        Dim AM As String = row.Cells("ΑΜ").Value
                        sql = "INSERT INTO tblSmallLeave_Students (LeaveID, slAM, slReturnDateTime) " &
                              "VALUES (" & i & ", '" & Replace(AM, "'", "''") & "', '" & dtpleaveTime.Value.AddMinutes(5).ToString("yyyy/MM/dd H:mm") & "')"
                        RunSqlAccessR(sql)
                    Next

                    ' Διαγράφουμε το dgvStudents
                    dgvStudents.DataSource = Nothing
                    ' Clearing the stored text makes the next dialog open empty after a successful
                    ' save.
                    isSelectedStudents = ""

                    ' Ανανέωση Αρχείου Αποχωρήσεων
                    LoadLeaveArchive()

                Else
                    MsgBox("Έχετε ήδη δηλώσει αποχώρηση για κάποιον από τους μαθητές.", MsgBoxStyle.OkOnly, "Ακύρωση")
                End If

            Else
                MsgBox("Δεν έχετε επιλέξει λόγο αποχώρησης", MsgBoxStyle.OkOnly, "Ειδοποίηση")
            End If

        Else
            MsgBox("Δεν έχετε επιλέξει μαθητές", MsgBoxStyle.OkOnly, "Ειδοποίηση")
        End If

    End Sub

    ''' <summary>
    ''' Returns True when any student in dgvStudents already has a leave by this teacher that
    ''' started at or before the picker time and returns at or after it. For a leave from 10:00 with
    ''' return 10:05, a new leave at 10:03 counts as a conflict and one at 10:06 does not.
    ''' </summary>
    Private Function ThereIsOtherLeaveByThisTeacher() As Boolean
        ' Δεν επιτρέπεται στον ίδιο καθηγητή να έχει δύο αποχωρήσεις
        ' ανά περίοδο. Έτσι αν ένας καθηγητής αποχωρήσει για π.χ. 5'
        ' για επίσκεψη στον διευθυντή και αποχωρήσει μαθητής για
        ' τουαλέτα για 10', την ίδια ώρα δε μπορεί να στείλει ενώ
        ' δεν έχει επιστρέψει ο προηγούμενος μαθητής από τη
        ' προηγούμενη αποχώρηση που το έκανε για 5'


        ' Επιστρέφεται κατηγορηματικά True αν υπάρχει την ώρα που
        ' δηλώνεται η αποχώρηση μαθητής που απουσιάζει, ό,τι και να
        ' αυτό σημαίνει.

        ' Παίρνουμε τα ΑΜ και τα περνάμε σε string array
        Dim AMs As String() = Nothing
        ' btnSave_Click calls this only when dgvStudents has rows, so AMs is filled before it is
        ' joined below.
        For Each row As DataGridViewRow In dgvStudents.Rows
            Dim AM As String = row.Cells("ΑΜ").Value

            If IsNothing(AMs) Then
                ReDim AMs(0)
                AMs(0) = AM
            Else
                ' Grows the array by one each pass while keeping existing entries, then writes the
                ' new AM into the last slot.
                ReDim Preserve AMs(AMs.Length)
                AMs(AMs.Length - 1) = AM
            End If
        Next
        ' Αυτό είναι μια συμβολοσειρά τύπου: "'1.', '2.', '3.', '4.'"
        Dim sAMs As String = Join(AMs.Select(Function(a) "'" & Replace(a, "'", "''") & "'").ToArray(), ", ")

        Dim sql As String
        Dim tbl As DataTable
        Dim numConflicts As Integer = 0

        ' Inner joins mean only student rows whose AM exists in Students, whose leave exists and
        ' whose leave reason exists in tblSmallLeave_Reasons are counted.
        sql = "SELECT COUNT(*) AS NumOfConflicts FROM tblSmallLeave_Students" & vbCrLf & _
              "JOIN Students ON AM=slAM" & vbCrLf & _
              "JOIN tblSmallLeave_Leave ON LeaveID=tblSmallLeave_LeaveID" & vbCrLf & _
              "JOIN tblSmallLeave_Reasons ON tblSmallLeave_Leave.slReason=tblSmallLeave_ReasonsID" & vbCrLf & _
              "WHERE AM IN (" & sAMs & ") AND slLeaveDateTime<='" & dtpleaveTime.Value.ToString("yyyy/MM/dd H:mm") & "' " & _
              "AND slReturnDateTime>='" & dtpleaveTime.Value.ToString("yyyy/MM/dd H:mm") & "' " & _
              "AND slTeacherName='" & Replace(TeacherName, "'", "''") & "'"
        tbl = RunSqlAccessR(sql)
        ' COUNT(*) returns one row even with no matches; the guard only keeps numConflicts at 0 if
        ' no row comes back.
        If tbl.Rows.Count > 0 Then
            numConflicts = CInt(tbl.Rows(0)("NumOfConflicts"))
        End If

        If numConflicts = 0 Then
            Return False
        Else
            Return True
        End If

    End Function


    Private Sub btnDeleteLeave_Click(sender As Object, e As EventArgs) Handles btnDeleteLeave.Click
        ' Διαγραφή αποχώρησης
        If Not IsNothing(dgvLeaveArchive.CurrentRow) Then
            ' Deletes only the tblSmallLeave_Leave row identified by the hidden ID, then reloads
            ' the archive so the grids reflect it.
            Dim leaveID As String = dgvLeaveArchive.CurrentRow.Cells("ID").Value
            Dim sql As String

            sql = "DELETE FROM tblSmallLeave_Leave " &
                  "WHERE tblSmallLeave_LeaveID=" & leaveID
            RunSqlAccessR(sql)

            ' Ανανέωσε την προβολή
            LoadLeaveArchive()

        Else
            MsgBox("Δεν έχετε επιλέξει αποχώρηση", MsgBoxStyle.OkOnly, "Ειδοποίηση")

        End If

    End Sub

    Private Sub btnDeleteStudent_Click(sender As Object, e As EventArgs) Handles btnDeleteStudent.Click
        ' Διαγράφουμε μαθητή από την επιλεγμένη αποχώρηση
        If Not IsNothing(dgvSelectedLeaveStudents.CurrentRow) Then
            ' Despite its name, this holds the tblSmallLeave_StudentsID of the selected student
            ' row, so exactly one student entry is removed.
            Dim leaveID As String = dgvSelectedLeaveStudents.CurrentRow.Cells("ID").Value
            Dim sql As String

            sql = "DELETE FROM tblSmallLeave_Students " &
                  "WHERE tblSmallLeave_StudentsID=" & leaveID
            RunSqlAccessR(sql)

            ' Ανανέωση προβολής
            LoadSelectedLeaveStudents()

        Else
            MsgBox("Δεν έχετε επιλέξει μαθητή", MsgBoxStyle.OkOnly, "Ειδοποίηση")

        End If
    End Sub

    Private Sub dgvSelectedLeaveStudents_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSelectedLeaveStudents.CellValueChanged
        ' Only edits to the return time column are written back; other columns are read-only
        ' anyway.
        If dgvSelectedLeaveStudents.Columns(e.ColumnIndex).Name = "Ώρα Επιστροφής" Then
            ' Make changes to the tblSmallLeave_Students
            Dim value As Date = dgvSelectedLeaveStudents(e.ColumnIndex, e.RowIndex).Value
            ' The edited cell carries only a time, so it is combined with the date of the current
            ' archive row; an edit to 10:40 is stored as that leave's day at 10:40.
            Dim leaveDate As Date = dgvLeaveArchive.CurrentRow.Cells("Ημερομηνία").Value
            value = leaveDate.Date.Add(value.TimeOfDay)
            Dim tblSmallLeave_StudentsID As String = dgvSelectedLeaveStudents("ID", e.RowIndex).Value
            Dim sql As String

            sql = "UPDATE tblSmallLeave_Students " &
                  "SET slReturnDateTime='" & value.ToString("yyyy/MM/dd H:mm") & "' " &
                  "WHERE tblSmallLeave_StudentsID=" & tblSmallLeave_StudentsID
            RunSqlAccessR(sql)
        End If

    End Sub

    Private Sub mnuMain_Investigate_Investigate_Click(sender As Object, e As EventArgs) Handles mnuMain_Investigate_Investigate.Click
        Dim InvestigateForm As New frmStudentSmallLeave_Investigate
        ' Shown modally; the form is disposed once the dialog closes.
        InvestigateForm.ShowDialog()
        InvestigateForm.Dispose()
        InvestigateForm = Nothing
    End Sub
End Class
