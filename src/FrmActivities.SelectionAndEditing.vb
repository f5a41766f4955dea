' Builds a Greek text summary of the activity selected in the grid and shows it in
' txtSelectedActivity. The summary draws on the grid cells, the in-memory Activities_, Students_
' and StudentChoices_ rows, and a database query for students flagged with a test. Selecting a row
' also enables or disables cmdAbsence. Editing first refuses activities approved in
' Activities_ddk_Approve, then applies the lock rules from CurrentTeacherHasRightToEditActivity.
' It then opens FrmAddActivity modally and reloads the grid with LoadActivities, which toggling
' past activities also does.
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid can raise this with no current row, so the Else branch clears the text instead of
    ''' reading cells. The wait cursor stays on until the summary is assigned.
    ''' </summary>
    Private Sub DgvActivities_SelectionChanged(sender As Object, e As EventArgs) Handles dgvActivities.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        Dim txSelected As String

        If Not IsNothing(dgvActivities.CurrentRow) Then

            ' Cell values are joined through late binding, so each label is followed by whatever
            ' the cell holds and a line break.
            txSelected = "Όνομα Δραστηριότητας: " & dgvActivities.CurrentRow.Cells("Όνομα").Value & vbNewLine
            ' An empty description is replaced by a fixed placeholder sentence rather than left
            ' blank.
            txSelected += "Περιγραφή: " & If(dgvActivities.CurrentRow.Cells("Περιγραφή").Value <> "",
                                                 dgvActivities.CurrentRow.Cells("Περιγραφή").Value, "Δεν υπάρχει περιγραφή") & vbNewLine
            txSelected += "Περίοδος(οι): " & dgvActivities.CurrentRow.Cells("Περίοδος(οι)").Value & vbNewLine
            ' ActDate-style values hold dates separated by ';'. Two or more pieces produce a
            ' generic "repeats on several dates" sentence. A single piece is parsed with CDate and
            ' written as weekday, day, month name and year in the current culture.
            txSelected += "Ημερομηνία: " & If(Split(dgvActivities.CurrentRow.Cells("Ημερομηνία(ες)").Value, ";").Length > 1,
                                                 "Η δραστηριότητα επαναλαμβάνεται σε περισσότερες απο μια ημερομηνίες",
                                                 CDate(dgvActivities.CurrentRow.Cells("Ημερομηνία(ες)").Value).ToString("dddd, dd MMMM yyyy")) & vbNewLine
            txSelected += "Επανάληψη: " & If(dgvActivities.CurrentRow.Cells("Επανάληψη").Value <> "",
                                                 dgvActivities.CurrentRow.Cells("Επανάληψη").Value, "Δεν υπάρχει επανάληψη") & vbNewLine
            txSelected += "Καταχωρήθηκε από: " & dgvActivities.CurrentRow.Cells("Καταχωρήθηκε από").Value & vbNewLine
            txSelected += "Υπεύθυνος: " & If(dgvActivities.CurrentRow.Cells("Υπεύθυνος").Value <> "",
                                                 dgvActivities.CurrentRow.Cells("Υπεύθυνος").Value, "Δεν έχει καταχωρηθεί υπεύθυνος") & vbNewLine

            'Δραστηριότητα ανά τμήματα

            Dim qActivity = From Activity In Activities_
                            Where Activity("ActivityID") = dgvActivities.CurrentRow.Cells("ActivityID").Value
                            Select Activity

            ' qActivity(0) takes the first Activities_ row whose ActivityID matches the selected
            ' row's ActivityID. The rest of the method relies on such a row existing.
            Dim sActName As String = qActivity(0)("ActName")
            Dim sActDesc As String = qActivity(0)("ActDesc")
            ' ActPeriod is a ';'-separated list of periods.
            Dim asActPeriod() As String = Split(qActivity(0)("ActPeriod"), ";")

            ' FromHour takes the first period and ToHour the last, so "2;3;4" gives 2 and 4, and a
            ' single "5" gives 5 for both.
            Dim FromHour = CInt(asActPeriod(0))
            Dim ToHour = CInt(asActPeriod(asActPeriod.Length - 1))

            Dim asActDate() As String = Split(qActivity(0)("ActDate"), ";")
            Dim bActRpt As Boolean = qActivity(0)("ActRpt")
            Dim sActRptText As String = qActivity(0)("ActRptText")
            Dim sActSupervisor As String = qActivity(0)("ActSupervisor")

            ' ActAM holds comma-separated student AMs and ActTmSynd holds comma-separated class
            ' names.
            Dim chosenStudents = Split(qActivity(0)("ActAM"), ",")
            Dim chosenClasses = Split(qActivity(0)("ActTmSynd"), ",")

            If chosenClasses.Count > 0 Then
                If chosenClasses(0) <> "" Then

                    ' Collects the distinct classes of students who appear in StudentChoices_,
                    ' which serves as the full list of classes to compare against.
                    Dim aChosenClasses = From Students In Students_
                                         Join StudentChoices In StudentChoices_ On
                                         Students("StudentID") Equals StudentChoices("StudentID")
                                         Select Students("Class")
                                         Distinct

                    ' Only the counts are compared: for example, 3 chosen classes against 3
                    ' distinct classes is reported as the whole school taking part.
                    If chosenClasses.Count = aChosenClasses.Count Then
                        txSelected += "Στη δραστηριότητα συμμετέχει ολόκληρο το σχολείο." & vbNewLine
                    Else
                        txSelected += "Στη δραστηριότητα συμμετέχουν τα τμήματα: "
                        For Each sClass In chosenClasses
                            txSelected += sClass & ", "
                        Next
                        ' Removes the trailing ", " left by the loop, e.g. "A1, A2, " becomes "A1,
                        ' A2".
                        txSelected = Strings.Left(txSelected, txSelected.Length - 2)
                        txSelected += vbNewLine
                    End If

                End If

            End If

            ' Absence entry is blocked once the class teacher has set absences. It is also blocked
            ' when the activity is locked, the current teacher is not its supervisor, and
            ' UserPrivilages() is non-zero, the value CurrentTeacherHasRightToEditActivity treats
            ' as non-administrator.
            If qActivity(0)("AbsenceSetByClassTeacher") Or
                (qActivity(0)("ActivityLocked") And (qActivity(0)("ActSupervisor") <> TeacherName) And
                UserPrivilages() <> 0) Then
                cmdAbsence.Enabled = False
            Else
                cmdAbsence.Enabled = True
            End If

            'Δραστηριότητα Μαθητές
            Dim qStudentsClass = From Students In Students_
                            Where chosenClasses.Contains(Students("Class"))
                            Order By Students("Class")
                            Select Students("AM")
            ' Selects the students whose AM appears in ActAM, ordered by class, surname, first
            ' name and AM, so the numbered list is grouped by class.
            Dim qStudents = From Students In Students_
                            Where chosenStudents.Contains(Students("AM"))
                            Order By Students("Class"),
                                         Students("LastName"),
                                         Students("FirstName"),
                                         Students("AM")
                            Select AM = Students("AM"),
                                       FirstName = Students("FirstName"),
                                       LastName = Students("LastName"),
                                       [Class] = Students("Class")


            ' The header is written only when there is at least one student, so an activity
            ' without listed students adds nothing here.
            If qStudents.Count > 0 Then txSelected += "Στη δραστηριότητα συμμετέχουν οι μαθητές:" & vbNewLine

            ' Each student becomes one numbered line: counter, class, AM, surname, first name.
            If qStudents.Count > 0 Then
                Dim i As Integer = 0
                For Each rStudent In qStudents
                    i += 1
                    txSelected += i.ToString & " "
                    txSelected += rStudent.Class & " "
                    txSelected += rStudent.AM.ToString & " "
                    txSelected += rStudent.LastName & " "
                    txSelected += rStudent.FirstName & " "
                    txSelected += vbNewLine
                Next
            End If

            'Έλεγξε ποιος μαθητής από την λίστα έχει διαγώνισμα να παρουσιαστεί σε ξεχωριστή γωνιά
            Dim strSelected = "SELECT Class, AM, LastName, FirstName FROM Students where AM IN " &
                "(SELECT ActAM FROM Activities_ActAM where ActivityID=" & dgvActivities.CurrentRow.Cells("ActivityID").Value &
                " AND tstWarned=1) ORDER BY Class, LastName, FirstName, AM"
            ' The query returns this activity's students from Activities_ActAM whose tstWarned
            ' flag is 1, sorted like the list above.
            Dim datSelected As DataTable = RunSqlAccessR(strSelected, -10, 0)

            ' The test warning header appears only when at least one flagged student exists.
            If datSelected.Rows.Count > 0 Then
                txSelected += vbNewLine
                txSelected += "Οι παρακάτω μαθητές έχουν διαγώνισμα κατά τη διάρκεια της δραστηριότητας. "
                txSelected += vbNewLine
            End If

            ' Numbering restarts at 1 for the flagged-student list, independent of the counter
            ' used above.
            Dim i2 As Integer = 0
            For Each rStudent As DataRow In datSelected.Rows
                i2 += 1
                txSelected += i2.ToString & " "
                txSelected += rStudent("Class") & " "
                txSelected += rStudent("AM").ToString & " "
                txSelected += rStudent("LastName") & " "
                txSelected += rStudent("FirstName") & " "
                txSelected += vbNewLine
            Next

            ' The text box is assigned once, after the whole summary string is built.
            txtSelectedActivity.Text = txSelected
        Else
            txtSelectedActivity.Text = ""
        End If
        ' Restores the cursor on both branches.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The button only delegates, so the edit rules live in EditActivity alone.
    ''' </summary>
    Private Sub CmdEditActivity_Click(sender As Object, e As EventArgs) Handles cmdEditActivity.Click
        EditActivity()
    End Sub

    ''' <summary>
    ''' DDK approval is checked before the lock. An approved activity is refused for everyone,
    ''' administrators included, and the lock result only matters for unapproved activities.
    ''' </summary>
    Private Sub EditActivity()

        If Not IsNothing(dgvActivities.CurrentRow) Then
            Me.Cursor = Cursors.WaitCursor
            Dim ActivityID As Integer = dgvActivities.CurrentRow.Cells("ActivityID").Value
            ' Returns 0 to allow editing, 1 to refuse, or 2 to allow an administrator after a
            ' warning.
            Dim CanEditActivity As Integer = CurrentTeacherHasRightToEditActivity(ActivityID)
            If IsApprovedByDDK(ActivityID) Then
                MsgBox("Η δραστηριότητα έχει ήδη εγκριθεί από τον υπεύθυνο του ΔΔΚ και δεν μπορούν να γίνουν αλλαγές. Επεξεργασία/Διαγρφή μπορεί να γίνει μόνο αν αναιρεθεί η έγκριση.", vbOKOnly, "Δραστηριότητα Κλειδωμένη")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If CanEditActivity = 1 Then
                ' Fetches the author's name for the refusal message. The query excludes the
                ' current teacher, and the name stays empty when no row comes back.
                Dim strUnlockActivity As String = "SELECT ActTeacherName FROM Activities WHERE ActivityID=" & ActivityID &
                    " AND ActTeacherName <> '" & Replace(TeacherName, "'", "''") & "'"
                Dim datUnlockActivity As DataTable = RunSqlAccessR(strUnlockActivity, -10, 0)
                Dim stActTeacherName As String = ""
                If datUnlockActivity.Rows.Count > 0 Then stActTeacherName = datUnlockActivity.Rows(0)("ActTeacherName")

                MsgBox("Η δραστηριότητα είναι κλειδωμένη. Επεξεργασία/Διαγρφή μπορεί να γίνει μόνο από τον/την:" & vbNewLine & stActTeacherName, vbOKOnly, "Δραστηριότητα Κλειδωμένη")
                Me.Cursor = Cursors.Default
                Exit Sub
            ElseIf CanEditActivity = 2 Then
                MsgBox("Η δραστηριότητα είναι κλειδωμένη." & vbNewLine & "Ως διαχειριστής μπορείτε να επεξεργαστείτε την δραστηριότητα.", vbOKOnly, "Δραστηριότητα Κλειδωμένη")
            End If

            ' Passes the ID to the form's default instance before showing it modally. The form is
            ' disposed once the dialog closes.
            Dim frmAdd As FrmAddActivity = FrmAddActivity
            frmAdd.ActivityID = ActivityID
            frmAdd.ShowDialog()
            frmAdd.Dispose()

            ' Reloads the grid after the dialog so any changes made there are shown.
            LoadActivities()
            Me.Cursor = Cursors.Default
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα.", vbInformation, "Επιλέξτε δραστηριότητα")
        End If

    End Sub

    ''' <summary>
    ''' True when at least one Activities_ddk_Approve row for the ID has Approved=1, otherwise
    ''' False.
    ''' </summary>
    Private Function IsApprovedByDDK(ByVal ActivityID As Integer)
        Dim strApproved = "SELECT * FROM Activities_ddk_Approve WHERE ActivityID=" & ActivityID & " AND Approved=1"
        Dim datApproved As DataTable = RunSqlAccessR(strApproved, -10, 0)
        If datApproved.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A row comes back only when the activity exists and the current teacher is not its author.
    ''' Single quotes in the name are doubled for the SQL literal. No row, meaning the author or an
    ''' unknown ID, gives 0.
    ''' </summary>
    Private Function CurrentTeacherHasRightToEditActivity(ByVal ActivityID As Integer)

        Dim strActLocked = "SELECT ActivityLocked FROM Activities WHERE ActivityID=" & ActivityID &
        " AND ActTeacherName <> '" & Replace(TeacherName, "'", "''") & "'"
        Dim datActLocked As DataTable = RunSqlAccessR(strActLocked, -10, 0)

        ' For a non-author: locked with a non-zero privilege gives 1, locked with privilege 0
        ' gives 2, and an unlocked activity gives 0.
        If datActLocked.Rows.Count > 0 Then
            'Δεν είνα ο συντάκτης της δραστηριότητας
            If datActLocked.Rows(0)("ActivityLocked") = 1 And UserPrivilages() <> 0 Then
                'Ο εκπαιδευτικός δεν είναι διαχειριστής
                Return 1
            ElseIf datActLocked.Rows(0)("ActivityLocked") = 1 And UserPrivilages() = 0 Then
                'Ο εκπαιδευτικός είναι διαχειριστής
                Return 2
            Else
                Return 0
            End If

        Else
            'Είναι ο συντάκτης της δραστηριότητας
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The grid is rebuilt every time the past-activities checkbox changes.
    ''' </summary>
    Private Sub CbPastActivities_CheckedChanged(sender As Object, e As EventArgs) Handles cbPastActivities.CheckedChanged
        LoadActivities()
    End Sub

    ''' <summary>
    ''' Printing needs a selected row; without one, the user gets the same "no activity selected"
    ''' message as editing.
    ''' </summary>
    Private Sub CmdPrintStudentList_Click(sender As Object, e As EventArgs) Handles cmdPrintStudentList.Click
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvActivities.CurrentRow) Then
            PrintStudentList()
        Else
            MsgBox("Δεν έχετε επιλέξει δραστηριότητα.", vbInformation, "Επιλέξτε δραστηριότητα")
        End If
        Me.Cursor = Cursors.Default
    End Sub

End Class
