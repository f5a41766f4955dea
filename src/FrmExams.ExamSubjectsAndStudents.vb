' Manages the exam set-up screen: the student grid is compacted, the selected exam subjects and
' per-student subject cells are saved, exam data is deleted for everything or for one group, and
' the time-table tab and its class filter are filled. Saving and both deletes work through
' RunSqlAccessR with SQL strings built in place, with quotes in user values doubled. The
' time-table tab reloads on show and offers to save modified rows on hide, which relies on
' AcceptChanges being called after each reload.
Imports System.Data.OleDb
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shifts each row's subject values left so no gaps remain, then drops subject columns that are
    ''' empty in every row. Example, cells from column 6: "", "X", "", "Y" become "X", "", "", "Y"
    ''' at column 6, then "X", "Y", "", "" at column 7. Columns are processed outer, so each column
    ''' is filled before the next one is scanned.
    ''' </summary>
    Private Sub RemovedgvStudentsEmptyCells()
        Dim firstsubjectcolumn As Integer = 6
        For i = firstsubjectcolumn To dgvStudents.ColumnCount - 1
            For j = 0 To dgvStudents.RowCount - 1
                If dgvStudents(i, j).Value.ToString = "" Then
                    Dim g As Integer = 1
                    ' Searches right along the same row for the nearest non-empty cell; if none
                    ' exists, the cell stays empty.
                    Do While i + g < dgvStudents.ColumnCount AndAlso dgvStudents(i + g, j).Value.ToString = ""
                        g += 1
                    Loop
                    If i + g < dgvStudents.ColumnCount Then
                        dgvStudents(i, j).Value = dgvStudents(i + g, j).Value
                        dgvStudents(i + g, j).Value = ""
                    End If

                End If
            Next
        Next

        'store all the columns to remove
        Dim cnt(dgvStudents.ColumnCount) As Boolean
        ' Column j stays marked for removal only when no row has a value in it.
        For j = firstsubjectcolumn To dgvStudents.ColumnCount - 1
            cnt(j) = True
            For i = 0 To dgvStudents.RowCount - 1
                If dgvStudents(j, i).Value.ToString <> "" Then
                    cnt(j) = False
                    Exit For
                End If
            Next
        Next
        'remove all the columns for which cnt found empty cells
        For i = cnt.Count() - 1 To firstsubjectcolumn Step -1
            If cnt(i) = True Then
                dgvStudents.Columns.RemoveAt(i)
            End If
        Next
    End Sub

    Private Sub DgvStudents_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudents.DataSourceChanged
        ' RowCount is read after the new data source is bound, so the label shows the rows just
        ' loaded.
        lblTotStudents.Text = "Σύνολο Μαθητών: " & dgvStudents.RowCount
    End Sub

    Private Sub CmdDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteAll.Click
        Me.Cursor = Cursors.WaitCursor
        If MsgBox("Έχετε επιλέξει να διαγράψετε ΟΛΑ τα εξεταζόμενα μαθήματα και κατά συνέπεια όλα τα δεδομένα εξετάσεων και να ξεκινήσετε από την αρχή." & vbNewLine & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", vbYesNo + vbInformation, "Διαγραφή") = MsgBoxResult.No Then
            ' The cursor must be reset before leaving, because it was set to wait before the
            ' prompt.
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim sql = "DELETE FROM tblExams_Subjects"
        RunSqlAccessR(sql, -10, 0)
        ' After every row is deleted, the identity is reseeded to 0 so the next insert starts the
        ' numbering again from 1.
        sql = "DBCC CHECKIDENT(tblExams_Subjects, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        sql = "DELETE FROM tblExams_Students"
        RunSqlAccessR(sql, -10, 0)
        sql = "DBCC CHECKIDENT(tblExams_Students, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        sql = "DELETE FROM tblExams_TimeTable"
        RunSqlAccessR(sql, -10, 0)
        sql = "DBCC CHECKIDENT(tblExams_TimeTable, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        ' Unticks every subject in the grid so the screen matches the emptied tables.
        For Each dr As DataGridViewRow In dgvSubjects.Rows
            dr.Cells("Εξετάσεις").Value = False
        Next

        ' Called directly with Nothing for sender and e, so the handler must not depend on either.
        DgvSubjects_CellContentClick(Nothing, Nothing)
        MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία", vbInformation, "Διαγραφή")
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        Me.Cursor = Cursors.WaitCursor
        If MsgBox("Έχετε επιλέξει να διαγράψετε ΟΛΑ τα εξεταζόμενα μαθήματα για την επιλεγμένη Τάξη και κατά συνέπεια όλα τα δεδομένα που αφορούν τη συγκεκριμένη τάξη και να ξεκινήσετε από την αρχή." & vbNewLine & "Σίγουρα θέλετε να προχωρήσετε με τη διαγραφή;", vbYesNo + vbInformation, "Διαγραφή") = MsgBoxResult.No Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' Only this group's subjects and the exam rows of students in the same group are removed,
        ' but the whole time table is cleared and reseeded further down.
        Dim sql = "DELETE FROM tblExams_Subjects WHERE ExamsSubjectOMP='" & Replace(cbOMPs.Text, "'", "''") & "'"
        RunSqlAccessR(sql, -10, 0)

        sql = "DELETE FROM tblExams_Students WHERE AM IN (SELECT AM FROM Students WHERE OMP='" & Replace(cbOMPs.Text, "'", "''") & "')"
        RunSqlAccessR(sql, -10, 0)

        For Each dr As DataGridViewRow In dgvSubjects.Rows
            dr.Cells("Εξετάσεις").Value = False
        Next

        DgvSubjects_CellContentClick(Nothing, Nothing)

        sql = "DELETE FROM tblExams_TimeTable"
        RunSqlAccessR(sql, -10, 0)
        sql = "DBCC CHECKIDENT(tblExams_TimeTable, RESEED, 0);"
        RunSqlAccessR(sql, -10, 0)

        MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία", vbInformation, "Διαγραφή")
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        Dim dt As DataTable

        'Εξεταζόμενα Μαθήματα Save 
        Dim cond As String
        cond = Replace(cbOMPs.Text, "'", "''")

        sql = "SELECT ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime FROM tblExams_Subjects"
        ' Snapshot of every group's subject rows, taken before the delete, so Separate, StartTime
        ' and EndTime of a subject already saved can be carried into its new row.
        Dim dtt As DataTable = RunSqlAccessR(sql, -10, 0)

        'διαγραφή τρέχουσας ΟΜΠ μαθημάτων
        sql = "DELETE FROM tblExams_Subjects WHERE ExamsSubjectOMP='" & cond & "'"
        RunSqlAccessR(sql, -10, 0)

        Dim i As Integer = 0
        Dim noprows As Boolean = False
        Dim maxsep 'max separate
        Dim msep As Integer = 1
        Dim thissep As Integer = 1
        ' Rows are gathered into one multi-row INSERT, each ending in ", ", which is trimmed
        ' before running.
        sql = "INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES "
        For Each dr As DataGridViewRow In dgvSubjects.Rows
            If Not IsDBNull(dr.Cells("Εξετάσεις").Value) AndAlso dr.Cells("Εξετάσεις").Value Then
                Dim rows() As Data.DataRow = dtt.Select("ExamsSubject ='" & Replace(dr.Cells("Μάθημα").Value, "'", "''") & "'")
                ' maxsep is the highest Separate seen so far, from the snapshot or from rows built
                ' in this pass (msep). Example: snapshot max 3 gives a listed subject 4, then msep
                ' becomes 4, so the next listed subject gets 5.
                maxsep = dtt.AsEnumerable().[Select](Function(es_) es_("Separate")).Max
                maxsep = Math.Max(maxsep, msep)

                Dim startT As Date = CDate("00:00")  'ώρα έναρξης
                Dim endT As Date = CDate("00:00") 'ώρα λήξης
                thissep = 1
                Dim subjectName As String = dr.Cells("Μάθημα").Value

                Dim examsT As New DataTable
                examsT.Columns.Add("Subject", Type.GetType("System.String"))
                examsT.Columns.Add("Separate", Type.GetType("System.Boolean"))

                Dim newRow As DataRow = examsT.NewRow()
                ' Subjects in this list each get their own new Separate number; others default to
                ' 1.
                For Each s As String In New String() {"Αγγλικά Προσ (Α)", "Αρχαία Προσ (Α)", "Αγγλικά κατ (Β)", "Αρχαία κατ (Β)", "Γαλλικά κατ (Β)", "Γερμανικά κατ (Β)", "Γραφικές Τέχνες κατ (Β)", "Εικαστικές Εφ. κατ (Β)", "Ελεύθερο Σχέδιο κατ (Β)", "Εμπορ-Marketing κατ (Β)", "Εφ.Πληροφορικής κατ (Β)", "Θέματα Τέχνης κατ (Β)", "Ισπανικά κατ (Β)", "Ιταλικά κατ (Β)", "Ρωσικά κατ (Β)", "Τούρκικα κατ (Β)", "Αγγλικά κατ (Γ)", "Αρχαία κατ (Γ)", "Γαλλικά κατ (Γ)", "Γερμανικά κατ (Γ)", "Γραφικές Τέχνες κατ (Γ)", "Εικαστικές Εφ. κατ (Γ)", "Ελεύθερο Σχέδιο κατ (Γ)", "Εμπορ-Marketing κατ (Γ)", "Εφ.Πληροφορικής κατ (Γ)", "Θέματα Τέχνης κατ (Γ)", "Ισπανικά κατ (Γ)", "Ιταλικά κατ (Γ)", "Ρωσικά κατ (Γ)", "Τούρκικα κατ (Γ)"}
                    newRow = examsT.NewRow()
                    newRow("Subject") = s
                    ' The string "True" is converted to the Boolean column type on assignment.
                    newRow("Separate") = "True"
                    examsT.Rows.Add(newRow)
                Next
                Dim rows2() As DataRow = examsT.Select("Subject ='" & Replace(subjectName, "'", "''") & "'")
                Dim counter2 As Integer = 0
                If rows2.Count() > 0 Then
                    counter2 = maxsep + 1
                    thissep = counter2
                End If

                If Not IsNothing(rows) AndAlso rows.Length > 0 Then
                    startT = If(Not IsDBNull(rows(0)("StartTime")), rows(0)("StartTime"), "00:00") 'ώρα έναρξης
                    endT = If(Not IsDBNull(rows(0)("EndTime")), rows(0)("EndTime"), "00:00") 'ώρα λήξης
                    ' A saved Separate is kept unless it is 1 and the subject is listed, in which
                    ' case the new number replaces it.
                    thissep = If(Not IsDBNull(rows(0)("Separate")), rows(0)("Separate"), 1)
                    If thissep = 1 And counter2 <> 0 Then thissep = counter2
                End If

                sql &= "('" & Replace(subjectName, "'", "''") & "', '" & cond & "', " & thissep & ", '" & startT.ToString("HH:mm") & "', '" & endT.ToString("HH:mm") & "'), "
                noprows = True
                i += 1
                ' Flushes every 999 rows, which keeps each VALUES list under SQL Server's 1000-row
                ' limit, then starts a fresh INSERT; noprows marks whether a part-built statement
                ' still needs running.
                If i = 999 Then
                    sql = Strings.Left(sql, sql.Length - 2)
                    dt = RunSqlAccessR(sql, -10, 0)
                    i = 0
                    sql = "INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES "
                    noprows = False
                End If

            End If
            ' Runs for every grid row, ticked or not, so msep is the largest Separate assigned so
            ' far.
            msep = Math.Max(thissep, msep)
        Next
        If noprows Then
            sql = Strings.Left(sql, sql.Length - 2)
            dt = RunSqlAccessR(sql, -10, 0)
        End If

        '---------------------------------

        'Δήλωση #Μαθητής Μαθήματος save
        sql = "SELECT AM, ExamsSubject, facilities, ExamRoom, Supervisor FROM tblExams_Students WHERE AM IN (SELECT AM FROM Students WHERE OMP='" & cond & "')"
        ' Snapshot of this group's student-subject rows, taken before the delete, so facilities,
        ' ExamRoom and Supervisor survive the rewrite.
        Dim dta As DataTable = RunSqlAccessR(sql, -10, 0)

        sql = "DELETE FROM tblExams_Students WHERE AM IN (SELECT AM FROM Students WHERE OMP='" & cond & "')"
        RunSqlAccessR(sql, -10, 0)

        i = 0
        noprows = False
        Dim firstsubjcolumn As Integer = 6
        sql = "INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES "
        For Each row As DataGridViewRow In dgvStudents.Rows
            Dim AM As String = row.Cells("AM").Value

            For Each c As DataGridViewCell In row.Cells

                ' The first six columns hold student details. Subjects start at column 6, the same
                ' index RemovedgvStudentsEmptyCells uses.
                If c.ColumnIndex < firstsubjcolumn Then Continue For

                ' Matching is on both AM and the cell's subject, so details carry over only when
                ' the student kept that same subject.
                Dim rows() As Data.DataRow = dta.Select("AM ='" & AM & "' AND ExamsSubject='" & Replace(If(IsDBNull(c.Value), "", c.Value), "'", "''") & "'")

                Dim facilities As Integer = 1
                Dim ExamRoom As String = ""
                Dim Supervisor As String = ""
                ' With no earlier row, the defaults are facilities 1 and empty room and
                ' supervisor.
                If Not IsNothing(rows) AndAlso rows.Length > 0 Then
                    facilities = If(Not IsDBNull(rows(0)("facilities")), rows(0)("facilities"), 1)
                    ExamRoom = If(Not IsDBNull(rows(0)("ExamRoom")), rows(0)("ExamRoom"), "")
                    Supervisor = If(Not IsDBNull(rows(0)("Supervisor")), rows(0)("Supervisor"), "")
                End If
                Dim examsubj As String = If(IsDBNull(c.Value), "", c.Value)
                ' Empty cells, including DBNull, produce no row.
                If examsubj <> "" Then
                    sql &= "('" & Replace(AM, "'", "''") & "', '" & Replace(examsubj, "'", "''") & "', " & facilities & ", '" & Replace(ExamRoom, "'", "''") & "', '" & Replace(Supervisor, "'", "''") & "' ), "
                    noprows = True
                    i += 1
                    ' Same 999-row flush as the subject insert above.
                    If i = 999 Then
                        sql = Strings.Left(sql, sql.Length - 2)
                        dt = RunSqlAccessR(sql, -10, 0)
                        i = 0
                        sql = "INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES "
                        noprows = False
                    End If
                End If

            Next
        Next
        If noprows Then
            sql = Strings.Left(sql, sql.Length - 2)
            dt = RunSqlAccessR(sql, -10, 0)
        End If
        Label2.Text = "Τα εξεταζόμενα επιλέγηκαν από αποθήκευση."
        MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", vbInformation + vbOKOnly, "Αποθήκευση")

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click

        Close()
    End Sub

    Private Sub LoadExamSubjects()
        ' The grid shows only subjects for the class value selected in cbTaxi.
        dgvExamSubjects.DataSource = GetExamSubjects(cbTaxi.SelectedValue)
        dgvExamSubjects.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        If Not chkShowAll.Checked Then
            'hide rows with Examined Subjects Already added to the Time Table
            DgvExamSubjectsRowsRemove()
        End If
    End Sub

    Private Function GetExamSubjects(Taxi As String) As DataTable
        Dim sql As String

        Dim dates2 As String() = Nothing
        dates2 = GetOtherDatesExamed()
        If dates2 IsNot Nothing Then dates2 = Array.ConvertAll(dates2, Function(d) Replace(d, "'", "''"))
        ' Example: {"A", "B'C"} becomes A','B''C, which the query wraps as IN ('A','B''C').
        Dim datesStr2 As String = Join(dates2, "','")


        ' The inner join on per-subject counts drops subjects that no student sits. The count is
        ' taken over all students, not only those of this class. The class is the first character
        ' of ExamsSubjectOMP.
        sql = "SELECT DISTINCT(A.ExamsSubject) AS Μάθημα, LEFT(ExamsSubjectOMP,1) AS Τάξη, [Αρ. Μαθητών] FROM tblExams_Subjects AS A JOIN (SELECT ExamsSubject, COUNT(*) AS [Αρ. Μαθητών] FROM tblExams_Students GROUP BY [ExamsSubject] ) AS B ON A.ExamsSubject = B.ExamsSubject WHERE LEFT(ExamsSubjectOMP,1)='" & Replace(Taxi, "'", "''") & "' " & " AND A.ExamsSubject NOT IN ('" & datesStr2 & "') ORDER BY Τάξη, A.ExamsSubject"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        Return dt
    End Function

    Private Sub TabPage2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.VisibleChanged
        ' On show, the tab reloads the time table, class list, subject list and totals in that
        ' order.
        If TabPage2.Visible Then
            Me.Cursor = Cursors.WaitCursor
            LoadExamTimeTable()
            LoadTaxi()
            LoadExamSubjects()
            CalculateTimeTableTotals()
            ' Accepting changes after the reload means a later GetChanges(Modified) sees only
            ' edits made by the user.
            If Not IsNothing(dgvExamTimeTable.DataSource) Then dgvExamTimeTable.DataSource.AcceptChanges()
            Me.Cursor = Cursors.Default
        Else

            If Not IsNothing(dgvExamTimeTable.DataSource) Then
                ' On hide, only modified rows count as unsaved; added or deleted rows do not
                ' trigger the prompt.
                Dim CD As DataTable = dgvExamTimeTable.DataSource.GetChanges(DataRowState.Modified)
                If Not IsNothing(CD) Then
                    If MsgBox("Υπάρχουν αλλαγές που δεν έχετε αποθηκεύσει." & vbNewLine & "Θέλετε να αποθηκεύσετε τις αλλαγές;", vbYesNo + vbInformation, "Αποθήκευση") = MsgBoxResult.Yes Then
                        CmdSaveExamTimeTable_Click(Nothing, Nothing)
                    End If
                End If
            End If


        End If
    End Sub

    Private Sub LoadExamTimeTable()
        ' Cleared first so AddToExamTimeTable rebuilds from nothing.
        dgvExamTimeTable.DataSource = Nothing
        Dim sql As String
        ' Left joins keep time-table subjects with no students, whose Taxi is then null. DISTINCT
        ' includes Taxi, so a subject sat by students of two classes gives one row per class.
        sql = "SELECT DISTINCT tblExams_TimeTable.ExamsSubject, ExamDate, StartTime, EndTime, LEFT(Class,1) AS Taxi FROM tblExams_TimeTable LEFT JOIN tblExams_Students on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject LEFT JOIN Students ON tblExams_Students.AM=Students.AM ORDER BY ExamDate, StartTime, Taxi, ExamsSubject"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        For Each dr As DataRow In dt.Rows
            AddToExamTimeTable(dr("ExamsSubject"), dr("ExamDate"), False)
        Next
        CalculateTimeTableTotals()
    End Sub

    Private Sub LoadTaxi()
        ' The handler is detached while binding, because setting DataSource raises
        ' SelectedIndexChanged before the display and value members are in place.
        RemoveHandler cbTaxi.SelectedIndexChanged, AddressOf CbTaxi_SelectedIndexChanged
        cbTaxi.DataSource = GetTaxeis()
        cbTaxi.DisplayMember = "Τάξη"
        cbTaxi.ValueMember = "Value"
        AddHandler cbTaxi.SelectedIndexChanged, AddressOf CbTaxi_SelectedIndexChanged
    End Sub

    Private Function GetTaxeis() As DataTable
        ' UNION merges classes from students and from saved subjects and removes duplicates. Each
        ' item shows the first character followed by "Τάξη", with that character as its value.
        Dim sql As String = "SELECT DISTINCT(LEFT(Class,1) + ' Τάξη') AS Τάξη, LEFT(Class,1) AS Value FROM Students WHERE LEN(Class)>0 AND LEN(AM)<=" & AM_Length & " 
                    UNION
                SELECT DISTINCT(LEFT(ExamsSubjectOMP,1) + ' Τάξη') AS Τάξη, LEFT(ExamsSubjectOMP,1) AS Value FROM tblExams_Subjects WHERE LEN(ExamsSubjectOMP)>0 ORDER BY Τάξη"
        Return RunSqlAccessR(sql, -10, 0)
    End Function

End Class
