' Builds, shows and saves a per-student grid of exam subjects and their support values.
' LoadStudentParameters reads every student joined to their stored exam entries and folds them
' into one row per student, with up to 13 subject and value column pairs. It binds that row set to
' dgvStudentParameters and accepts changes, so that only later edits count as modified. The save
' handler takes those modified rows and, for each student, rereads the stored rows, deletes them
' and inserts one row per subject with the edited value. Values joined with " | ", the form
' CheckForConflict produces for selected subjects sharing a slot, are split back into separate
' rows on save.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the grid source in memory. Each student gets one row, with that student's distinct
    ''' exam subjects placed left to right in the Μάθημα columns and each subject's support value in
    ''' the matching Δ column.
    ''' </summary>
    Private Sub LoadStudentParameters()
        Dim dtblStudentParameters As New DataTable
        With dtblStudentParameters
            ' Only the Δ columns are Int32, and they are the ones left editable below. The save
            ' handler pairs Μάθημα k with Δk by the number in the column name.
            .Columns.Add("AM", Type.GetType("System.String"))
            .Columns.Add("Επίθετο", Type.GetType("System.String"))
            .Columns.Add("Όνομα", Type.GetType("System.String"))
            .Columns.Add("Τμήμα", Type.GetType("System.String"))
            .Columns.Add("Μάθημα 1", Type.GetType("System.String"))
            .Columns.Add("Δ1", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 2", Type.GetType("System.String"))
            .Columns.Add("Δ2", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 3", Type.GetType("System.String"))
            .Columns.Add("Δ3", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 4", Type.GetType("System.String"))
            .Columns.Add("Δ4", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 5", Type.GetType("System.String"))
            .Columns.Add("Δ5", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 6", Type.GetType("System.String"))
            .Columns.Add("Δ6", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 7", Type.GetType("System.String"))
            .Columns.Add("Δ7", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 8", Type.GetType("System.String"))
            .Columns.Add("Δ8", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 9", Type.GetType("System.String"))
            .Columns.Add("Δ9", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 10", Type.GetType("System.String"))
            .Columns.Add("Δ10", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 11", Type.GetType("System.String"))
            .Columns.Add("Δ11", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 12", Type.GetType("System.String"))
            .Columns.Add("Δ12", Type.GetType("System.Int32"))
            .Columns.Add("Μάθημα 13", Type.GetType("System.String"))
            .Columns.Add("Δ13", Type.GetType("System.Int32"))

        End With
        Dim Sql As String
        ' The RIGHT JOIN keeps students who have no exam rows, and for them ISNULL turns the
        ' missing subject into '', so the subject comparisons below meet a string rather than
        ' DBNull. The ORDER BY sets the grid's row order.
        Sql = "SELECT tblExams_StudentsID, Students.AM, LastName, FirstName, Class, ISNULL(ExamsSubject, '') AS ExamsSubject, facilities FROM tblExams_Students RIGHT JOIN Students ON tblExams_Students.AM=Students.AM WHERE LEN(Students.AM)<=" & AM_Length & " AND Students.AM<>" & AM_Kanenas & " ORDER BY Class, LastName, FirstName, AM"

        Dim StudentsSubjects As DataTable = RunSqlAccessR(Sql, -10, 0)
        ' Anonymous-type properties marked Key take part in equality, so Distinct collapses a
        ' student's several rows (one per subject) into one entry; a student stored with two
        ' subjects yields a single entry here.
        Dim Students = StudentsSubjects.AsEnumerable.Select(Function(Student) New With {Key .AM = Student.Item("AM"), Key .LastName = Student.Item("LastName"),
                                                            Key .FirstName = Student.Item("FirstName"), Key .Class = Student.Item("Class")}).Distinct.ToList
        Dim Subjects As List(Of Object)
        Dim Lesson As String = "Μάθημα "
        For Each Student In Students
            Dim i As Integer = 1
            ' These are the subjects for this student only, with duplicates removed. A student
            ' with no exam rows gets a single empty-string subject.
            Subjects = (From Subject In StudentsSubjects.AsEnumerable
                        Where Subject.Item("AM") = Student.AM
                        Select Subject.Item("ExamsSubject")).Distinct.ToList
            ' Subjects holds no duplicates, so IndexOf returns each item's own position and
            ' Lessons ends up as a copy of Subjects in the same order.
            Dim Lessons(Subjects.Count - 1) As String
            For Each Subject As String In Subjects
                Lessons(Subjects.IndexOf(Subject)) = Subject
            Next
            Dim drStudentParameters As DataRow = dtblStudentParameters.NewRow
            drStudentParameters("AM") = Student.AM
            drStudentParameters("Επίθετο") = Student.LastName
            drStudentParameters("Όνομα") = Student.FirstName
            drStudentParameters("Τμήμα") = Student.Class
            If Not IsNothing(Lessons) Then
                ' i restarts at 1 for each student, so the k-th subject goes into "Μάθημα k" and
                ' "Δk". For example, subjects A and B give Μάθημα 1 = A with Δ1, and Μάθημα 2 = B
                ' with Δ2.
                For Each Val As String In Lessons
                    Dim aSubject As String = Val
                    drStudentParameters(Lesson & i) = aSubject

                    If Not IsNothing(aSubject) Then
                        ' For a " | " joined value, only the first subject is used to look up the
                        ' support value.
                        If aSubject.Contains(" | ") Then
                            aSubject = Split(aSubject, " | ")(0)
                        End If
                    End If
                    ' The facilities of the first stored row matching the student and subject are
                    ' used. For a student with no exam rows this is the NULL produced by the right
                    ' join.
                    Dim facilities = (From Subj In StudentsSubjects.AsEnumerable
                                      Where Subj.Item("AM") = Student.AM AndAlso Subj.Item("ExamsSubject") = aSubject
                                      Select Subj.Item("facilities")).ToList
                    drStudentParameters("Δ" & i) = facilities(0)
                    i += 1
                Next
            End If

            dtblStudentParameters.Rows.Add(drStudentParameters)
        Next

        dgvStudentParameters.DataSource = dtblStudentParameters
        For Each col As DataGridViewColumn In dgvStudentParameters.Columns
            ' Only the Δ columns stay editable. No other column name contains the uppercase delta,
            ' so the identity and subject columns become read-only.
            If Not col.Name.Contains("Δ") Then
                col.ReadOnly = True
            Else
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            Select Case col.Name
                Case "AM"
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Case "Επίθετο"
                    col.Width = 150
                Case "Όνομα"
                    col.Width = 150
                Case "Τμήμα"
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End Select
        Next

        ' Marks every row Unchanged, so that GetChanges(Modified) in the save handler returns only
        ' rows edited after loading.
        dgvStudentParameters.DataSource.AcceptChanges()

        AddColorToFacilities_StudentParameters(-1)
    End Sub
    ''' <summary>
    ''' Replaces Subjects, passed ByRef, with one entry per exam slot, meaning equal ExamDate and
    ''' StartTime. Selected subjects that share a slot are joined with " | ". Slots whose ExamDate
    ''' is " " or that hold none of the selected subjects are skipped.
    ''' </summary>
    Private Sub CheckForConflict(ByRef Subjects() As String)
        Dim SelectedSubjects() As String = Subjects
        Dim ConflictSubjects() As String = Nothing
        ' There is one entry per distinct subject, date and start time, so a slot shared by
        ' several subjects is visited once per subject. The Contains check on ConflictSubjects
        ' below drops the repeats.
        Dim ExamDates = (From a In tblExams_TimeTable_ Where a.Item("ExamDate") <> " " Order By a.Item("ExamDate"), a.Item("ExamsSubject")
                         Select ExamsSubject = a.Item("ExamsSubject"), ExamDate = a.Item("ExamDate"), StartTime = a.Item("StartTime")).Distinct
        For Each ExamDate In ExamDates
            Dim aSubject() As String = Nothing
            ' Within one slot the date is fixed, so ordering by subject makes the joined text
            ' alphabetical and identical on each visit. Example: selected A, B and C, with A and B
            ' at the same date and time, give "A | B" twice, which is stored once, and C alone
            ' gives "C".
            Dim ExamDay = From a In tblExams_TimeTable_
                          Where (a.Item("ExamDate") = ExamDate.ExamDate AndAlso a.Item("StartTime") = ExamDate.StartTime) AndAlso SelectedSubjects.Contains(a.Item("ExamsSubject"))
                          Order By a.Item("ExamDate"), a.Item("ExamsSubject")
                          Select ExamsSubject = a.Item("ExamsSubject"), aExamDate = a.Item("ExamDate") Distinct
            For Each aDay In ExamDay
                If IsNothing(aSubject) Then
                    ReDim aSubject(0)
                    aSubject(0) = aDay.ExamsSubject
                Else
                    If Not aSubject.Contains(aDay.ExamsSubject) Then
                        ReDim Preserve aSubject(aSubject.Length)
                        aSubject(aSubject.Length - 1) = aDay.ExamsSubject
                    End If
                End If
            Next
            ' A slot holding none of the selected subjects leaves aSubject as Nothing and adds
            ' nothing.
            If IsNothing(aSubject) Then Continue For
            If IsNothing(ConflictSubjects) Then
                ReDim ConflictSubjects(0)
                ConflictSubjects(0) = Join(aSubject, " | ")
            Else
                If Not ConflictSubjects.Contains(Join(aSubject, " | ")) Then
                    ReDim Preserve ConflictSubjects(ConflictSubjects.Length)
                    ConflictSubjects(ConflictSubjects.Length - 1) = Join(aSubject, " | ")
                End If
            End If
        Next
        ' If no slot matched, ConflictSubjects is still Nothing and the caller's array becomes
        ' Nothing.
        Subjects = ConflictSubjects

    End Sub

    ''' <summary>
    ''' Saves each edited student by replacing all of that student's rows in tblExams_Students.
    ''' </summary>
    Private Sub CmdSaveStudentParameters_Click(sender As Object, e As EventArgs) Handles cmdSaveStudentParameters.Click
        Cursor = Cursors.WaitCursor
        ' GetChanges returns a copy holding only the modified rows, or Nothing when no row was
        ' edited.
        Dim ChangesTable As DataTable = dgvStudentParameters.DataSource.GetChanges(DataRowState.Modified)
        If Not IsNothing(ChangesTable) Then
            For Each Row As DataRow In ChangesTable.Rows
                Dim AM As String = Row.Item("AM")
                ' This read comes before the DELETE below so that each subject's existing ExamRoom
                ' and Supervisor can be written back. Reversing the order would lose them.
                Dim Sql = "SELECT AM, ExamsSubject, facilities, ExamRoom, Supervisor FROM tblExams_Students WHERE AM ='" & Replace(AM, "'", "''") & "'"
                Dim dtblTblExamsStudents As DataTable = RunSqlAccessR(Sql, -10, 0)
                Sql = "DELETE FROM tblExams_Students WHERE AM ='" & Replace(AM, "'", "''") & "'"
                Call RunSqlAccessR(Sql, -10, 0)
                Dim AddNewRecord As Boolean = False
                Sql = "INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES "
                For Each col As DataColumn In ChangesTable.Columns
                    ' Null or empty subject cells add no row. If a student has none, the DELETE
                    ' stands and nothing is inserted.
                    If col.ColumnName.Contains("Μάθημα") AndAlso Not IsDBNull(Row.Item(col)) AndAlso Row.Item(col) <> "" Then
                        AddNewRecord = True
                        Dim ExamRoom As String = ""
                        Dim Supervisor As String = ""

                        Dim ExRoomSupervisor() As DataRow = dtblTblExamsStudents.Select("AM ='" & Replace(AM, "'", "''") & "' AND ExamsSubject='" & Replace(Row.Item(col), "'", "''") & "'")
                        If Row.Item(col).ToString.Contains(" | ") Then

                            ' For a joined value, the room and supervisor are taken from its first
                            ' subject and are then given to every subject in it.
                            ExRoomSupervisor = dtblTblExamsStudents.Select("AM ='" & Replace(AM, "'", "''") & "' AND ExamsSubject='" & Replace(Split(Row.Item(col), " | ")(0), "'", "''") & "'")

                        End If
                        If Not IsNothing(ExRoomSupervisor) AndAlso ExRoomSupervisor.Length > 0 Then
                            ExamRoom = If(Not IsDBNull(ExRoomSupervisor(0).Item("ExamRoom")), ExRoomSupervisor(0).Item("ExamRoom"), "")
                            Supervisor = If(Not IsDBNull(ExRoomSupervisor(0).Item("Supervisor")), ExRoomSupervisor(0).Item("Supervisor"), "")
                        End If
                        ' Len("Μάθημα ") is 7 and "Μάθημα" has six characters, so Mid starts at
                        ' the space. "Μάθημα 12" gives " 12", which converts to 12 and selects
                        ' Δ12.
                        Dim Ind As Integer = Mid(col.ColumnName, Len("Μάθημα "))
                        ' An empty support value is saved as 1, the value of a newly added subject.
                        If Row.Item(col).ToString.Contains(" | ") Then
                            ' Each part becomes its own row with the same support value, room and
                            ' supervisor. "A | B" with Δ1 = 2 gives two tuples, one for A and one
                            ' for B, both carrying 2.
                            Dim ExamsSubject() = Split(Row.Item(col), " | ")
                            For Each aSubject As String In ExamsSubject
                                Sql += "('" & Replace(AM, "'", "''") & "', '" & Replace(aSubject, "'", "''") & "', " & If(IsDBNull(Row.Item("Δ" & Ind)), 1, Row.Item("Δ" & Ind)) & ", '" & Replace(ExamRoom, "'", "''") & "', '" & Replace(Supervisor, "'", "''") & "' ), "
                            Next
                        Else
                            Sql += "('" & Replace(AM, "'", "''") & "', '" & Replace(Row.Item(col), "'", "''") & "', " & If(IsDBNull(Row.Item("Δ" & Ind)), 1, Row.Item("Δ" & Ind)) & ", '" & Replace(ExamRoom, "'", "''") & "', '" & Replace(Supervisor, "'", "''") & "' ), "

                        End If
                    End If
                Next
                If AddNewRecord = True Then
                    ' Drops the trailing ", " left after the last tuple so the VALUES list ends
                    ' cleanly.
                    Sql = Microsoft.VisualBasic.Left(Sql, Sql.Length - 2)
                    Dim dtblAfterDel As DataTable = RunSqlAccessR(Sql, -10, 0)
                End If
            Next

            ChangesTable.AcceptChanges()

            MsgBox("Οι αλλαγές αποθηκεύτηκαν με επιτυχία", vbInformation, "Αποθήκευση")

        End If

        Cursor = Cursors.Default
    End Sub

End Class
