' Validates and saves a teacher's test declaration for one class or co-teaching group, subject,
' date and period, then re-checks it against the in-memory tables and withdraws it if it
' conflicts. SaveTest takes the slot either from the custom-declaration controls or from the
' current grid rows. It then applies settings-driven hard stops (consecutive tests, tests per
' week) and Yes/No warnings about students in activities or taking the subject, and shows a
' confirmation dialog. After the INSERT it calls CopytblDeclareTestTable_, recomputes the
' warned-tests hash and looks for other declarations of the same class that day. Either conflict
' deletes the new row by its ID.
Imports System.Text

Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub SaveTest()

        Dim SQL, SettingsSQL As String
        Dim Found As Boolean = False
        Dim NoOfOccupiedStudents As Integer
        Dim TestDate As Date
        Dim tstSubject As String
        Dim tblDeclareTestBeforeWarnings_tstTestDate As String
        Dim tblDeclareTestBeforeWarnings_tstPeriod As Integer
        Dim tblDeclareTestBeforeWarnings_tstTmSynd As String
        Dim tblDeclareTestBeforeWarnings_tstTestType As Integer
        Dim tblDeclareTestBeforeWarnings_TestIncludeInReports As Boolean
        ' Receives nothing in this method except through the INSERT call below; afterwards it is
        ' treated as the DeclareTestID of the new row, both for the re-checks and for the DELETE.
        Dim tblDeclareTestBeforeWarningsIDNumber As Integer
        Dim ContiniousTestsFound As Boolean
        Dim NoOfContiniousTestsDays, NoOfContiniousTestsDiora As Integer
        Dim TestsPerWeekExceeded As Boolean
        Dim WarnedTestsBuilder As StringBuilder
        Dim WarnedTestsString As String
        ' Hash of the concatenated fields of the existing tests that share the slot with students
        ' of this subject; stored with the row and recomputed after saving to detect changes.
        Dim WarnedTestsHash As Integer
        Dim ActivityAnswer, TestAnswer As Windows.Forms.DialogResult
        ' Activities of single students (ActAMType 1) have no subject, class or group: "". Only
        ' students with choices or a class are counted.
        Dim AvailableLesson As String = ""
        ' Always True here, so the third condition of the AvailableLessons queries never admits
        ' extra rows.
        Dim blnStudentChoicesInAreaChart As Boolean = True

        ' All three grids need at least one row, because the non-custom path reads their current
        ' rows; this exit happens before the wait cursor is set, so there is no cursor to restore.
        If dgvStudents.RowCount = 0 Or dgvClassesITeach.RowCount = 0 Or dgvAllOrAvailableDates.RowCount = 0 Then
            MsgBox("Δεν υπάρχουν αρκετές πληροφορίες για την αποθήκευση του διαγωνίσματος." & vbNewLine & "Η αποθήκευση δεν μπορεί να πραγματοποιηθεί.", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Every later exit path resets the cursor to Default before leaving.
        Me.Cursor = Cursors.WaitCursor
        ' A custom declaration takes date, period, class and subject from the picker and combo
        ' boxes; otherwise they come from the selected rows of the dates grid and the classes
        ' grid.
        If chkCustomDeclaration.Checked Then
            TestDate = dtAllOrAvailableDatesDate.Value
            tblDeclareTestBeforeWarnings_tstTestDate = TestDate.ToString("yyyy/MM/dd")
            If cbAllOrAvailableDatesPeriod.Text <> "" Then
                ' The combo text is converted implicitly to Integer, so non-numeric text raises a
                ' conversion error rather than reaching the database.
                tblDeclareTestBeforeWarnings_tstPeriod = cbAllOrAvailableDatesPeriod.Text
            Else
                MsgBox("Δεν έχετε επιλέξει περίοδο." & vbNewLine & "Παρακαλώ επιλέξτε περίοδο και ξαναδοκιμάστε.", MsgBoxStyle.Information, "Επιλέξτε Περίοδο")
                MsgBox("Η δήλωση του διαγωνίσματος έχει ακυρωθεί", MsgBoxStyle.Information, "Ακύρωση Δήλωσης")
                ' Opens the period list so the user can pick one before trying again.
                cbAllOrAvailableDatesPeriod.DroppedDown = True
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            tblDeclareTestBeforeWarnings_tstTmSynd = cbClassesITeachTmSynd.Text
            tstSubject = cbClassesITeachSubject.Text
        Else
            TestDate = dgvAllOrAvailableDates.CurrentRow.Cells("Ημερομηνία").Value
            ' Dates are kept as "yyyy/MM/dd" strings because the in-memory declarations are
            ' compared by string equality on tstTestDate below; "/" in a custom .NET format is the
            ' current culture's date separator.
            tblDeclareTestBeforeWarnings_tstTestDate = TestDate.ToString("yyyy/MM/dd")
            tblDeclareTestBeforeWarnings_tstPeriod = dgvAllOrAvailableDates.CurrentRow.Cells("Περ.").Value
            tblDeclareTestBeforeWarnings_tstTmSynd = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
            tstSubject = dgvClassesITeach.CurrentRow.Cells("Μάθημα").Value
        End If

        ' SelectedValue of the test-type combo is stored as the TestType column; IncludeInReports
        ' is always True for declarations made here.
        tblDeclareTestBeforeWarnings_tstTestType = cbTestType.SelectedValue
        tblDeclareTestBeforeWarnings_TestIncludeInReports = True

        'Check Settings NoContiniousTests
        SettingsSQL = "SELECT NoContiniousTests FROM Settings"
        ' Settings is read as a single row; a NULL value in the column skips this check entirely.
        Dim SettingsDT1 As Object = RunSqlAccessR(SettingsSQL)
        'If NoContiniousTests = True then check if diagonisma tha simvei se syneheis periodous
        If Not IsDBNull(SettingsDT1.Rows(0).Item("NoContiniousTests")) Then
            If SettingsDT1.Rows(0).Item("NoContiniousTests") Then
                ' When ContiniousTestsExist returns False, the declaration is refused; the
                ' settings read next are used only to fill in the refusal message.
                ContiniousTestsFound = ContiniousTestsExist(TestDate, tblDeclareTestBeforeWarnings_tstTmSynd, tstSubject)
                If Not ContiniousTestsFound Then
                    Dim ContiniousSettingsSQL As String = "SELECT NoOfContiniousTestsDays, NoOfContiniousTestsDiora FROM Settings"
                    Dim ContiniousSettingsDT As DataTable = RunSqlAccessR(ContiniousSettingsSQL)
                    If Not IsDBNull(ContiniousSettingsDT.Rows(0)("NoOfContiniousTestsDays")) Then
                        NoOfContiniousTestsDays = ContiniousSettingsDT.Rows(0)("NoOfContiniousTestsDays")
                    Else
                        ' If either limit is NULL in Settings, the message shows 2 for that limit.
                        NoOfContiniousTestsDays = 2
                    End If
                    If Not IsDBNull(ContiniousSettingsDT.Rows(0)("NoOfContiniousTestsDiora")) Then
                        NoOfContiniousTestsDiora = ContiniousSettingsDT.Rows(0)("NoOfContiniousTestsDiora")
                    Else
                        NoOfContiniousTestsDiora = 2
                    End If
                    MsgBox("Η δήλωση του διαγωνίσματος δεν μπορεί να προχωρήσει." & vbNewLine & vbNewLine & "1 - Απαγορεύεται η δήλωση διαγωνίσματος σε περισσότερες από " & NoOfContiniousTestsDays & " συνεχόμενες περιόδους στο ίδιο τμήμα/συνδιδασκαλία και μάθημα." & vbNewLine & "2 - Απαγορεύεται η δήλωση διαγωνίσματος σε περισσότερα από " & NoOfContiniousTestsDiora & " συνεχόμενα δίωρα στο ίδιο τμήμα/συνδιδασκαλία και μάθημα.", MsgBoxStyle.Critical, "Ακύρωση Δήλωσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If
        'Check Settings NoOfTestsPerWeek
        SettingsSQL = "SELECT NoOfTestsPerWeek FROM Settings"
        Dim SettingsDT2 As Object = RunSqlAccessR(SettingsSQL)
        'If NoOfTestsPerWeek >0 then check if on that week and for that class/synd and subject the number of tests that exist assuming that this declaration is added nuber is > than NoOfTestsPerWeek
        If Not IsDBNull(SettingsDT2.Rows(0).Item("NoOfTestsPerWeek")) Then
            ' A limit of 0 or NULL disables the weekly check; a positive value is passed to
            ' NoOfTestsPerWeekExceeded as the allowed maximum.
            If SettingsDT2.Rows(0).Item("NoOfTestsPerWeek") > 0 Then
                TestsPerWeekExceeded = NoOfTestsPerWeekExceeded(TestDate, tblDeclareTestBeforeWarnings_tstTmSynd, SettingsDT2.Rows(0).Item("NoOfTestsPerWeek"), tstSubject)
                If TestsPerWeekExceeded Then
                    MsgBox("Η δήλωση του διαγωνίσματος δεν μπορεί να προχωρήσει." & vbNewLine & vbNewLine & "Απαγορεύεται να δηλωθούν περισσότερα από " & SettingsDT2.Rows(0).Item("NoOfTestsPerWeek") & " διαγωνίσματα ανά μαθητή ανά εβδομάδα.", MsgBoxStyle.Critical, "Ακύρωση Δήλωσης")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
        End If

        Dim tblDeclareTestBeforeWarnings_DeclaredTmSynds As List(Of Object) = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTestDate") = tblDeclareTestBeforeWarnings_tstTestDate And tblDeclareTest("tstPeriod") = tblDeclareTestBeforeWarnings_tstPeriod Select tblDeclareTest("tstTmSynd")).ToList
        Dim tblDeclareTestBeforeWarnings_CoveredStudents As List(Of Object) = (From Students In Students_ Where Students("Class") = tblDeclareTestBeforeWarnings_tstTmSynd Select Students("StudentID")).ToList
        ' Classes that appear both among students and among existing declarations; if the declared
        ' class is not one of them, the covered students are reloaded for that class.
        Dim tblDeclareTestBeforeWarnings_CoveredClasses As List(Of Object) = (From Student In Students_ Join tblDeclareTest In tblDeclareTest_ On Student("Class") Equals tblDeclareTest("tstTmSynd") Where Student("Class") = tblDeclareTest("tstTmSynd") Select Student("Class") Distinct).ToList
        ' The declared class is the one checked, so a custom declaration checks the class of its
        ' own fields, not the grid's.
        If Not tblDeclareTestBeforeWarnings_CoveredClasses.Contains(tblDeclareTestBeforeWarnings_tstTmSynd) Then
            tblDeclareTestBeforeWarnings_CoveredStudents = (From Students In Students_ Where Students("Class") = tblDeclareTestBeforeWarnings_tstTmSynd Select Students("StudentID")).ToList
        End If

        ' One entry per student with choices or a class, as the rightmost AM_Length characters of
        ' their AM, ordered by surname and first name, with duplicates removed; matched against
        ' activity AMs further down.
        Dim tblDeclareTestBeforeWarnings_AvailableLessons As List(Of String) = (From Students In Students_ Group Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Into Group From StudentChoice In Group.DefaultIfEmpty Where Group.ToList.Count > 0 Or Students("Class") <> AvailableLesson Or blnStudentChoicesInAreaChart = False Order By Students("LastName"), Students("FirstName") Select Microsoft.VisualBasic.Right(Students("AM"), AM_Length) Distinct).ToList
        ' Students with a StudentChoices row whose Choice equals the subject being declared.
        Dim tblDeclareTestBeforeWarnings_OccupiedStudents As List(Of Object) = (From StudentChoices In StudentChoices_ Where StudentChoices("Choice") = tstSubject Select StudentChoices("StudentID")).ToList
        ' Each student row appears once even with several matching choice rows; students with an
        ' empty class are left out. Example: 3 students chose the subject and one has no class, so
        ' the count is 2.
        Dim tblDeclareTestBeforeWarnings_OccupiedStudentsDT As List(Of Object) = (From Students In Students_ Where tblDeclareTestBeforeWarnings_OccupiedStudents.Contains(Students("StudentID")) AndAlso Students("Class") <> AvailableLesson Select Students("AM")).ToList
        NoOfOccupiedStudents = tblDeclareTestBeforeWarnings_OccupiedStudentsDT.Count
        ' Holds the subject value once per matching choice that joins to a student; it serves only
        ' as the set of choices to look for below.
        Dim tblDeclareTestBeforeWarnings_OccupiedGroups As List(Of Object) = (From StudentChoices In StudentChoices_ Join Students In Students_ On StudentChoices("StudentID") Equals Students("StudentID") Where StudentChoices("Choice") = tstSubject Select StudentChoices("Choice")).ToList
        ' After grouping by AM and class and flattening again, this yields the class of every
        ' student whose choice is the subject, repeated per match; only Contains is used on it, so
        ' repeats do not matter.
        Dim tblDeclareTestBeforeWarnings_OccupiedGroupsDT As List(Of Object) = (From Students In Students_ Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Group By AM = Students("AM"), [Class] = Students("Class") Into Group From Member In Group Where tblDeclareTestBeforeWarnings_OccupiedGroups.Contains(Member.StudentChoices("Choice")) Select Member.Students("Class")).ToList

        ' Existing declarations in exactly the same date and period whose class holds students
        ' taking this subject; these are the tests the new one would clash with.
        Dim WarnedTests = From tblDeclareTest In tblDeclareTest_ Where tblDeclareTestBeforeWarnings_OccupiedGroupsDT.Contains(tblDeclareTest("tstTmSynd")) AndAlso tblDeclareTest("tstTestDate") = tblDeclareTestBeforeWarnings_tstTestDate AndAlso tblDeclareTest("tstPeriod") = tblDeclareTestBeforeWarnings_tstPeriod Select ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"), Μάθημα = tblDeclareTest("tstSubject"), ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"), Περίοδος = tblDeclareTest("tstPeriod"), Καθηγητής = tblDeclareTest("tstTeacher")
        WarnedTestsBuilder = New StringBuilder
        ' The field order (date, teacher, subject, period, class) must match the recomputation
        ' after saving, or the two hashes would differ for identical data.
        For Each WarnedTest In WarnedTests
            WarnedTestsBuilder.Append(WarnedTest.ΗμΔιαγωνίσματος)
            WarnedTestsBuilder.Append(WarnedTest.Καθηγητής)
            WarnedTestsBuilder.Append(WarnedTest.Μάθημα)
            WarnedTestsBuilder.Append(WarnedTest.Περίοδος)
            WarnedTestsBuilder.Append(WarnedTest.ΤμήμαΣυνδιδασκαλία)
        Next
        WarnedTestsString = WarnedTestsBuilder.ToString
        ' An empty result hashes the empty string, so "no clashing tests" still gives a definite
        ' value to compare later in the same run.
        WarnedTestsHash = WarnedTestsString.GetHashCode

        ' Picks individual-student activities (type 1, with empty subject, class and group) on the
        ' test's date and period, and splits each one's comma-separated AM list into separate AMs.
        Dim AllActivities As EnumerableRowCollection(Of String()) = From Activity In Activities_ Where Activity("ActSubject") = AvailableLesson AndAlso Activity("ActWithClass") = AvailableLesson AndAlso Activity("ActWithSynd") = AvailableLesson AndAlso Activity("ActAMType") = 1 AndAlso Activity("ActDate1") = tblDeclareTestBeforeWarnings_tstTestDate AndAlso Activity("ActPeriod1") = tblDeclareTestBeforeWarnings_tstPeriod Select Split(Activity("ActAM"), ",")

        Dim NumberOfStudentsWithActivity As Integer = 0
        'Checks if student is being decleared has an activity also, meaning maybe he will be absent. if true it shows him the confirmation dialog
        For Each ActivityStudents As String() In AllActivities
            For Each tmp As String In ActivityStudents
                ' Each AM is converted to Integer, so a non-numeric entry in the list raises a
                ' conversion error.
                Dim AM_ As Integer = tmp
                ' A student is counted once per activity they appear in. Example: one activity
                ' listing "1203,1457", with both AMs present in the list, adds 2.
                For Each AvailableL In tblDeclareTestBeforeWarnings_AvailableLessons
                    If AvailableL = tmp Then
                        NumberOfStudentsWithActivity = NumberOfStudentsWithActivity + 1
                    End If
                Next
            Next
        Next
        Dim ActivitiesExist As Boolean = False
        If NumberOfStudentsWithActivity > 0 Then
            ActivityAnswer = MsgBox("Υπάρχουν " & NumberOfStudentsWithActivity & " μαθητές που λαμβάνουν μέρος σε δραστηριότητα και πιθανόν να απουσιάζουν τη μέρα του διαγωνίσματος." & vbNewLine & "Θέλετε σίγουρα να συνεχίσετε με την αποθήκευση;", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Μαθητές συμμετέχουν σε δραστηριότητα")
            If ActivityAnswer = Windows.Forms.DialogResult.No Then
                MsgBox("Η δήλωση του διαγωνίσματος έχει ακυρωθεί", MsgBoxStyle.Information, "Ακύρωση Δήλωσης")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Marks the warning so it is shown in the confirmation dialog and stored as
            ' tstActWarned.
            ActivitiesExist = True
        End If

        ' The count used here is the number of students, with a class, who take the declared
        ' subject.
        If NoOfOccupiedStudents > 0 Then
            'Now we have a list of the students who have test alreay
            SQL = "SELECT MulTests FROM Settings"
            Dim SettingsDT As DataTable = RunSqlAccessR(SQL)
            If Not IsDBNull(SettingsDT.Rows(0)("MulTests")) Then
                ' MulTests = 1 forbids the declaration outright; any other non-NULL value, or
                ' NULL, falls through to the Yes/No question.
                If SettingsDT.Rows(0)("MulTests") = 1 Then
                    MsgBox("Υπάρχουν " & NoOfOccupiedStudents & " μαθητές που έχουν άλλο διαγώνισμα." & vbNewLine & "Δεν μπορείτε να δηλώσετε άλλο διαγώνισμα.", MsgBoxStyle.Critical, "Μαθητές με διαγώνισμα")
                    MsgBox("Η δήλωση του διαγωνίσματος έχει ακυρωθεί", MsgBoxStyle.Information, "Ακύρωση Δήλωσης")
                    SetColoursToStudentsWhoHaveTest()
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            TestAnswer = MsgBox("Υπάρχουν " & NoOfOccupiedStudents & " μαθητές που έχουν άλλο διαγώνισμα." & vbNewLine & "Θέλετε σίγουρα να συνεχίσετε με την αποθήκευση;", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Μαθητές με διαγώνισμα")
            If TestAnswer = Windows.Forms.DialogResult.No Then
                MsgBox("Η δήλωση του διαγωνίσματος έχει ακυρωθεί", MsgBoxStyle.Information, "Ακύρωση Δήλωσης")
                SetColoursToStudentsWhoHaveTest()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Found becomes tstWarned in the INSERT and fills the dialog's warning text.
            Found = True
        End If

        ' Converting the server time to a short date string and back to Date drops the time part;
        ' the result is the declaration date stored as tstDecDate.
        Dim MyDate As Date = GetDateTimeFromSQLServer.ToShortDateString
        Dim DecTestDate As String = MyDate.ToString("yyyy/MM/dd")
        ' Properties of the default instance of the confirmation dialog are set before ShowDialog;
        ' empty warning strings mean no warning applies.
        With frmDeclareTestConfirmationDialog
            .TmSynd = tblDeclareTestBeforeWarnings_tstTmSynd
            .tstSubject = tstSubject
            .tstTestDatedt = TestDate.ToString("dddd, dd MMMM yyyy")
            .actWarned = IIf(ActivitiesExist = True, "Μαθητές σας συμμετέχουν σε εκδήλωση.", "")
            .Warned = IIf(Found = True, "Υπάρχει άλλο διαγώνισμα που επηρεάζει μαθητές σας.", "")
            .Period = tblDeclareTestBeforeWarnings_tstPeriod
        End With
        ' Only a Yes result from the dialog saves; any other result cancels with the same cleanup
        ' as the earlier refusals.
        If frmDeclareTestConfirmationDialog.ShowDialog = Windows.Forms.DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            ' Text values have single quotes doubled so the Access string literals stay intact;
            ' period, test type and the two flags are concatenated as numbers, and the hash is
            ' written as text.
            SQL = "INSERT INTO tblDeclareTest ( tstTmSynd, tstSubject, tstTestDate, tstDecDate, tstPeriod, tstTeacher, tstWarned, tstWarnedTestsHash, tstActWarned, TestType, TestIncludeInReports) " & _
                                                                "SELECT '" & Replace(tblDeclareTestBeforeWarnings_tstTmSynd, "'", "''") & "', " & _
                                                                "'" & Replace(tstSubject, "'", "''") & "', " & _
                                                                "'" & tblDeclareTestBeforeWarnings_tstTestDate & "', " & _
                                                                "'" & DecTestDate & "', " & tblDeclareTestBeforeWarnings_tstPeriod & ", " & _
                                                                "'" & Replace(TeacherName, "'", "''") & "', " & If(Found, 1, 0) & ", '" & WarnedTestsHash & "', " & _
                                                                If(ActivitiesExist, 1, 0) & ", " & _
                                                                tblDeclareTestBeforeWarnings_tstTestType & ", " & If(tblDeclareTestBeforeWarnings_TestIncludeInReports, 1, 0) & ";"
            ' The second argument is the variable whose value the checks below and the DELETE use
            ' as the new row's ID.
            RunSqlAccessR(SQL, tblDeclareTestBeforeWarningsIDNumber)
        Else
            MsgBox("Η δήλωση του διαγωνίσματος έχει ακυρωθεί", MsgBoxStyle.Information, "Ακύρωση Δήλωσης")
            SetColoursToStudentsWhoHaveTest()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The queries below read tblDeclareTest_ again after this call, so the new row and any
        ' rows saved meanwhile by others are taken into account.
        CopytblDeclareTestTable_()
        'Recalculate the affected tests after the new declaration has been saved
        tblDeclareTestBeforeWarnings_DeclaredTmSynds = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTestDate") = tblDeclareTestBeforeWarnings_tstTestDate And tblDeclareTest("tstPeriod") = tblDeclareTestBeforeWarnings_tstPeriod Select tblDeclareTest("tstTmSynd")).ToList
        tblDeclareTestBeforeWarnings_CoveredStudents = (From Students In Students_ Where Students("Class") = tblDeclareTestBeforeWarnings_tstTmSynd Select Students("StudentID")).ToList
        ' The covered classes are now the classes of students whose AM is longer than AM_Length.
        tblDeclareTestBeforeWarnings_CoveredClasses = (From Student In Students_ Where Student("AM").ToString.Length > AM_Length Select Student("Class") Distinct).ToList
        If Not tblDeclareTestBeforeWarnings_CoveredClasses.Contains(tblDeclareTestBeforeWarnings_tstTmSynd) Then
            tblDeclareTestBeforeWarnings_CoveredStudents = (From Students In Students_ Where Students("Class") = tblDeclareTestBeforeWarnings_tstTmSynd Select Students("StudentID")).ToList
        End If
        tblDeclareTestBeforeWarnings_AvailableLessons = (From Students In Students_ Group Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Into Group From StudentChoice In Group.DefaultIfEmpty Where Group.ToList.Count > 0 Or Students("Class") <> AvailableLesson Or blnStudentChoicesInAreaChart = False Order By Students("LastName"), Students("FirstName") Select Microsoft.VisualBasic.Right(Students("AM"), AM_Length) Distinct).ToList
        tblDeclareTestBeforeWarnings_OccupiedStudents = (From StudentChoices In StudentChoices_ Where StudentChoices("Choice") = tstSubject Select StudentChoices("StudentID")).ToList
        tblDeclareTestBeforeWarnings_OccupiedStudentsDT = (From Students In Students_ Where tblDeclareTestBeforeWarnings_OccupiedStudents.Contains(Students("StudentID")) AndAlso Students("Class") <> AvailableLesson Select Students("AM")).ToList
        NoOfOccupiedStudents = tblDeclareTestBeforeWarnings_OccupiedStudentsDT.Count
        tblDeclareTestBeforeWarnings_OccupiedGroups = (From StudentChoices In StudentChoices_ Join Students In Students_ On StudentChoices("StudentID") Equals Students("StudentID") Where StudentChoices("Choice") = tstSubject Select StudentChoices("Choice")).ToList
        tblDeclareTestBeforeWarnings_OccupiedGroupsDT = (From Students In Students_ Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID") Group By AM = Students("AM"), [Class] = Students("Class") Into Group From Member In Group Where tblDeclareTestBeforeWarnings_OccupiedGroups.Contains(Member.StudentChoices("Choice")) Select Member.Students("Class")).ToList

        ' Same slot-and-class filter and same field order as before saving, so any change in the
        ' clashing tests changes the hash.
        WarnedTests = From tblDeclareTest In tblDeclareTest_ Where tblDeclareTestBeforeWarnings_OccupiedGroupsDT.Contains(tblDeclareTest("tstTmSynd")) AndAlso tblDeclareTest("tstTestDate") = tblDeclareTestBeforeWarnings_tstTestDate AndAlso tblDeclareTest("tstPeriod") = tblDeclareTestBeforeWarnings_tstPeriod Select ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"), Μάθημα = tblDeclareTest("tstSubject"), ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"), Περίοδος = tblDeclareTest("tstPeriod"), Καθηγητής = tblDeclareTest("tstTeacher")
        WarnedTestsBuilder = New StringBuilder
        For Each WarnedTest In WarnedTests
            WarnedTestsBuilder.Append(WarnedTest.ΗμΔιαγωνίσματος)
            WarnedTestsBuilder.Append(WarnedTest.Καθηγητής)
            WarnedTestsBuilder.Append(WarnedTest.Μάθημα)
            WarnedTestsBuilder.Append(WarnedTest.Περίοδος)
            WarnedTestsBuilder.Append(WarnedTest.ΤμήμαΣυνδιδασκαλία)
        Next
        WarnedTestsString = WarnedTestsBuilder.ToString
        WarnedTestsHash = WarnedTestsString.GetHashCode

        ' Reads back the hash stored with the new row, looked up by the ID the INSERT produced.
        Dim WarnedTestHash = From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("DeclareTestID") = tblDeclareTestBeforeWarningsIDNumber Select tblDeclareTest("tstWarnedTestsHash")
        Dim IsDeclared As Boolean
        Dim WarningString As String = Nothing

        For Each WarnedTestHashValue In WarnedTestHash
            ' A difference means the set of clashing tests changed between the first calculation
            ' and now, which the message attributes to another teacher's declaration.
            If WarnedTestsHash <> WarnedTestHashValue Then
                IsDeclared = True
                WarningString = "Υπήρξε δήλωση απο άλλο καθηγητή που επηρεάζει και τη δική σας δήλωση."
            End If
        Next

        ' Counts other declarations for the same class on the same date in any period, leaving out
        ' the new row itself.
        Dim tblDeclareTestBeforeWarnings_Count As Integer = (From tblDeclareTest In tblDeclareTest_ Where tblDeclareTest("tstTmSynd") = tblDeclareTestBeforeWarnings_tstTmSynd AndAlso tblDeclareTest("tstTestDate") = tblDeclareTestBeforeWarnings_tstTestDate AndAlso tblDeclareTest("DeclareTestID") <> tblDeclareTestBeforeWarningsIDNumber Select tblDeclareTest("DeclareTestID")).Count

        ' Checked after the hash test, so when both conditions hold this message replaces the
        ' previous one.
        If tblDeclareTestBeforeWarnings_Count > 0 Then
            IsDeclared = True
            WarningString = "Έχετε δηλώσει ήδη διαγώνισμα για το τμήμα/συνδιδασκαλία τη συγκεκριμένη μέρα."
        End If

        ' The new row is deleted by ID and the in-memory table is refreshed, so the grids are
        ' recoloured from data without the withdrawn declaration.
        If IsDeclared = True Then
            SQL = "DELETE FROM tblDeclareTest WHERE DeclareTestID=" & tblDeclareTestBeforeWarningsIDNumber & ";"
            RunSqlAccessR(SQL)
            CopytblDeclareTestTable_()
            MsgBox("Η δήλωση σας δεν αποθηκεύτηκε." & vbNewLine & WarningString & vbNewLine & "Παρακαλώ επανεξετάστε τη δήλωση σας και δοκιμάστε ξανά.", MsgBoxStyle.Critical, "Αποτυχία Αποθήκευσης")
            SetColoursToStudentsWhoHaveTest()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' On success both the student colours and the possible-date colours are refreshed to
        ' include the new declaration.
        SetColoursToStudentsWhoHaveTest()
        SetColoursToPossibleDates()
        MsgBox("Η δήλωση του διαγωνίσματος αποθηκεύτηκε με επιτυχία", MsgBoxStyle.Information, "Επιτυχία Αποθήκευσης")
        Me.Cursor = Cursors.Default
    End Sub
End Class
