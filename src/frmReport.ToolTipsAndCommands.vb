' Builds hover tooltips, double-click details and command handlers for the report form's grids,
' reading the in-memory tables Absence_, Students_ and Activities_. The dgvWeek tooltip treats a
' cell as a day and period, filters matching absences, joins them with students and returns one
' formatted line per student. The dgvTotals tooltip lists the activities that the hovered row's AM
' takes part in on the dtpTotals date. Both tooltip builders locate the cell from the current
' mouse position, not from event arguments. Other handlers open child dialogs, export dgvTotals,
' clamp dtpTo to server time and tick matching leaves in a TreeView.
Partial Public Class frmReport
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Methods"

    ''' <summary>
    ''' Hit-test results are -1 over headers or empty space; then the placeholder text is returned.
    ''' Columns count days from dtpFrom and rows count periods, so column 2, row 3 means two days
    ''' after dtpFrom, period 4.
    ''' </summary>
    Private Function SetDgvWeekToolTip()
        Dim pt As Point = dgvWeek.PointToClient(MousePosition)
        Dim hti As DataGridView.HitTestInfo = dgvWeek.HitTest(pt.X, pt.Y)
        Dim tooltipMessage As String = "Δεν Λήφθηκαν Παρουσίες"
        If hti.ColumnIndex <> -1 And hti.RowIndex <> -1 Then
            If Not IsDBNull(dgvWeek.Item(hti.ColumnIndex, hti.RowIndex).Value) Then
                Dim AbsenceType As String = dgvWeek.Item(hti.ColumnIndex, hti.RowIndex).Value
                Dim absDate As String = dtpFrom.Value.AddDays(hti.ColumnIndex).ToString("yyyy/MM/dd")
                Dim Periodo As Integer = hti.RowIndex + 1

                ' A row matches only when period, date string and absence type all equal the
                ' hovered cell's values. The date is compared as text, so AbDate must stringify in
                ' the same yyyy/MM/dd form.
                Dim Absences = From Absence In Absence_ _
                     Where Absence.Item("Period") = Periodo And Absence.Item("AbDate") = absDate And Absence.Item("AbsenceType") = AbsenceType _
                     Select AbsenceID = Absence.Item("AbsenceID"), StudentID = Absence.Item("StudentID"), AbDate = Absence.Item("AbDate"), TmSynd = Absence.Item("TmSynd"), Subject = Absence.Item("Subject"), Period = Absence.Item("Period"), Teacher = Absence.Item("Teacher"), Delay = Absence.Item("Delay")

                ' The anonymous query results are copied into a typed DataTable so the next query
                ' can use AsEnumerable and join with Students_ by StudentID.
                Dim tempTable As New DataTable
                tempTable.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
                tempTable.Columns.Add("StudentID", Type.GetType("System.Int32"))
                tempTable.Columns.Add("AbDate", Type.GetType("System.DateTime"))
                tempTable.Columns.Add("TmSynd", Type.GetType("System.String"))
                tempTable.Columns.Add("Subject", Type.GetType("System.String"))
                tempTable.Columns.Add("Period", Type.GetType("System.Int32"))
                tempTable.Columns.Add("Teacher", Type.GetType("System.String"))
                tempTable.Columns.Add("Delay", Type.GetType("System.Int32"))


                For Each Absence In Absences
                    Dim row As DataRow = tempTable.NewRow
                    row("AbsenceID") = Absence.AbsenceID
                    row("StudentID") = Absence.StudentID
                    row("AbDate") = Absence.AbDate
                    row("TmSynd") = Absence.TmSynd
                    row("Subject") = Absence.Subject
                    row("Period") = Absence.Period
                    row("Teacher") = Absence.Teacher
                    row("Delay") = Absence.Delay
                    tempTable.Rows.Add(row)
                Next


                ' Inner join: absences whose StudentID has no row in Students_ are dropped. Only
                ' students whose Class matches the Like pattern are kept.
                Dim StudentsWithAbsences = From Absence In tempTable.AsEnumerable _
                    Join Students In Students_.AsEnumerable _
                    On Absence.Item("StudentID") Equals Students.Item("StudentID") _
                    Where Students.Item("Class") Like "Β-Γυμ*" _
                    Select AbsenceID = Absence.Item("AbsenceID"), StudentID = Students.Item("StudentID"), AM = Students.Item("AM"), Όνομα = Students.Item("FirstName"), Επίθετο = Students.Item("LastName"), Τμήμα = Students.Item("Class"), Καθυστέρηση = Absence.Item("Delay"), Period = Absence.Item("Period"), Επεξεργασία = "Διαγραφή"

                Dim TempStudentsWithAbsences As New DataTable
                TempStudentsWithAbsences.Columns.Add("AbsenceID", Type.GetType("System.Int32"))
                TempStudentsWithAbsences.Columns.Add("StudentID", Type.GetType("System.Int32"))
                TempStudentsWithAbsences.Columns.Add("Period", Type.GetType("System.Int32"))
                TempStudentsWithAbsences.Columns.Add("AM", Type.GetType("System.String"))
                TempStudentsWithAbsences.Columns.Add("Όνομα", Type.GetType("System.String"))
                TempStudentsWithAbsences.Columns.Add("Επίθετο", Type.GetType("System.String"))
                TempStudentsWithAbsences.Columns.Add("Τμήμα", Type.GetType("System.String"))
                TempStudentsWithAbsences.Columns.Add("Καθυστέρηση", Type.GetType("System.String"))
                TempStudentsWithAbsences.Columns.Add("Επεξεργασία", Type.GetType("System.String"))

                For Each Absence In StudentsWithAbsences
                    Dim row As DataRow = TempStudentsWithAbsences.NewRow
                    row("AbsenceID") = Absence.AbsenceID
                    row("StudentID") = Absence.StudentID
                    row("Period") = Absence.Period
                    row("AM") = Absence.AM
                    row("Όνομα") = Absence.Όνομα
                    row("Επίθετο") = Absence.Επίθετο
                    row("Τμήμα") = Absence.Τμήμα
                    row("Καθυστέρηση") = Absence.Καθυστέρηση
                    row("Επεξεργασία") = "Διαγραφή"
                    TempStudentsWithAbsences.Rows.Add(row)
                Next

                For Each row As Object In TempStudentsWithAbsences.Rows
                    ' Fixed-width, left-aligned columns: AM 5, last name 20, first name 20, class
                    ' 5, delay 4. A delay of zero prints as blank.
                    Dim myText As String = String.Format("{0,-5} {1,-20} {2,-20} {3,-5} {4,-4}", row("AM"), row("Επίθετο"), row("Όνομα"), row("Τμήμα"), If(row("Καθυστέρηση") <> 0, row("Καθυστέρηση"), ""))
                    ' The first student replaces the placeholder and later students are appended
                    ' on new lines. If no student passes the join and filter, the placeholder is
                    ' returned unchanged.
                    If tooltipMessage = "Δεν Λήφθηκαν Παρουσίες" Then
                        tooltipMessage = myText
                    Else
                        tooltipMessage &= Environment.NewLine & myText
                    End If
                Next
            End If
        End If
        Return tooltipMessage
    End Function

    Private Sub dtpTo_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpTo.ValueChanged
        ' Limits dtpTo to the SQL Server clock. Setting Value raises this event again, but a fresh
        ' server reading is then not earlier than the value just set, so it does not loop.
        If dtpTo.Value > GetDateTimeFromSQLServer() Then
            dtpTo.Value = GetDateTimeFromSQLServer()
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string, meaning no tooltip, while rbCountPerStudent is checked or when the
    ''' row's AM is null.
    ''' </summary>
    Private Function SetdgvTotalsToolTip()
        Dim tooltipMessage As String = ""
        If Not rbCountPerStudent.Checked Then
            Dim pt As Point = dgvTotals.PointToClient(MousePosition)
            Dim hti As DataGridView.HitTestInfo = dgvTotals.HitTest(pt.X, pt.Y)
            If hti.ColumnIndex <> -1 And hti.RowIndex <> -1 Then
                If Not IsDBNull(dgvTotals.Item("AM", hti.RowIndex).Value) Then
                    Dim AM As String = dgvTotals.Item("AM", hti.RowIndex).Value
                    Dim Date2Check As String = dtpTotals.Value.ToString("yyyy/MM/dd")

                    ' ActAM holds a comma-separated list of AMs, so membership is an exact match
                    ' on one element. ActDate is tested by ShowDate against the date picked in
                    ' dtpTotals.
                    Dim StudentActivities = From Activity In Activities_ _
                                    Where Array.IndexOf(Split(Activity("ActAM").ToString, ","), AM) >= 0 _
                                    AndAlso ShowDate(Activity("ActDate"), Date2Check) = True _
                                    Select ActivityID = Activity.Item("ActivityID"), ActName = Activity.Item("ActName"), ActDesc = Activity("ActDesc"), ActPeriod = Activity("ActPeriod"), ActDate = Activity("ActDate"), ActTmSynd = Activity("ActTmSynd"), ActAM = Activity("ActAM"), ActRpt = Activity("ActRpt"), ActRptText = Activity("ActRptText"), ActRptString = Activity("ActRptString"), ActTeacherName = Activity("ActTeacherName"), ActSupervisor = Activity("ActSupervisor")
                    Dim message As String = ""
                    ' Each pass assigns message afresh on its first line, so after the loop the
                    ' text describes the last matched activity.
                    For Each Act In StudentActivities
                        message = "Όνομα Δραστηριότητας: " & Act.ActName & vbNewLine
                        message += "Περιγραφή: " & If(Act.ActDesc <> "", Act.ActDesc, "Δεν υπάρχει περιγραφή") & vbNewLine
                        ' Shows the first and last entries of the ";"-separated periods. "2;3;4"
                        ' gives "2 - 4", and a single "3" gives "3 - 3".
                        message &= "Περίοδος(οι): " & Split(Act.ActPeriod, ";")(0) & " - " & Split(Act.ActPeriod, ";")(Split(Act.ActPeriod, ";").Length - 1) & vbNewLine
                        ' A ";" in ActDate means several dates, so fixed text is shown. Otherwise
                        ' the single date is parsed with CDate and written as a long date in the
                        ' current culture.
                        message &= "Ημερομηνία: " & If(Split(Act.ActDate, ";").Length > 1, "Η δραστηριότητα επαναλαμβάνεται σε περισσότερες απο μια ημερομηνίες", CDate(Act.ActDate).ToString("dddd, dd MMMM yyyy")) & vbNewLine
                        message += "Επανάληψη: " & If(Act.ActRptText <> "", Act.ActRptText, "Δεν υπάρχει επανάληψη") & vbNewLine
                        message += "Καταχωρήθηκε από: " & Act.ActTeacherName & vbNewLine
                        message += "Υπεύθυνος: " & If(Act.ActSupervisor <> "", Act.ActSupervisor, "Δεν έχει καταχωρηθεί υπεύθυνος") & vbNewLine
                    Next
                    ' The heading is added only when at least one activity matched, so a student
                    ' with none gets an empty tooltip.
                    If message <> "" Then
                        tooltipMessage &= "Λαμβάνει μέρος στη δραστηριότητα:" & vbNewLine & message
                    End If
                End If
            End If
        End If
        Return tooltipMessage
    End Function

    ''' <summary>
    ''' True when the activity's ActDate, one date or several joined by ";", includes Date2Check.
    ''' </summary>
    Private Function ShowDate(ByVal ActDate As Object, ByVal Date2Check As String) As Boolean
        ' Matching is exact string equality per element, so the stored dates must use the same
        ' yyyy/MM/dd text form as Date2Check.
        Return Split(ActDate.ToString, ";").Contains(Date2Check)
    End Function

    Private Sub dgvTotals_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As DataGridViewCellToolTipTextNeededEventArgs) Handles dgvTotals.CellToolTipTextNeeded
        ' The builder ignores e.RowIndex and e.ColumnIndex and hit-tests the mouse position
        ' itself.
        e.ToolTipText = SetdgvTotalsToolTip()
    End Sub

    Private Sub dgvClasses_Click(ByVal sender As Object, ByVal e As EventArgs) Handles dgvClasses.Click
        ' Clears the student grid's selection before ShowClassAbsents runs, so no student row
        ' stays highlighted from an earlier choice.
        dgvStudents.ClearSelection()
        ShowClassAbsents()
    End Sub

    Private Sub dgvWeek_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvWeek.CellDoubleClick
        ' Double-click details are skipped while dtpTo is enabled.
        If dtpTo.Enabled Then Exit Sub
        If IsNothing(dgvWeek.CurrentRow) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        Dim ApoAM As String = Nothing
        ' The AM cell value is converted to Integer. All StudentIDs with that AM are collected,
        ' but only the first is passed to the dialog.
        Dim aMultiStudentsAM As Integer = dgvWeek.CurrentRow.Cells("AM").Value
        Dim Students = From Student In Students_ _
            Where Student("AM") = aMultiStudentsAM _
            Select Student.Item("StudentID")

        Dim Absences As New DataTable
        Absences.Columns.Add("StudentID", Type.GetType("System.Int32"))
        For Each Student In Students
            Dim row As DataRow = Absences.NewRow
            row("StudentID") = Student
            Absences.Rows.Add(row)
        Next

        Dim StudentsDetails As New frmStudentAbsenceDetails
        StudentsDetails.chkCurrentTeacherOnly.Checked = False
        StudentsDetails.chkShowTotalAbsents.Checked = True
        ' Rows(0) is read without a count check, so at least one student in Students_ must carry
        ' this AM.
        StudentsDetails.lblID.Text = Absences.Rows(0)("StudentID")
        ' The dialog is modal. The wait cursor is kept until it closes, and the form is disposed
        ' afterwards.
        StudentsDetails.ShowDialog()

        Me.Cursor = Cursors.Default
        StudentsDetails.Dispose()
        StudentsDetails = Nothing

    End Sub

    Private Sub chkShowAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowAll.CheckedChanged
        ' Reruns the form's Load handler with Nothing for sender and e, so that handler must not
        ' rely on either argument.
        frmReport_Load(Nothing, Nothing)
    End Sub

    Private Sub cmdExport2Excel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdExport2Excel.Click
        Me.Cursor = Cursors.WaitCursor
        ' The wait cursor covers the export of the totals grid only while the export call runs.
        ExportExcel.ExportDGVtoExcel(dgvTotals)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SMS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SMS.Click
        Dim frm As New frmReport_SMS
        ' The child form receives the dtpTotals date before it is shown modally.
        frm.Date2Display = dtpTotals.Value()

        frm.ShowDialog()
        frm.Dispose()
    End Sub


    ''' <summary>
    ''' Walks the whole tree depth-first and ticks every leaf below the root level whose text equals
    ''' NodeToCheckText. It returns True if any node in the subtree matched.
    ''' </summary>
    Private Function CheckNode(ByVal nodes As Windows.Forms.TreeNodeCollection, ByVal NodeToCheckText As String, Optional ByVal FoundNode As Boolean = False) As Boolean

        For Each ChildNode As TreeNode In nodes
            ' Level > 0 excludes top-level nodes, and Nodes.Count = 0 limits the match to leaves.
            If ChildNode.Text = NodeToCheckText AndAlso ChildNode.Level > 0 AndAlso ChildNode.Nodes.Count = 0 Then
                ChildNode.Checked = True
                'load events fires
                ChildNode.EnsureVisible()
                FoundNode = True
            End If
            ' The current FoundNode is passed down, so a True found earlier is returned by every
            ' later recursive call. Once set, the flag stays True for the rest of the walk.
            If CheckNode(ChildNode.Nodes, NodeToCheckText, FoundNode) Then

                FoundNode = True
            End If
        Next

        Return FoundNode

    End Function

#End Region

End Class
