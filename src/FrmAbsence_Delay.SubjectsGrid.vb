' Builds the per-subject delay summary for the student selected in dgvStudents, limited to the
' dtpFrom–dtpTo date range. It totals the student's delays per subject, converts them into
' absences owed, and subtracts the absences already recorded in Absence_Delay. The result is bound
' to dgvSubjects. The dependent date and added-absence grids are then reloaded while the subject
' selection handler is detached, and the earlier subject row is reselected when one was saved.
Imports System.Data.OleDb
Imports System.Net.Mail
Imports Microsoft.Win32
Imports System.Security.AccessControl


Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    Private Sub LoaddgvSubjects()
        Me.Cursor = Cursors.WaitCursor

        If Not IsNothing(dgvStudents.CurrentRow) Then

            ' SelectedSubjectRow works as a sentinel. The current index is saved only while it is
            ' not -1, so a value of -1 is never replaced here.
            If SelectedSubjectRow <> -1 And Not IsNothing(dgvSubjects.CurrentRow) Then SelectedSubjectRow = dgvSubjects.CurrentRow.Index

            Dim CurrentStudentID As Integer = CInt(dgvStudents.CurrentRow.Cells("ID").Value)

            ' Minutes mode adds up the Delay minutes of each subject's rows with Delay > 0.
            ' Integer division splits the total into whole absences and leftover minutes. For
            ' example, 47 minutes with MinutesPerAbsence 15 gives abse 3 and smleft 2. Flattening
            ' the groups with From g In Group repeats the same values once per row, and Distinct
            ' collapses the repeats.
            Dim listOfAbsences = (
                From Absence In Absence_.AsEnumerable
                Join Students In Students_.AsEnumerable
                    On Absence("StudentID") Equals Students("StudentID")
                Where Absence("Delay") > 0 And Absence("AbDate") >= dtpFrom.Value.Date And Absence("AbDate") <= dtpTo.Value.Date And Students("StudentID") = CurrentStudentID
                Group By Subject = Absence("Subject")
                Into Group
                From g In Group
                Order By g.Absence("Subject")
                Select Subject = g.Absence("Subject"),
                            sm = Group.Sum(Function(v) CInt(v.Absence("Delay"))),
                            abse = Group.Sum(Function(v) CInt(v.Absence("Delay"))) \ MinutesPerAbsence,
                            smleft = Group.Sum(Function(v) CInt(v.Absence("Delay"))) - (Group.Sum(Function(v) CInt(v.Absence("Delay"))) \ MinutesPerAbsence) * MinutesPerAbsence
                Distinct).ToList()

            ' Count mode counts each row whose Delay is nonzero instead of adding minutes. For
            ' example, 7 delays with DelayPerAbsence 3 give 2 absences and 1 delay left over.
            If Not AbsencePerMinutes Then

                listOfAbsences = (
                    From Absence In Absence_.AsEnumerable
                    Join Students In Students_.AsEnumerable
                    On Absence("StudentID") Equals Students("StudentID")
                    Where Absence("AbDate") >= dtpFrom.Value.Date And Absence("AbDate") <= dtpTo.Value.Date And Students("StudentID") = CurrentStudentID
                    Group By Subject = Absence("Subject")
                    Into Group
                    From g In Group
                    Order By g.Absence("Subject")
                    Select Subject = g.Absence("Subject"),
                                sm = Group.Count(Function(v) CBool(v.Absence("Delay"))),
                                abse = Group.Count(Function(v) CBool(v.Absence("Delay"))) \ DelayPerAbsence,
                                smleft = Group.Count(Function(v) CBool(v.Absence("Delay"))) - (Group.Count(Function(v) CBool(v.Absence("Delay"))) \ DelayPerAbsence) * DelayPerAbsence
                    Distinct).ToList()

                ' MinutesPerAbsence is set to DelayPerAbsence so that smg in the recorded-absences
                ' query below scales by delays rather than minutes. The field keeps this value
                ' after the method returns.
                MinutesPerAbsence = DelayPerAbsence
                Label2.Text = "Συνολικός αριθμός καθυστερήσεων."
                Label4.Text = "Συνολικά αριθμός απουσιών που αντιστοιχούν στον αριθμό καθυστερήσεων."
                Label6.Text = "Καθυστερήσεις που δεν δικαιολογούν καταχώριση απουσίας."

            End If

            ' The Absence_Delay table is read fresh from the database on every call, so absences
            ' added since the last load are counted.
            Absence_Delay_ = RunSqlAccessR("SELECT * FROM Absence_Delay", -10, 0)

            ' Only rows with Delay = False are counted. These are absences already recorded for
            ' the student, grouped per subject within the same date range.
            Dim listOfRecordedAbsences = (
                From Absence In Absence_Delay_.AsEnumerable
                Join Students In Students_.AsEnumerable
                    On Absence("StudentID") Equals Students("StudentID")
                Where Absence("Delay") = False And Absence("AbDate") >= dtpFrom.Value.Date And Absence("AbDate") <= dtpTo.Value.Date And Students("StudentID") = CurrentStudentID
                Group By Subject = Absence("Subject")
                Into Group
                From g In Group
                Order By g.Absence("Subject")
                Select Subject = g.Absence("Subject"),
                        Count = Group.Count(),
                        smg = Group.Count() * MinutesPerAbsence
                Distinct).ToList()

            ' This is a left join. Every subject that has delays is kept, and subjects with no
            ' recorded absences get Count 0. Subjects that have recorded absences but no delays
            ' are dropped. apk is the owed minus the recorded absences, so abse 3 with 1 recorded
            ' gives 2.
            Dim queryAttendance = (
                From q1 In listOfAbsences.AsEnumerable
                Group Join q2 In listOfRecordedAbsences.AsEnumerable
                    On q1.Subject Equals q2.Subject Into Group
                From g In Group.DefaultIfEmpty()
                Select q1.Subject,
                    q1.sm,
                    q1.abse,
                    q1.smleft,
                    Count = If(g Is Nothing, 0, g.Count),
                    apk = If(g Is Nothing, q1.abse, q1.abse - g.Count)).ToList()


            ' Create the DataTable.
            Dim table As New DataTable()
            table.Columns.Add("Μάθημα", Type.GetType("System.String"))
            table.Columns.Add("Σ.Κ.", Type.GetType("System.Int32"))
            table.Columns.Add("Σ.Α.", Type.GetType("System.Int32"))
            table.Columns.Add("Α.Κ.", Type.GetType("System.Int32"))
            table.Columns.Add("Α.Π.", Type.GetType("System.Int32"))
            table.Columns.Add("Λ.Α.", Type.GetType("System.Int32"))

            ' Add one row per subject.
            For Each element In queryAttendance
                Dim row As DataRow
                row = table.NewRow
                row("Μάθημα") = element.Subject
                row("Σ.Κ.") = element.sm
                row("Σ.Α.") = element.abse
                row("Α.Κ.") = element.Count
                row("Α.Π.") = element.apk
                row("Λ.Α.") = element.smleft
                table.Rows.Add(row)
            Next

            ' Both handlers are detached so that rebinding the grid and loading the dependent
            ' grids do not trigger DgvSubjects_SelectionChanged partway through.
            RemoveHandler dgvSubjects.SelectionChanged, AddressOf DgvSubjects_SelectionChanged
            RemoveHandler dgvSubjects.DataSourceChanged, AddressOf DgvSubjects_SelectionChanged

            dgvSubjects.DataSource = table

            LoaddgvDatesPeriods()
            LoaddgvAddedAbsence()

            AddHandler dgvSubjects.DataSourceChanged, AddressOf DgvSubjects_SelectionChanged
            AddHandler dgvSubjects.SelectionChanged, AddressOf DgvSubjects_SelectionChanged

            ' SelectedSubjectRow must be a valid row index in the new table. The handlers are
            ' attached again by this point, and the dependent grids are reloaded explicitly for
            ' the restored subject.
            If SelectedSubjectRow <> -1 Then
                dgvSubjects.CurrentCell = dgvSubjects.Rows(SelectedSubjectRow).Cells("Μάθημα")

                LoaddgvDatesPeriods()
                LoaddgvAddedAbsence()
            End If

            AddColoursToStudents()

        Else
            ' With no student selected, the grid is cleared without firing the selection handler.
            RemoveHandler dgvSubjects.SelectionChanged, AddressOf DgvSubjects_SelectionChanged
            dgvSubjects.DataSource = Nothing
            AddHandler dgvSubjects.SelectionChanged, AddressOf DgvSubjects_SelectionChanged

        End If

        Me.Cursor = Cursors.Default

    End Sub

End Class
