' Fills and refreshes the exam-preparation views on the form: the list of students for the subject
' or subjects picked in the subject grid, the auto-filled duration text in the subject properties
' grid, the bolded exam dates and start-time choices for the daily report tab, and the print setup
' for a report. Selection changes in dgvNoOfStudentsPerSubject and the sort-mode radio buttons
' drive LoaddgvNoOfStudentsPerSubject_Students and LoadNoOfStudentsPerSubject. Showing TabPage14
' runs HighLightDCDates, LoadExetazomena and LoadcbPrintWhat_Time in turn. PrintReturned resets
' the form-level page and record counters before it builds the PrintDocument whose pages
' PrintReturned_PrintPage draws.
Imports System.Drawing.Printing

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form


    '############################################### Καρτέλα Υποβολή Προτιμήσεων #################################################
    Private Sub LoaddgvNoOfStudentsPerSubject_Students()
        ' Returns when there is no current row or the row is the blank new-row placeholder, so the
        ' code below always reads cells of a real data row.
        If IsNothing(dgvNoOfStudentsPerSubject.CurrentRow) OrElse dgvNoOfStudentsPerSubject.CurrentRow.IsNewRow Then Return

        Dim rows = dgvNoOfStudentsPerSubject.SelectedRows
        ' With more than one selected row, the query lists the students who sit all of the
        ' selected subjects, not any one of them.
        If rows.Count > 1 Then
            Dim SelSubjects() As String = Nothing
            For Each row As DataGridViewRow In dgvNoOfStudentsPerSubject.SelectedRows
                Dim Subj As String = row.Cells("Μάθημα").Value
                If IsNothing(SelSubjects) Then
                    ReDim SelSubjects(0)
                Else
                    ReDim Preserve SelSubjects(SelSubjects.Count)
                End If
                SelSubjects(SelSubjects.Count - 1) = Subj
            Next

            rows = dgvNoOfStudentsPerSubject.SelectedRows
            Dim strIn As String = "("
            For Each r In rows
                ' Single quotes are doubled so a name such as O'Neil becomes the literal 'O''Neil'
                ' in the SQL text.
                strIn += "'" & Replace(r.Cells("Μάθημα").Value, "'", "''") & "', "
            Next
            ' Removes the trailing ", " left by the loop, e.g. "('A', 'B', " becomes "('A', 'B'"
            ' before the closing bracket is added.
            strIn = Strings.Left(strIn, strIn.Length - 2)
            strIn &= ")"

            ' The inner query counts, for each student, their rows among the selected subjects,
            ' and the outer filter keeps students whose count exceeds rows.Count - 1; with three
            ' subjects selected, only students with a count of 3 or more are kept.
            Dim strSQL As String _
                = "SELECT " _
                    & "DISTINCT tblExams_Students.AM,LastName AS Επίθετο,FirstName AS Όνομα,Class AS Τμήμα,[ExamsSubject] AS Μάθημα," _
                        & "[facilities] AS Διευκολύνσεις,[ExamRoom] AS [Αίθουσα Εξέτασης],[Supervisor] AS [Επιτηρητής] " _
                        & "FROM [tblExams_Students] JOIN Students ON tblExams_Students.AM=Students.AM " & vbCrLf _
                        & "WHERE tblExams_Students.AM IN(SELECT AM FROM" & vbCrLf _
                        & "(SELECT tblExams_Students.AM, COUNT(tblExams_Students.AM) AS cnt" & vbCrLf _
                        & "FROM [tblExams_Students] JOIN Students ON tblExams_Students.AM=Students.AM " & vbCrLf _
                        & "WHERE ExamsSubject In " & strIn & vbCrLf _
                        & "GROUP BY tblExams_Students.AM) AS Set1" & vbCrLf _
                        & "WHERE Set1.cnt>" & rows.Count - 1 & ") AND ExamsSubject In " & strIn & vbCrLf _
                        & "ORDER BY Τμήμα, Επίθετο, Όνομα"

            lblSubject_Title.Visible = True
            rtbSubject.Visible = True
            rtbSubject.Text = "Κοινά τα μαθήματα: " & String.Join(", ", SelSubjects)
            ' Height 46 gives room for the longer joined list, while the single-subject branch
            ' uses 23.
            rtbSubject.Height = 46
            lblClass_Title.Visible = False
            lblClass.Visible = False
            lblNoOfStudents_Title.Visible = True
            lblNoOfStudents.Visible = True

            Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
            ' Because the result has one row per student and subject, dividing by the number of
            ' subjects gives the number of students; 10 rows for 2 subjects shows 5.
            Dim AvgStudents As String = dt.Rows.Count / rows.Count
            lblNoOfStudents.Text = AvgStudents
            dgvNoOfStudentsPerSubject_Students.DataSource = dt
            dgvNoOfStudentsPerSubject_Students.ReadOnly = True
        ElseIf rows.Count = 0 Then
            dgvNoOfStudentsPerSubject_Students.DataSource = Nothing
        Else
            ' In the single-row branch, the subject and the count come from the current row, and
            ' the count is shown as it is, without running a count query.
            Dim CurSubject As String = dgvNoOfStudentsPerSubject.CurrentRow.Cells("Μάθημα").Value
            Dim NoOfStudents As String = dgvNoOfStudentsPerSubject.CurrentRow.Cells("Αρ. Μαθητών").Value
            Dim strSQL As String _
                = "SELECT " _
                    & "DISTINCT tblExams_Students.AM,LastName AS Επίθετο,FirstName AS Όνομα,Class AS Τμήμα,[ExamsSubject] AS Μάθημα," _
                        & "[facilities] AS Διευκολύνσεις,[ExamRoom] AS [Αίθουσα Εξέτασης],[Supervisor] AS [Επιτηρητής] " _
                        & "FROM [tblExams_Students] JOIN Students ON tblExams_Students.AM=Students.AM " _
                        & "WHERE ExamsSubject='" & Replace(CurSubject, "'", "''") & "' " _
                        & "ORDER BY Τμήμα, Επίθετο, Όνομα"

            lblSubject_Title.Visible = True
            rtbSubject.Visible = True
            rtbSubject.Text = CurSubject
            rtbSubject.Height = 23
            lblClass_Title.Visible = False
            lblClass.Visible = False
            lblNoOfStudents_Title.Visible = True
            lblNoOfStudents.Visible = True
            lblNoOfStudents.Text = NoOfStudents

            ' In the by-section mode, the subject grid has a "Τμήμα" column, and the query is
            ' rebuilt to keep only students of that section; without the column, the subject-only
            ' query stays.
            If rbByTmhma.Checked Then
                If dgvNoOfStudentsPerSubject.Columns.Contains("Τμήμα") Then
                    Dim CurClass As String = dgvNoOfStudentsPerSubject.CurrentRow.Cells("Τμήμα").Value
                    lblClass_Title.Visible = True
                    lblClass_Title.Text = "Τμήμα:"
                    lblClass.Visible = True
                    lblClass.Text = CurClass
                    strSQL = "SELECT " _
                        & "DISTINCT tblExams_Students.AM,LastName AS Επίθετο,FirstName AS Όνομα,Class AS Τμήμα,[ExamsSubject] AS Μάθημα," _
                            & "[facilities] AS Διευκολύνσεις,[ExamRoom] AS [Αίθουσα Εξέτασης],[Supervisor] AS [Επιτηρητής] " _
                            & "FROM [tblExams_Students] JOIN Students ON tblExams_Students.AM=Students.AM " _
                            & "WHERE ExamsSubject='" & Replace(CurSubject, "'", "''") & "' AND Class='" & Replace(CurClass, "'", "''") & "' " _
                            & "ORDER BY Τμήμα, Επίθετο, Όνομα"
                End If
            End If
            ' In the by-level mode, the level is matched against the first character of Class, so
            ' a level of "A" matches classes "A1" and "A2".
            If rbByClass.Checked Then
                If dgvNoOfStudentsPerSubject.Columns.Contains("Τάξη") Then
                    Dim CurLevel As String = dgvNoOfStudentsPerSubject.CurrentRow.Cells("Τάξη").Value
                    lblClass_Title.Visible = True
                    lblClass_Title.Text = "Τάξη:"
                    lblClass.Visible = True
                    lblClass.Text = CurLevel
                    strSQL = "SELECT " _
                        & "DISTINCT tblExams_Students.AM,LastName AS Επίθετο,FirstName AS Όνομα,Class AS Τμήμα,[ExamsSubject] AS Μάθημα," _
                            & "[facilities] AS Διευκολύνσεις,[ExamRoom] AS [Αίθουσα Εξέτασης],[Supervisor] AS [Επιτηρητής] " _
                            & "FROM [tblExams_Students] JOIN Students ON tblExams_Students.AM=Students.AM " _
                            & "WHERE ExamsSubject='" & Replace(CurSubject, "'", "''") & "' AND LEFT(Class,1)='" & Replace(CurLevel, "'", "''") & "' " _
                            & "ORDER BY Τμήμα, Επίθετο, Όνομα"
                End If
            End If

            Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
            dgvNoOfStudentsPerSubject_Students.DataSource = dt
            dgvNoOfStudentsPerSubject_Students.ReadOnly = True
        End If

    End Sub

    Private Sub rbNoOfStudentsPerSubject_CheckedChanged(sender As Object, e As EventArgs) _
        Handles rbByTmhma.CheckedChanged, rbAlphabetic.CheckedChanged, rbByClass.CheckedChanged, dtSubjectByDate.ValueChanged, rbByDate.CheckedChanged

        ' Late-bound access means each handled control must expose Checked; reloading only when
        ' Checked is True skips the event raised by the radio button that was just cleared.
        If sender.checked Then LoadNoOfStudentsPerSubject()

        '#############  dtSubjectByDate.enabled είναι μόνο για rbByDate #############
        If sender.name = "rbByDate" Then
            ' The add-to-activity button follows the same enabled state as the date picker.
            dtSubjectByDate.enabled = sender.Checked
            cmdAddToActivity.enabled = sender.Checked
        End If

    End Sub

    Private Sub dgvNoOfStudentsPerSubject_SelectionChanged(sender As Object, e As EventArgs) Handles dgvNoOfStudentsPerSubject.SelectionChanged
        LoaddgvNoOfStudentsPerSubject_Students()
    End Sub

    Private Sub dgvSubjectProperties_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSubjectProperties.CellValueChanged
        If dgvSubjectProperties.Columns(e.ColumnIndex).Name = "Διάρκεια" Then Return

        Dim StartTimeColIndex As Integer = dgvSubjectProperties.Columns("Ώρα Έναρξης").Index
        Dim EndTimeColIndex As Integer = dgvSubjectProperties.Columns("Ώρα Λήξης").Index
        Dim DurationColIndex As Integer = dgvSubjectProperties.Columns("Διάρκεια").Index

        ' Both time cells must hold values that convert to Date, or the assignment throws.
        Dim StartTime As Date = dgvSubjectProperties(StartTimeColIndex, e.RowIndex).Value
        Dim EndTime As Date = dgvSubjectProperties(EndTimeColIndex, e.RowIndex).Value

        ' Start 09:00 and end 10:30 give 90 minutes, so the text is "1 Ώρα και 30 λεπτά."; Abs
        ' keeps reversed times positive.
        Dim Duration As Long = DateDiff(DateInterval.Minute, StartTime, EndTime)
        Dim Hours As Integer = Math.Abs(Duration) \ 60
        Dim Minutes As Integer = Math.Abs(Duration) Mod 60

        Dim str As String = Hours & " "
        If Hours = 1 Then
            str &= "Ώρα "
        Else
            str &= "Ώρες "
        End If

        ' Whole hours drop the minutes part, so 120 minutes gives "2 Ώρες ".
        If Minutes > 0 Then str = str & "και " & Minutes & " λεπτά."

        dgvSubjectProperties(DurationColIndex, e.RowIndex).Value = str
        'Φέρνει το χρώμα της γραμμής στο default
        AddColorToSubjectProperties(-1)
    End Sub

    ''' <summary>
    ''' Collects each distinct exam date from the timetable, then bolds those dates on the
    ''' daily-report calendar.
    ''' </summary>
    Private Sub HighLightDCDates()
        Dim ActualDCDates() As DateTime = Nothing
        Dim strSQL = "SELECT distinct ExamDate FROM tblExams_TimeTable"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        For Each row As DataRow In dt.Rows
            If IsNothing(ActualDCDates) Then
                ReDim ActualDCDates(0)
            Else
                ReDim Preserve ActualDCDates(ActualDCDates.Length)
            End If
            ActualDCDates(ActualDCDates.Length - 1) = row("ExamDate")
        Next
        ' BoldedDates is reset to an empty array first, so dates from an earlier call do not stay
        ' bold when the timetable is now empty.
        MCDailyReport.BoldedDates = New DateTime() {}
        If Not IsNothing(ActualDCDates) Then MCDailyReport.BoldedDates = ActualDCDates

    End Sub


    Private Sub TabPage14_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage14.VisibleChanged
        If TabPage14.Visible Then
            Me.Cursor = Cursors.WaitCursor
            HighLightDCDates()
            LoadExetazomena()
            LoadcbPrintWhat_Time(Not chkDailyReportAll.Checked)


            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub LoadExetazomena()
        ' Lists each distinct subject and level pair, with the level taken as the first character
        ' of the class.
        Dim strSQL = "SELECT DISTINCT [ExamsSubject] AS Μάθημα, LEFT(Class,1) AS Τάξη FROM [tblExams_Students] JOIN Students on [tblExams_Students].AM=Students.AM ORDER BY Τάξη, Μάθημα"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        dgvExetazomena.DataSource = dt
        dgvExetazomena.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

    End Sub

    ''' <summary>
    ''' Fills the start-time combo with the exam start times that fall on any day in the calendar's
    ''' current selection, with "Όλες οι ώρες" always at index 0.
    ''' </summary>
    Private Sub LoadcbPrintWhat_Time(onlyForSelectedDate As Boolean)
        Dim gdu As List(Of String)
        Dim strSQL As String = "SELECT DISTINCT StartTime, ExamDate FROM tblExams_TimeTable ORDER BY StartTime"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)

        gdu = New List(Of String)
        Dim StartD = MCDailyReport.SelectionRange.Start
        Dim EndD = MCDailyReport.SelectionRange.End
        Dim CurD As Date = StartD
        ' Builds one "yyyy/MM/dd" string per day from the start to the end of the selection,
        ' inclusive, so a selection from the 3rd to the 5th gives three strings.
        While CurD <= EndD
            gdu.Add(CurD.ToString("yyyy/MM/dd"))
            CurD = CurD.AddDays(1)
        End While

        ' Dates are compared through their formatted strings, so any time-of-day part stored in
        ' ExamDate does not stop a match.
        Dim dynamicList = (From sql In dt
                           Where gdu.Contains(CDate(sql.Item("ExamDate")).ToString("yyyy/MM/dd"))
                           Select sql.Item("StartTime")).Distinct().ToList()

        cbPrintWhat_Time.Items.Clear()
        cbPrintWhat_Time.Items.Add("Όλες οι ώρες")

        ' Each StartTime value is turned into a string by the loop, parsed back to a Date and
        ' shown as "HH:mm".
        For Each WhatTime As String In dynamicList
            Dim StTime As Date = Date.Parse(WhatTime)
            cbPrintWhat_Time.Items.Add(StTime.ToString("HH:mm"))
        Next

        cbPrintWhat_Time.selectedIndex = 0
    End Sub


    '#############################################################################################################################
    Sub PrintReturned()
        ' The form-level page and record counters go back to their start values, so a new report
        ' begins at page one and the first record.
        PageNo = 1
        LastRec = 0 : LastRec2 = 0 : LastRec3 = 0 : LastRec4 = 0
        AA2_Count = 0
        LastRoomRec = 0
        Dim PrintDoc As New PrintDocument
        ' διαμορφώνονται τα στοιχεία του εκτυπωμένου χαρτιού
        'με default ρυθμίσεις
        AddHandler PrintDoc.PrintPage, AddressOf Me.PrintReturned_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts again
        ' at the first page and record.
        AddHandler PrintDoc.BeginPrint, AddressOf ResetReportCounters
        'Δημιουργείται το παράθυρο διαλόγου εκτύπωσης, ώστε ο χρήστης να μπορεί
        'να αλλάξει τις ρυθμίσεις της εκτύπωσης όπως Χ αντίγραφα,
        'συγκεκριμένη σελίδα κ.α.
        Dim PrintDialog1 As New PrintDialog
        Dim dr As DialogResult

        ' Portrait orientation, with A4 chosen when the printer offers it; otherwise the printer's
        ' default paper size is kept.
        PrintDoc.DefaultPageSettings.Landscape = False
        'select A4 size
        For i = 0 To PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            Debug.Print(PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).ToString)
            If PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = System.Drawing.Printing.PaperKind.A4 Then
                PrintDoc.DefaultPageSettings.PaperSize = PrintDoc.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next
        ' The margins are in hundredths of an inch, so 54 is about 0.54 inch.
        PrintDoc.DefaultPageSettings.Margins.Left = 54
        PrintDoc.DefaultPageSettings.Margins.Right = 54
        PrintDoc.DefaultPageSettings.Margins.Top = 50
        PrintDoc.DefaultPageSettings.Margins.Bottom = 40

        PrintDialog1.Document = PrintDoc ', δίνουμε στο PrintDialog να χρησιμοποιήσει το εγγραφο

        dr = PrintDialog1.ShowDialog 'και εμφανίζουμε τον παράθυρο του PrintDialog

        ' Any result other than OK, including Cancel, opens the print preview instead of doing
        ' nothing.
        If dr = System.Windows.Forms.DialogResult.OK Then ' αν έδωσε OK στο παραθυρο διαλόγου ξεκινα η εκτύπωση
            PrintDoc.Print()
        Else
            Dim prevDialog As New PrintPreviewDialog
            prevDialog.Document = PrintDoc
            prevDialog.ShowDialog()
            prevDialog.Dispose()
        End If
        ' Both dialogs are modal and have returned by this point, so the dialog and the document
        ' are disposed after printing or previewing is done.
        PrintDialog1.Dispose()
        PrintDoc.Dispose()

    End Sub

End Class
