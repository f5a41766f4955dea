' Builds the report shown in dgvTotals for one date and a range of periods, using the in-memory
' tables held by mdCopyTablesToPublicVar. showTotals first filters Absence_ into a typed table,
' then the checked radio button picks one of four shapes for the output, joining absences to
' Students_ by StudentID. The result is bound to the grid while the SelectionChanged handler is
' detached. Rows for students listed in Activities_ for a matching period are then colored, which
' needs FrmLogin.DecideOrario to run before FrmLogin.orario is read.
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds dgvTotals from the current date picker, period combos and report-type radio
    ''' buttons; the loading label and wait cursor stay on until binding and coloring are done.
    ''' </summary>
    Private Sub showTotals()
        lblLoadingdgvTotals.Visible = True
        Me.Cursor = Cursors.WaitCursor

        ' Stays an empty table when no report radio button is checked, so the grid is then cleared
        ' rather than keeping an old result.
        Dim totalsDT As New DataTable

        ' In a custom format the "/" becomes the current culture's date separator, so this text,
        ' and the equality match on AbDate below, follow the machine's date settings.
        Dim selectedDate As String = dtpTotals.Value.ToString("yyyy/MM/dd")
        ' Val yields 0 for blank or non-numeric text, which the next two lines turn into the
        ' default range 1 to 8; for example From "3" with To left blank gives periods 3 to 8.
        Dim periodFrom As Integer = Val(cmbFromPeriod.Text)
        Dim periodTo As Integer = Val(cmbToPeriod.Text)
        If periodFrom = 0 Then periodFrom = 1
        If periodTo = 0 Then periodTo = 8

        ' Keeps only absences on the selected date whose period lies inside the inclusive range;
        ' the anonymous projection is then copied into a typed table.
        Dim Absences = From Absence In mdCopyTablesToPublicVar.Absence_
                       Where Absence("AbDate") = selectedDate And Absence("Period") >= periodFrom AndAlso Absence("Period") <= periodTo
                       Select AbsenceID = Absence("AbsenceID"), StudentID = Absence("StudentID"), AbDate = Absence("AbDate"), TmSynd = Absence("TmSynd"), Subject = Absence("Subject"), Period = Absence("Period"), Teacher = Absence("Teacher"), Delay = Absence("Delay"), ExcusePermit = Absence("ExcusePermit"), Uniform = Absence("Uniform"), Disturb = Absence("Disturb"), GoneToActivity = Absence("GoneToActivity")

        ' Typed copy of the filtered absences, with Int32 periods so the later range checks and
        ' per-period grouping work on numbers; every branch below reads from this table.
        Dim dt = New DataTable
        dt.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
        dt.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dt.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        dt.Columns.Add("TmSynd", Type.GetType("System.String"))
        dt.Columns.Add("Subject", Type.GetType("System.String"))
        dt.Columns.Add("Period", Type.GetType("System.Int32"))
        dt.Columns.Add("Teacher", Type.GetType("System.String"))
        dt.Columns.Add("Delay", Type.GetType("System.Int32"))
        dt.Columns.Add("ExcusePermit", Type.GetType("System.Boolean"))
        dt.Columns.Add("Uniform", Type.GetType("System.Boolean"))
        dt.Columns.Add("Disturb", Type.GetType("System.Boolean"))
        dt.Columns.Add("GoneToActivity", Type.GetType("System.Boolean"))

        For Each fAbsence In Absences
            Dim rowDt As DataRow = dt.NewRow
            rowDt("AbsenceID") = fAbsence.AbsenceID
            rowDt("StudentID") = fAbsence.StudentID
            rowDt("AbDate") = fAbsence.AbDate
            rowDt("TmSynd") = fAbsence.TmSynd
            rowDt("Subject") = fAbsence.Subject
            rowDt("Period") = fAbsence.Period
            rowDt("Teacher") = fAbsence.Teacher
            rowDt("Delay") = fAbsence.Delay
            rowDt("ExcusePermit") = fAbsence.ExcusePermit
            rowDt("Uniform") = fAbsence.Uniform
            rowDt("Disturb") = fAbsence.Disturb
            rowDt("GoneToActivity") = fAbsence.GoneToActivity
            dt.Rows.Add(rowDt)
        Next

        ' Lists one row per absence with the student's details, ordered by class, last name, then
        ' period.
        If rbAbsent.Checked Then
            'Απο non absent παιδια αφαιρώ και αυτα που βρίσκονται στην dt μαζί με την περίοδο (απουσίες)
            Dim qnon_absentStudents = From Absence In dt.AsEnumerable
                                      Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      On Absence("StudentID") Equals Students("StudentID")
                                      Where (Absence.Field(Of Object)("Period")) >= periodFrom AndAlso (Absence.Field(Of Object)("Period")) <= periodTo
                                      Order By Students("Class"), Students("LastName"), Absence("Period")
                                      Select AM = Students("AM"),
                                             Επίθετο = Students("LastName"),
                                             Όνομα = Students("FirstName"),
                                             Τάξη = Students("Class"),
                                             Περίοδος = Absence("Period"),
                                             ΤμήμαΣυνδιδασκαλία = Absence("TmSynd"),
                                             Μάθημα = Absence("Subject"),
                                             Καθηγητής = Absence("Teacher"),
                                             ExcusePermit = Absence("ExcusePermit")

            ' Every column except the exit-permit flag is typed String, so numeric values such as
            ' the period are stored as text.
            totalsDT = New DataTable
            totalsDT.Columns.Add("AM", Type.GetType("System.String"))
            totalsDT.Columns.Add("Επίθετο", Type.GetType("System.String"))
            totalsDT.Columns.Add("Όνομα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Τάξη", Type.GetType("System.String"))
            totalsDT.Columns.Add("Περίοδος", Type.GetType("System.String"))
            totalsDT.Columns.Add("ΤμήμαΣυνδιδασκαλία", Type.GetType("System.String"))
            totalsDT.Columns.Add("Μάθημα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            totalsDT.Columns.Add("Αδ. Εξόδου", Type.GetType("System.Boolean"))
            For Each rowf In qnon_absentStudents
                Dim rowDt As DataRow = totalsDT.NewRow
                rowDt("AM") = rowf.AM
                rowDt("Επίθετο") = rowf.Επίθετο
                rowDt("Όνομα") = rowf.Όνομα
                rowDt("Τάξη") = rowf.Τάξη
                rowDt("Περίοδος") = rowf.Περίοδος
                rowDt("ΤμήμαΣυνδιδασκαλία") = rowf.ΤμήμαΣυνδιδασκαλία
                rowDt("Μάθημα") = rowf.Μάθημα
                rowDt("Καθηγητής") = rowf.Καθηγητής
                rowDt("Αδ. Εξόδου") = rowf.ExcusePermit
                totalsDT.Rows.Add(rowDt)
            Next
        End If

        ' Same listing as the absence branch plus the Delay value, but ordered only by class and
        ' last name, so one student's periods keep the order of dt.
        If rbDelay.Checked Then
            'Απο non absent παιδια αφαιρώ και αυτα που βρίσκονται στην dt μαζί με την περίοδο (καθυστερήσεις)
            Dim qnon_absentStudents = From Absence In dt.AsEnumerable
                                      Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      On Absence("StudentID") Equals Students("StudentID")
                                      Where (Absence.Field(Of Object)("Period")) >= periodFrom AndAlso (Absence.Field(Of Object)("Period")) <= periodTo
                                      Order By Students("Class"), Students("LastName")
                                      Select AM = Students("AM"),
                                             Επίθετο = Students("LastName"),
                                             Όνομα = Students("FirstName"),
                                             Τάξη = Students("Class"),
                                             Περίοδος = Absence("Period"),
                                             ΤμήμαΣυνδιδασκαλία = Absence("TmSynd"),
                                             Μάθημα = Absence("Subject"),
                                             Καθυστέρηση = Absence("Delay"),
                                             Καθηγητής = Absence("Teacher"),
                                             ExcusePermit = Absence("ExcusePermit")

            totalsDT = New DataTable
            totalsDT.Columns.Add("AM", Type.GetType("System.String"))
            totalsDT.Columns.Add("Επίθετο", Type.GetType("System.String"))
            totalsDT.Columns.Add("Όνομα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Τάξη", Type.GetType("System.String"))
            totalsDT.Columns.Add("Περίοδος", Type.GetType("System.String"))
            totalsDT.Columns.Add("ΤμήμαΣυνδιδασκαλία", Type.GetType("System.String"))
            totalsDT.Columns.Add("Μάθημα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Καθυστέρηση", Type.GetType("System.String"))
            totalsDT.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            totalsDT.Columns.Add("Αδ. Εξόδου", Type.GetType("System.Boolean"))
            For Each rowf In qnon_absentStudents
                Dim rowDt As DataRow = totalsDT.NewRow
                rowDt("AM") = rowf.AM
                rowDt("Επίθετο") = rowf.Επίθετο
                rowDt("Όνομα") = rowf.Όνομα
                rowDt("Τάξη") = rowf.Τάξη
                rowDt("Περίοδος") = rowf.Περίοδος
                rowDt("ΤμήμαΣυνδιδασκαλία") = rowf.ΤμήμαΣυνδιδασκαλία
                rowDt("Μάθημα") = rowf.Μάθημα
                rowDt("Καθυστέρηση") = rowf.Καθυστέρηση
                rowDt("Καθηγητής") = rowf.Καθηγητής
                rowDt("Αδ. Εξόδου") = rowf.ExcusePermit
                totalsDT.Rows.Add(rowDt)
            Next
        End If

        ' Groups a student's absences, flattens the group back to its rows and stamps each row
        ' with the group's size; Distinct then collapses the identical projections, so a student
        ' absent in periods 2, 3 and 5 shows once with a total of 3.
        If rbCountPerStudent.Checked Then
            'Απο non absent παιδια αφαιρώ και αυτα που βρίσκονται στην dt μαζί με την περίοδο
            Dim qnon_absentStudents = From Absence In dt.AsEnumerable
                                      Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      On Absence("StudentID") Equals Students("StudentID")
                                      Where (Absence.Field(Of Object)("Period")) >= periodFrom AndAlso (Absence.Field(Of Object)("Period")) <= periodTo
                                      Group By StudentID = Absence("StudentID") Into Group, Count()
                                      From g In Group
                                      Order By g.Students("Class"), g.Students("LastName")
                                      Select AM = g.Students("AM"),
                                             Επίθετο = g.Students("LastName"),
                                             Όνομα = g.Students("FirstName"),
                                             Τάξη = g.Students("Class"),
                                             ΣύνολοΑπουσιών = Group.Count()
                                      Distinct

            totalsDT = New DataTable
            totalsDT.Columns.Add("AM", Type.GetType("System.String"))
            totalsDT.Columns.Add("Επίθετο", Type.GetType("System.String"))
            totalsDT.Columns.Add("Όνομα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Τάξη", Type.GetType("System.String"))
            totalsDT.Columns.Add("Σύνολο Απουσιών", Type.GetType("System.String"))
            ' The count is written into a String column, so it sorts as text in the grid.
            For Each rowf In qnon_absentStudents
                Dim rowDt As DataRow = totalsDT.NewRow
                rowDt("AM") = rowf.AM
                rowDt("Επίθετο") = rowf.Επίθετο
                rowDt("Όνομα") = rowf.Όνομα
                rowDt("Τάξη") = rowf.Τάξη
                rowDt("Σύνολο Απουσιών") = rowf.ΣύνολοΑπουσιών
                totalsDT.Rows.Add(rowDt)
            Next
        End If

        ' Lists a student's absence rows only when their absence count differs from the number of
        ' periods counted from the student's subject choices below.
        If rbIntermediate.Checked Then
            ' GroupBox1 is disabled here and nothing in this method enables it again.
            GroupBox1.Enabled = False

            'Απο non absent παιδια αφαιρώ και αυτα που βρίσκονται στην dt μαζί με την περίοδο
            Dim qnon_absentStudents = From Absence In dt.AsEnumerable
                                      Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                      On Absence("StudentID") Equals Students("StudentID")
                                      Where (Absence.Field(Of Object)("Period")) >= periodFrom AndAlso (Absence.Field(Of Object)("Period")) <= periodTo
                                      Group By StudentID = Absence("StudentID") Into Group, Count()
                                      From g In Group
                                      Order By g.Students("Class"), g.Students("LastName"), g.Absence("Period")
                                      Select StudentID = g.Students("StudentID"),
                                             AM = g.Students("AM"),
                                             Επίθετο = g.Students("LastName"),
                                             Όνομα = g.Students("FirstName"),
                                             Τάξη = g.Students("Class"),
                                             Περίοδος = g.Absence("Period"),
                                             ΤμήμαΣυνδιδασκαλία = g.Absence("TmSynd"),
                                             Μάθημα = g.Absence("Subject"),
                                             Καθηγητής = g.Absence("Teacher"),
                                             ΣύνολοΑπουσιών = Group.Count()
                                      Distinct

            totalsDT = New DataTable
            totalsDT.Columns.Add("AM", Type.GetType("System.String"))
            totalsDT.Columns.Add("Επίθετο", Type.GetType("System.String"))
            totalsDT.Columns.Add("Όνομα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Τάξη", Type.GetType("System.String"))
            totalsDT.Columns.Add("Περίοδος", Type.GetType("System.String"))
            ' This header is spelled with a slash, unlike the field name used in the other
            ' branches, so code reading grid columns by name must use this spelling for this mode.
            totalsDT.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            totalsDT.Columns.Add("Μάθημα", Type.GetType("System.String"))
            totalsDT.Columns.Add("Καθηγητής", Type.GetType("System.String"))

            For Each rowf In qnon_absentStudents

                ' Collects the student's subject choices, matched by AM rather than StudentID, so
                ' every student sharing that AM contributes choices.
                Dim studentChoice = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_.AsEnumerable
                                     Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                     On StudentChoices("StudentID") Equals Students("StudentID")
                                     Where (Students.Item("AM") = rowf.AM)
                                     Select StudentChoices("Choice")).ToList

                Dim allPeriods = (From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_.AsEnumerable
                                  Join Students In mdCopyTablesToPublicVar.Students_.AsEnumerable
                                  On StudentChoices("StudentID") Equals Students("StudentID")
                                  Where Students("AM") = rowf.AM
                                  Group By AM = Students("AM") Into Group
                                  From g In Group
                                  Take 1
                                  Select g.Students("Class")).ToList

                ' The choices and the subjects in dt are both uppercased, so the match below
                ' ignores case.
                For i As Integer = 0 To studentChoice.Count - 1
                    studentChoice.Item(i) = UCase(studentChoice.Item(i))
                Next

                ' Scans every absence in dt, not only this student's, whose subject is one of the
                ' choices, groups them by period, and keeps one (Period, count) pair per period;
                ' its Count() is therefore the number of distinct periods with such absences.
                Dim allAbsences = From Absence In dt
                                  Where (Absence("Period")) >= periodFrom AndAlso (Absence("Period")) <= periodTo _
                                  AndAlso studentChoice.Contains(UCase(Absence("Subject").ToString()))
                                  Group Absence By Period = Absence("Period") Into Group, Count()
                                  From g In Group
                                  Select Period = g("Period"),
                                         CountOfAbsence = Group.Count()
                                  Distinct

                ' Worked case: a student with 3 absences where choice subjects are missed in
                ' periods 2 and 3 gives 3 versus 2, so the row is added; with periods 2, 3 and 5
                ' the counts match and the student's rows are skipped.
                If Not rowf.ΣύνολοΑπουσιών = allAbsences.Count() Then
                    Dim rowDt As DataRow = totalsDT.NewRow
                    rowDt("AM") = rowf.AM
                    rowDt("Επίθετο") = rowf.Επίθετο
                    rowDt("Όνομα") = rowf.Όνομα
                    rowDt("Τάξη") = rowf.Τάξη
                    rowDt("Περίοδος") = rowf.Περίοδος
                    rowDt("Τμήμα/Συνδιδασκαλία") = rowf.ΤμήμαΣυνδιδασκαλία
                    rowDt("Μάθημα") = rowf.Μάθημα
                    rowDt("Καθηγητής") = rowf.Καθηγητής
                    totalsDT.Rows.Add(rowDt)
                End If
            Next

        End If

        ' The handler is detached while the data source changes so that binding, which moves the
        ' selection, does not run dgvTotals_SelectionChanged against a half-built grid.
        RemoveHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
        dgvTotals.DataSource = totalsDT
        AddHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
        lblLoadingdgvTotals.Visible = False
        ' Called after binding and before the selection is cleared, with the handler attached, so
        ' it sees the newly bound rows.
        SetDgvTotalMessages()
        ' Clearing the selection is also done detached, so no row is highlighted at start and the
        ' handler is not run by the clear.
        RemoveHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged
        dgvTotals.ClearSelection()
        AddHandler dgvTotals.SelectionChanged, AddressOf dgvTotals_SelectionChanged

        ' Count mode is excluded because its table has no period column, which the lookup below
        ' reads by name; an empty grid has no current row, so coloring is skipped then.
        If Not IsNothing(dgvTotals.CurrentRow) And Not rbCountPerStudent.Checked Then
            Dim reportDate As String = dtpTotals.Value.ToString("yyyy/MM/dd")
            My.Forms.FrmLogin.DecideOrario(dtpTotals.Value)
            ' Int truncates, so an orario of length 16 gives 8 periods and one of length 15 gives
            ' 7.
            Dim periodsCount As Integer = Int(My.Forms.FrmLogin.orario.Length / 2)
            For period As Integer = 1 To periodsCount
                ' ActAM holds several AM values in one field; Split on "," does not trim, so a
                ' value written with spaces after the commas will not equal the grid's AM text.
                Dim activityAMs = From Activity In mdCopyTablesToPublicVar.Activities_
                                  Where Activity("ActDate") = reportDate AndAlso Activity("ActPeriod") = period
                                  Select Split(Activity("ActAM"), ",")

                For Each amList As String() In activityAMs
                    For Each studentAM As String In amList
                        For Each row As DataGridViewRow In dgvTotals.Rows
                            ' The period cell holds text while period is an Integer, so this
                            ' late-bound comparison converts the text to a number; matching rows
                            ' have every cell filled with the activity color.
                            If row.Cells("AM").Value = studentAM And row.Cells("Περίοδος").Value = period Then
                                For Each cell As DataGridViewCell In row.Cells
                                    cell.Style.BackColor = Color.DarkGoldenrod
                                Next
                            End If
                        Next
                    Next
                Next
            Next
        End If

        ' Only the cursor is reset here, because the loading label was already hidden right after
        ' binding.
        Me.Cursor = Cursors.Default

    End Sub


End Class
