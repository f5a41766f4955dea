' Counts each student's absences per subject over a chosen date range and shows them beside the
' subject's weekly periods and a limit of seven times those periods, in a grid that can be
' filtered, exported and printed in two layouts. Loading, the date pickers and the threshold radio
' buttons all go through SelectTotals. SelectTotals joins the shared in-memory tables, returns a
' new DataTable for the grid and rebinds the subject and student combo boxes, whose selections
' FilterDgv turns into a row filter. The chkClass box switches between one teacher's absences and
' a whole class, whose name SelectTotals reads from lblTeacherOrClass. Both print layouts walk the
' grid's visible rows page by page and resume through the PageNo, LastRec and AA fields, which the
' print entry points and the BeginPrint handler reset before each run.
Imports System.Drawing.Printing

Public Class frmTotals

#Region "Load and Controls"
    ''' <summary>
    ''' Page number drawn at the foot of each page. The title block is drawn only while it is 1, and
    ''' each page break adds 1.
    ''' </summary>
    Dim PageNo As Integer = 1
    ''' <summary>
    ''' Value of the row counter when the last page broke. Each PrintPage call skips grid rows
    ''' numbered up to it, so a new page resumes with the next unprinted row: a page that ends after
    ''' row 25 leaves 25 here, and the next page starts drawing at row 26.
    ''' </summary>
    Dim LastRec As Integer = 0
    ''' <summary>
    ''' Serial number of the last student block drawn by PrintDocument3_PrintPage. It is kept across
    ''' pages, so the numbering runs on through the whole document instead of restarting on each
    ''' page.
    ''' </summary>
    Dim AA As Integer = 0

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportToExcel.Click
        ExportExcel.ExportDGVtoExcel(DataGridView1)
    End Sub

    ''' <summary>
    ''' On a primary screen narrower than 1000 or shorter than 600, the form is cut to three
    ''' quarters of the screen and scrolls instead. For a 1366×576 screen that gives 1024×432: the
    ''' .5 in 1024.5 rounds to the even integer when the value is converted for Size.
    ''' </summary>
    Private Sub frmTotals_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim ScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height

        If ScreenWidth < 1000 Or ScreenHeight < 600 Then
            Me.AutoScroll = True
            Me.Size = New Size(ScreenWidth * 0.75, ScreenHeight * 0.75)
        End If

        ' Detaching the pickers' handler keeps each of the two date assignments below from
        ' reloading the totals. The single LoadFormTotals call after reattaching does the work
        ' once, with both dates in place.
        RemoveHandler dtpFrom.ValueChanged, AddressOf dtp_ValueChanged
        RemoveHandler dtpTo.ValueChanged, AddressOf dtp_ValueChanged

        Try
            ' The From date starts at the earliest absence date on record. Min throws on an empty
            ' Absence_ sequence, and any such failure falls back to the server's current date.
            dtpFrom.Value = (From Absence In Absence_ Select Absence("AbDate")).Min
        Catch ex As Exception
            dtpFrom.Value = GetDateTimeFromSQLServer()
        End Try

        ' The To date always starts at the server's current date, so the first range runs from the
        ' oldest absence up to now.
        dtpTo.Value = GetDateTimeFromSQLServer()

        AddHandler dtpFrom.ValueChanged, AddressOf dtp_ValueChanged
        AddHandler dtpTo.ValueChanged, AddressOf dtp_ValueChanged

        LoadFormTotals()

        SetSelect(Me)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from SelectTotals, and binding the new table raises DataSourceChanged,
    ''' which resizes the columns. A freshly built table starts with no RowFilter, so an earlier
    ''' subject or student filter no longer applies after a reload, and SelectTotals has already
    ''' rebound both combo boxes to fresh lists.
    ''' </summary>
    Private Sub LoadFormTotals()
        Me.Cursor = Cursors.WaitCursor

        Dim dt As DataTable = New DataTable
        dt = SelectTotals()

        DataGridView1.DataSource = dt

        ' The student selector is shown only in class mode. This method only ever makes it
        ' visible; it does not hide it again when chkClass is cleared.
        If Me.chkClass.Checked Then
            Me.lblcbStudent.Visible = True
            Me.cbStudent.Visible = True
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Opens the absence details of the student in the current row as a modal dialog. The row's ΑΜ
    ''' is looked up in Students_, and every matching StudentID is gathered into a one-column table;
    ''' only the first is passed, as text in the dialog's lblID. If no Students_ row carries that
    ''' ΑΜ, the table stays empty and reading its first row raises an exception.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick

        If Not IsNothing(DataGridView1.CurrentRow) Then

            ' In teacher mode the ΑΜ is read from the first cell, which is the ΑΜ column as
            ' SelectTotals builds the table; class mode reads the same column by name. The grid's
            ' column name is written in Greek letters, while the Students_ field it is matched
            ' against is the Latin AM.
            If Not chkClass.Checked Then
                Dim frmS As New frmStudentAbsenceDetails

                Me.Cursor = Cursors.WaitCursor

                Dim AM As Integer = DataGridView1.CurrentRow.Cells(0).Value

                Dim StudentIDs = (From Students In Students_ Where Students("AM") = AM Select Students("StudentID"))

                Dim AMdt = New DataTable
                AMdt.Columns.Add("StudentID", System.Type.GetType("System.Int32"))

                For Each StudentID In StudentIDs
                    Dim dr = AMdt.NewRow()
                    dr("StudentID") = StudentID
                    AMdt.Rows.Add(dr)
                Next

                frmS.lblID.Text = AMdt.Rows(0).Item("StudentID")

                frmS.ShowDialog()

                Me.Cursor = Cursors.Default

                frmS = Nothing
            Else
                Me.Cursor = Cursors.WaitCursor

                Dim Form_Text As String = Nothing

                Dim AM As Integer = DataGridView1.CurrentRow.Cells("ΑΜ").Value

                Dim StudentIDs = (From Students In Students_ Where Students("AM") = AM Select Students("StudentID"))

                Dim AMdt = New DataTable
                AMdt.Columns.Add("StudentID", System.Type.GetType("System.Int32"))

                For Each StudentID In StudentIDs
                    Dim dr = AMdt.NewRow()
                    dr("StudentID") = StudentID
                    AMdt.Rows.Add(dr)
                Next

                Dim frmS As New frmStudentAbsenceDetails

                ' In class mode the dialog opens with its teacher-only filter off and its
                ' total-absences option on, so it covers all teachers. The teacher-mode branch
                ' leaves both at the dialog's own defaults.
                frmS.chkCurrentTeacherOnly.Checked = False
                frmS.chkShowTotalAbsents.Checked = True

                frmS.lblID.Text = AMdt.Rows(0).Item("StudentID")
                frmS.ShowDialog()

                Me.Cursor = Cursors.Default

                frmS = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every rebind sizes each column to its content and then lets Μάθημα take the spare width. The
    ''' Μάθημα column must exist in whatever table is bound; SelectTotals always creates it, and
    ''' Columns returns Nothing for a missing name, which would make this assignment fail.
    ''' </summary>
    Private Sub DataGridView1_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DataSourceChanged
        For Each column As DataGridViewColumn In DataGridView1.Columns
            column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Next

        DataGridView1.Columns("Μάθημα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

#End Region

#Region "Select DATA"
    ''' <summary>
    ''' Recomputes the totals when the all, five-times or seven-times option is clicked.
    ''' SelectTotals replaces both combo lists, so the current texts are remembered first and looked
    ''' up again afterwards. Selecting them raises SelectedIndexChanged, which reapplies the row
    ''' filter to the new table. If the subject no longer appears, FindStringExact gives -1 and
    ''' FilterDgv takes its nothing-selected branch.
    ''' </summary>
    Private Sub rb_Click(sender As Object, e As EventArgs) Handles rbAll.Click, rb5x.Click, rb7x.Click
        Me.Cursor = Cursors.WaitCursor

        Dim dt As DataTable = New DataTable

        Dim SubjectText As String = Nothing
        Dim StudentText As String = Nothing
        If Not Me.cbSubject.Text = "" Then SubjectText = Me.cbSubject.Text
        ' The student text is kept only in class mode, the only mode in which LoadFormTotals shows
        ' that box.
        If chkClass.Checked Then If Not Me.cbStudent.Text = "" Then StudentText = Me.cbStudent.Text

        dt = SelectTotals()

        DataGridView1.DataSource = dt

        Me.cbSubject.SelectedIndex = Me.cbSubject.FindStringExact(SubjectText)

        If chkClass.Checked Then Me.cbStudent.SelectedIndex = Me.cbStudent.FindStringExact(StudentText)

        Me.Cursor = Cursors.Default

    End Sub
    Private Function SelectTotals111()
        Dim Form_Text As String = Nothing
        If Not chkClass.Checked Then
            lblTeacherOrClass_Title.Text = "Καθηγητής:"
            lblTeacherOrClass.Text = TeacherName
        Else
            lblTeacherOrClass_Title.Text = "Τμήμα:"
            Form_Text = lblTeacherOrClass.Text
        End If

        Dim strsql As String
        strsql = "SELECT B.AM,B.Επίθετο,B.Επίθετο,B.Όνομα,B.Τμήμα,B.Μάθημα,B.[Σύνολο Απουσιών], COUNT(*) AS 'Περίοδοι ανα Εβδομάδα', 7*COUNT(*) AS Όριο " _
                & "FROM (SELECT A.StudentID, A.AM,A.LastName AS Επίθετο, A.FirstName AS Όνομα, A.Class AS Τμήμα, A.Subject AS Μάθημα, COUNT(*) AS 'Σύνολο Απουσιών' " _
                & "FROM  (SELECT DISTINCT AbsenceID, Students.StudentID, AM, LastName, FirstName, Class, Absence.Subject FROM [Absence] JOIN Students ON Students.StudentID=Absence.StudentID " _
                & "JOIN TimeTable ON TimeTable.Subject =Absence.Subject " _
                & "Where Students.StudentID<>1 and Teacher='ΠΑΠΑΔΑΚΗΣ ΓΙΩΡΓΟΣ' " _
                & "GROUP BY AbsenceID, Students.StudentID, AM, LastName, FirstName, Class, Absence.Subject) A " _
                & "GROUP BY A.StudentID, A.AM,A.LastName, A.FirstName, A.Class, A.Subject) B " _
                & "JOIN [StudentChoices] ON [StudentChoices].StudentID=B.StudentID " _
                & "JOIN TimeTable ON Choice=TmSynd " _
                & "GROUP BY B.AM,B.Επίθετο,B.Επίθετο,B.Όνομα,B.Τμήμα,B.Μάθημα,B.[Σύνολο Απουσιών],Choice, Subject"

        Dim dt As DataTable
        Dim Delay2Count As Integer = -10
        dt = RunSqlAccessR(strsql, Delay2Count, 0)

        Return dt

    End Function
    ''' <summary>
    ''' Builds the totals table and, as side effects, sets the teacher or class labels, shows or
    ''' hides the delay note and rebinds both combo boxes. The result has one row per student and
    ''' subject that has at least one counted absence in the date range and at least one matching
    ''' timetable slot. Its return type is left unstated, so callers receive it as Object and assign
    ''' it to a DataTable.
    ''' </summary>
    Private Function SelectTotals()
        Dim strsql As String
        Dim Delay2Count As Integer = 0

        ' Absence rows further down whose Delay exceeds the Delay2Count value read here are
        ' counted.
        strsql = "SELECT Delay2Count FROM Settings"

        Dim dt As DataTable
        Dim Delay2CountTemp As Integer = -10
        dt = RunSqlAccessR(strsql, Delay2CountTemp, 0)

        ' A null or zero setting leaves the limit at 0. The first row is read without a check, so
        ' the Settings query must return at least one row.
        If Not IsDBNull(dt.Rows(0)("Delay2Count")) Then If dt.Rows(0)("Delay2Count") <> 0 Then Delay2Count = dt.Rows(0)("Delay2Count")

        ' The label appears only when a positive limit is in force.
        If Delay2Count > 0 Then Me.lblDelay2Count.Visible = True Else Me.lblDelay2Count.Visible = False

        Dim Form_Text As String = Nothing

        ' In teacher mode the label is filled with TeacherName. In class mode it is read instead,
        ' so the class name must already be in lblTeacherOrClass before this runs, as
        ' PrintStudentTotals2 arranges for each class.
        If Not chkClass.Checked Then
            lblTeacherOrClass_Title.Text = "Καθηγητής:"
            lblTeacherOrClass.Text = TeacherName
        Else
            lblTeacherOrClass_Title.Text = "Τμήμα:"
            Form_Text = lblTeacherOrClass.Text
        End If

        ' The timetable is copied into a typed table with Subject upper-cased and passed through
        ' frmSelectTeacher.RemoveDiacritics. The absence subjects get the same treatment below,
        ' and the final join matches the two by string equality, so both sides must keep the same
        ' normalisation.
        Dim TimeTable_s = From TimeTable In TimeTable_ Select TimeTable!TimeTableID, TimeTable!TeacherName, TimeTable!Day, TimeTable!Period, TimeTable!Subject, TimeTable!Room, TimeTable!TmSynd
        Dim dtTimeTable_ = New DataTable
        dtTimeTable_.Columns.Add("TimeTableID", System.Type.GetType("System.Int32"))
        dtTimeTable_.Columns.Add("TeacherName", System.Type.GetType("System.String"))
        dtTimeTable_.Columns.Add("Day", System.Type.GetType("System.String"))
        dtTimeTable_.Columns.Add("Period", System.Type.GetType("System.Int32"))
        dtTimeTable_.Columns.Add("Subject", System.Type.GetType("System.String"))
        dtTimeTable_.Columns.Add("Room", System.Type.GetType("System.String"))
        dtTimeTable_.Columns.Add("TmSynd", System.Type.GetType("System.String"))

        For Each TimeTable In TimeTable_s
            Dim dr = dtTimeTable_.NewRow()
            dr("TimeTableID") = TimeTable.TimeTableID
            dr("TeacherName") = TimeTable.TeacherName
            dr("Day") = TimeTable.Day
            dr("Period") = TimeTable.Period
            dr("Subject") = UCase(frmSelectTeacher.RemoveDiacritics(TimeTable.Subject))
            dr("Room") = TimeTable.Room
            dr("TmSynd") = TimeTable.TmSynd
            dtTimeTable_.Rows.Add(dr)
        Next

        ' Each student gets two kinds of group key: every StudentChoices_ row gives a chosen
        ' group, and the student's own Class is added as one more key. Both selects produce AM,
        ' StudentID and Choice in the same order and with the same types, which makes them one
        ' anonymous type, so Concat can combine them. A timetable row then matches a student
        ' through either the class or any of the student's choices.
        Dim StudentChoicesAndStudents = (From StudentChoices In StudentChoices_ Join Students In Students_ On StudentChoices("StudentID") Equals Students("StudentID") Select Students!AM, StudentChoices!StudentID, StudentChoices!Choice).Distinct
        Dim Classes = (From Students In Students_ Select Students!AM, Students!StudentID, Choice = Students("Class")).Distinct
        Dim StudentChoicesAndClassesAndClasses = StudentChoicesAndStudents.Concat(Classes)

        ' Each student key is joined to the timetable rows whose TmSynd equals it, and rows with
        ' an empty Subject are dropped. In teacher mode only slots taught by TeacherName remain,
        ' while class mode keeps every teacher's slots.
        Dim StudentChoicesAndClassesAndTimeTables = (From StudentChoicesAndClasses In StudentChoicesAndClassesAndClasses
                                    Join TimeTable In dtTimeTable_ On StudentChoicesAndClasses.Choice Equals TimeTable("TmSynd")
                                    Select StudentChoicesAndClasses, TimeTable).
                                    Where(Function(Item) Item.TimeTable("Subject") <> "" And IIf(chkClass.Checked, True, Item.TimeTable("TeacherName") = TeacherName))

        ' Counting the matches per ΑΜ and subject gives the weekly periods: a student whose class
        ' or groups match four timetable slots of one subject gets 4 for it. The From clause
        ' flattens each group back into its members, all carrying the same count, and Distinct
        ' folds them into one row per ΑΜ, count and subject.
        Dim StudentChoicesAndClassesAndTimeTables_Grouped = (From StudentChoicesAndClassesAndTimeTable In StudentChoicesAndClassesAndTimeTables
                                                             Group By AM = StudentChoicesAndClassesAndTimeTable.StudentChoicesAndClasses.AM,
                                                                      Subject = StudentChoicesAndClassesAndTimeTable.TimeTable("Subject")
                                                             Into Group, Count()
                                                             From StudentTimeTable In Group
                                                             Select StudentTimeTable.StudentChoicesAndClasses.AM,
                                                                    ΠερίοδοιαναΕβδομάδα = Group.Count,
                                                                    Μάθημα = StudentTimeTable.TimeTable("Subject")).Distinct

        ' Only absences inside the picker range are taken. Both bounds are formatted as dates
        ' without a time of day, so the pickers' clock time plays no part in the comparison.
        Dim dbat_ = (From Absence In Absence_ Where Absence("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd") Select Absence)
        ' The absences are copied into a typed table so Subject can be normalised to match the
        ' timetable subjects and the rows can be joined by column name below.
        Dim dtAbsence_ = New DataTable
        dtAbsence_.Columns.Add("AbsenceID", System.Type.GetType("System.Int32"))
        dtAbsence_.Columns.Add("StudentID", System.Type.GetType("System.Int32"))
        dtAbsence_.Columns.Add("AbDate", System.Type.GetType("System.DateTime"))
        dtAbsence_.Columns.Add("TmSynd", System.Type.GetType("System.String"))
        dtAbsence_.Columns.Add("Subject", System.Type.GetType("System.String"))
        dtAbsence_.Columns.Add("Period", System.Type.GetType("System.Int32"))
        dtAbsence_.Columns.Add("Teacher", System.Type.GetType("System.String"))
        dtAbsence_.Columns.Add("Delay", System.Type.GetType("System.Int32"))
        dtAbsence_.Columns.Add("ExcusePermit", System.Type.GetType("System.Boolean"))
        dtAbsence_.Columns.Add("Uniform", System.Type.GetType("System.Boolean"))
        dtAbsence_.Columns.Add("Disturb", System.Type.GetType("System.Boolean"))
        dtAbsence_.Columns.Add("GoneToActivity", System.Type.GetType("System.Boolean"))

        For Each Absence In dbat_
            Dim dr = dtAbsence_.NewRow()
            dr("AbsenceID") = Absence("AbsenceID")
            dr("StudentID") = Absence("StudentID")
            dr("AbDate") = Absence("AbDate")
            dr("TmSynd") = Absence("TmSynd")
            dr("Subject") = UCase(frmSelectTeacher.RemoveDiacritics(Absence("Subject")))
            dr("Period") = Absence("Period")
            dr("Teacher") = Absence("Teacher")
            dr("Delay") = Absence("Delay")
            dr("ExcusePermit") = Absence("ExcusePermit")
            dr("Uniform") = Absence("Uniform")
            dr("Disturb") = Absence("Disturb")
            dr("GoneToActivity") = Absence("GoneToActivity")
            dtAbsence_.Rows.Add(dr)
        Next

        ' Joins each absence to its student and keeps only those that count. The ΑΜ AM_Kanenas is
        ' excluded; class mode keeps students of the class in Form_Text, and teacher mode keeps
        ' absences recorded by TeacherName. A Delay above Delay2Count always counts. A Delay of 0
        ' counts only when Uniform, Disturb and GoneToActivity are all false, and a Delay from 1
        ' up to the limit never counts. With a limit of 2, a Delay of 3 counts, a Delay of 2 does
        ' not, and a zero-delay absence with Uniform set does not.
        Dim AbsenceAndStudent = (From Absence In dtAbsence_ Join Students In Students_ On Absence("StudentID") Equals Students("StudentID")).
                                Where(Function(Item) Item.Students("AM") <> AM_Kanenas And IIf(chkClass.Checked, Item.Students("Class") = Form_Text, Item.Absence("Teacher") = TeacherName) And If(Item.Absence("Delay") > Delay2Count, True, If(Item.Absence("Delay") = 0, Not Item.Absence("Uniform") And Not Item.Absence("Disturb") And Not Item.Absence("GoneToActivity"), False)))

        ' Groups the counted absences by student and normalised subject, so the group size is the
        ' student's absence total for that subject. The same flatten-then-Distinct pattern as
        ' above leaves one row per group.
        Dim AbsenceTotals_Grouped = (From AbsenceAndStudentRow In AbsenceAndStudent
                                     Group By AM = AbsenceAndStudentRow.Students("AM"),
                                              LastName = AbsenceAndStudentRow.Students("LastName"),
                                              FirstName = AbsenceAndStudentRow.Students("FirstName"),
                                              [Class] = AbsenceAndStudentRow.Students("Class"),
                                              Subject = AbsenceAndStudentRow.Absence("Subject")
                                     Into Group, Count()
                                     From Absences In Group
                                     Select ΑΜ = Absences.Students("AM"),
                                            Επίθετο = Absences.Students("LastName"),
                                            Ονομα = Absences.Students("FirstName"),
                                            Τμήμα = Absences.Students("Class"),
                                            Μάθημα = Absences.Absence("Subject"),
                                            ΣύνολοΑπουσιών = Group.Count).Distinct

        ' Pairs each total with the student's weekly periods for the same subject and ΑΜ, so a
        ' total with no timetable match drops out here. The all option keeps every pair; the
        ' five-times option needs at least 5 times the periods, and otherwise at least 7 times are
        ' needed. With 3 periods a week that is 15 or 21 absences.
        Dim AbsenceTotals_Filtered = (From AbsenceTotals In AbsenceTotals_Grouped
                                      Join TmSyndCount In StudentChoicesAndClassesAndTimeTables_Grouped
                                      On AbsenceTotals.Μάθημα Equals TmSyndCount.Μάθημα And AbsenceTotals.ΑΜ Equals TmSyndCount.AM
                                      Select AbsenceTotals, TmSyndCount).
                                      Where(Function(Item) IIf(rbAll.Checked, True, IIf(rb5x.Checked, Item.AbsenceTotals.ΣύνολοΑπουσιών >= 5 * Item.TmSyndCount.ΠερίοδοιαναΕβδομάδα, Item.AbsenceTotals.ΣύνολοΑπουσιών >= 7 * Item.TmSyndCount.ΠερίοδοιαναΕβδομάδα)))

        ' Grouping by ΑΜ before the stable sort by surname and first name keeps each student's
        ' subject rows together, even when two students share a name, which the grouped print
        ' layout relies on. The limit is added as 7 times the weekly periods, for example 28 for 4
        ' periods.
        Dim AbsenceTotals2 = (From st In AbsenceTotals_Filtered
                              Group By ΑΜ = st.AbsenceTotals.ΑΜ Into Group
                              From Student In Group
                              Order By Student.AbsenceTotals.Επίθετο, Student.AbsenceTotals.Ονομα
                              Select ΑΜ = Student.AbsenceTotals.ΑΜ,
                                     Επίθετο = Student.AbsenceTotals.Επίθετο,
                                     Ονομα = Student.AbsenceTotals.Ονομα,
                                     Τμήμα = Student.AbsenceTotals.Τμήμα,
                                     Μάθημα = Student.AbsenceTotals.Μάθημα,
                                     ΣύνολοΑπουσιών = Student.AbsenceTotals.ΣύνολοΑπουσιών,
                                     ΠερίοδοιαναΕβδομάδα = Student.TmSyndCount.ΠερίοδοιαναΕβδομάδα,
                                     Όριο = 7 * Student.TmSyndCount.ΠερίοδοιαναΕβδομάδα).Distinct

        'Convert To Data Table
        dt = New DataTable

        ' The vbCrLf in these column names makes the headers wrap in the grid. The print handlers
        ' look cells up by these exact strings, so a rename must be made in every place at once.
        dt.Columns.Add("ΑΜ", System.Type.GetType("System.Int32"))
        dt.Columns.Add("Επίθετο", System.Type.GetType("System.String"))
        dt.Columns.Add("Ονομα", System.Type.GetType("System.String"))
        dt.Columns.Add("Τμήμα", System.Type.GetType("System.String"))
        dt.Columns.Add("Μάθημα", System.Type.GetType("System.String"))
        dt.Columns.Add("Σύνολο" & vbCrLf & "Απουσιών", System.Type.GetType("System.Int32"))
        dt.Columns.Add("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα", System.Type.GetType("System.Int32"))
        dt.Columns.Add("Όριο", System.Type.GetType("System.Int32"))

        For Each ABS In AbsenceTotals2
            Dim dr As DataRow
            dr = dt.NewRow()
            dr("ΑΜ") = ABS.ΑΜ
            dr("Επίθετο") = ABS.Επίθετο
            dr("Ονομα") = ABS.Ονομα
            dr("Τμήμα") = ABS.Τμήμα
            dr("Μάθημα") = ABS.Μάθημα
            dr("Σύνολο" & vbCrLf & "Απουσιών") = ABS.ΣύνολοΑπουσιών
            dr("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα") = ABS.ΠερίοδοιαναΕβδομάδα
            dr("Όριο") = ABS.Όριο
            dt.Rows.Add(dr)
        Next

        ' The subject list is the distinct subjects of the result, with the all-subjects entry
        ' inserted at position 0. FilterDgv recognises that entry by its index, not by its text.
        Dim dfilter = New DataTable
        dfilter = dt.DefaultView.ToTable(True, "Μάθημα")

        Dim drf As DataRow
        drf = dfilter.NewRow
        drf("Μάθημα") = "Όλα τα Μαθήματα"
        dfilter.Rows.InsertAt(drf, 0)

        ' The handler is detached while the list is rebound because binding raises
        ' SelectedIndexChanged while the grid still holds the previous table. The caller replaces
        ' that table only after this method returns.
        RemoveHandler cbSubject.SelectedIndexChanged, AddressOf cbSubject_SelectedIndexChanged

        cbSubject.DataSource = dfilter
        cbSubject.DisplayMember = "Μάθημα"

        AddHandler cbSubject.SelectedIndexChanged, AddressOf cbSubject_SelectedIndexChanged

        ' The student list is built the same way: the all-students entry sits at position 0 with
        ' an empty ΑΜ. Every other entry shows surname and first name and carries the ΑΜ as its
        ' value, which FilterDgv uses.
        dfilter = New DataTable
        dfilter.Columns.Add("FullName")
        dfilter.Columns.Add("ΑΜ")

        drf = dfilter.NewRow
        drf("FullName") = "Όλοι οι Μαθητές"
        dfilter.Rows.InsertAt(drf, 0)

        ' The distinct ΑΜ, surname and first name are taken from the result, in the result's name
        ' order.
        For Each Row In dt.DefaultView.ToTable(True, "ΑΜ", "Επίθετο", "Ονομα").Rows
            drf = dfilter.NewRow
            drf("FullName") = Row("Επίθετο") & " " & Row("Ονομα")
            drf("ΑΜ") = Row("ΑΜ")
            dfilter.Rows.Add(drf)
        Next

        RemoveHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged
        cbStudent.DataSource = dfilter
        cbStudent.DisplayMember = "FullName"
        cbStudent.ValueMember = "ΑΜ"
        AddHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged

        Return dt

    End Function
#End Region

#Region "Filter DataGridView1"
    Private Sub cbSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSubject.SelectedIndexChanged
        FilterDgv()
    End Sub
    Private Sub cbStudent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStudent.SelectedIndexChanged
        FilterDgv()
    End Sub
    ''' <summary>
    ''' Sets the row filter of the grid's table from both combo boxes, joined by AND. For each box,
    ''' index 0 (the inserted all entry) becomes a not-equal test against a fixed literal, -1
    ''' becomes an equal test against that literal, and any other index becomes an equal test with
    ''' the chosen value. Single quotes in a subject are doubled, as RowFilter syntax requires. A
    ''' chosen subject with all students gives, for example, Μάθημα='ΙΣΤΟΡΙΑ' AND
    ''' ΑΜ&lt;&gt;'1231323'.
    ''' </summary>
    Private Sub FilterDgv()
        Dim filterText As String
        If cbSubject.SelectedIndex = 0 Then filterText = "Μάθημα" & "<>'" & "A2Erd" & "'" _
        Else If cbSubject.SelectedIndex = -1 Then filterText = "Μάθημα" & "='" & "A2Erd" & "'" _
        Else filterText = "Μάθημα" & "='" & cbSubject.Text.Replace("'", "''") & "'"
        filterText += " AND "
        If cbStudent.SelectedIndex = 0 Then filterText += "ΑΜ<>'" & 1231323 & "'" _
        Else If cbStudent.SelectedIndex = -1 Then filterText += "ΑΜ" & "='" & 1231323 & "'" _
        Else filterText += "ΑΜ" & "='" & cbStudent.SelectedValue & "'"
        ' DataSource is typed Object, so defaultview and rowfilter are resolved late-bound at run
        ' time against the bound DataTable. This filter also decides which rows both print layouts
        ' see, since they walk the grid's rows.
        DataGridView1.DataSource.defaultview.rowfilter = filterText
    End Sub
#End Region

#Region "Print Document"
    'Print DataGridView1
    Private Sub cmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        PrintStudentTotals()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws one page of the flat layout; the PrintDocument calls it again for as long as
    ''' HasMorePages is set. Every page repeats the school header and the column band, but only page
    ''' 1 gets the title and the teacher or class line. Rows come from the grid in display order, so
    ''' the current filter applies, and PageNo and LastRec carry the position from one call to the
    ''' next.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As System.Object, e As PrintPageEventArgs)

        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontText As String = "Arial"
        Dim FontStyleNormal As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBoldUnderline As FontStyle = FontStyle.Bold + FontStyle.Underline
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim RightMargin As Single = 0

        ' Fonts and the StringFormat are made afresh for each page and passed to DisposeAll on
        ' each of the three ways out of this method.
        Dim Font12B As New Font(FontText, FontSize, FontStyleBold)
        Dim Font22BU As New Font(FontText, FontSize + 10, FontStyleBoldUnderline)
        Dim Font12BU As New Font(FontText, FontSize, FontStyleBoldUnderline)
        Dim Font12 As New Font(FontText, FontSize, FontStyleNormal)
        Dim Font9 As New Font(FontText, FontSize - 3, FontStyleNormal)
        Dim pBrush As Brush = Brushes.Black

        Dim SpaceNoLine As Integer = 1
        Dim Rec As RectangleF

        Dim sFormat As New System.Drawing.StringFormat(StringFormatFlags.LineLimit)
        sFormat.Trimming = StringTrimming.EllipsisCharacter
        sFormat.LineAlignment = StringAlignment.Center

        ' Without a Settings_ row nothing is drawn and HasMorePages stays unset, so the job ends
        ' after this empty page.
        Dim School_Year = (From Settings In Settings_ Select Settings!SchoolName, Settings!SchoolYear)
        If School_Year.Count = 0 Then
            DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        sFormat.Alignment = StringAlignment.Near
        ' School name and school year share the 30 units above the margin, each in half of the
        ' printable width: the name flush left and the year flush right.
        Rec = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, (e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString(School_Year(0).SchoolName, Font9, Brushes.Black, Rec, sFormat)
        LeftMargin += Rec.Width

        sFormat.Alignment = StringAlignment.Far
        Rec = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, (e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & School_Year(0).SchoolYear, Font9, Brushes.Black, Rec, sFormat)
        LeftMargin = e.MarginBounds.Left

        ' The first-page block uses 88 units: a 44-unit title, a 22-unit teacher or class line and
        ' a blank 22 below it.
        If PageNo = 1 Then
            sFormat.Alignment = StringAlignment.Center
            Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Σύνολα Απουσιών", Font22BU, Brushes.Black, Rec, sFormat)
            TopMargin += Rec.Height

            sFormat.Alignment = StringAlignment.Near
            Rec = New RectangleF(LeftMargin, TopMargin, 95, SpaceNoLine * 22)
            e.Graphics.DrawString(lblTeacherOrClass_Title.Text, Font12, Brushes.Black, Rec, sFormat)
            LeftMargin += Rec.Width

            Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 22)
            e.Graphics.DrawString(lblTeacherOrClass.Text, Font12B, Brushes.Black, Rec, sFormat)

            LeftMargin = e.MarginBounds.Left
            TopMargin += Rec.Height
            TopMargin += Rec.Height
        End If


        ' Each header cell is a gray 66-unit box with its label in a 22-unit strip starting 22
        ' below the top, so one-line labels sit in the middle third. The widths run 40, 50, 180,
        ' 180, 60, 280, 100 and 100, and Όριο takes the rest. On landscape A4 with 54-unit side
        ' margins, the printable width is 1169 − 108 = 1061, leaving 71.
        Rec = New RectangleF(LeftMargin, TopMargin, 40, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        sFormat.Alignment = StringAlignment.Center
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 40, SpaceNoLine * 22)
        e.Graphics.DrawString("A/A", Font12B, Brushes.White, Rec, sFormat)
        sFormat.Alignment = StringAlignment.Center
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 050, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 050, SpaceNoLine * 22)
        e.Graphics.DrawString("ΑΜ", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 180, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 180, SpaceNoLine * 22)
        e.Graphics.DrawString("Επίθετο", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 180, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 180, SpaceNoLine * 22)
        e.Graphics.DrawString("Όνομα", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 060, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 060, SpaceNoLine * 22)
        e.Graphics.DrawString("Τμήμα", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 280, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 280, SpaceNoLine * 22)
        e.Graphics.DrawString("Μάθημα", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 100, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 11, 100, SpaceNoLine * 66)
        e.Graphics.DrawString("Σύνολο" & vbCrLf & "Απουσιών", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, 100, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 4, 100, SpaceNoLine * 66)
        e.Graphics.DrawString("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin += Rec.Width

        Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        Rec = New RectangleF(LeftMargin, TopMargin + 22, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 66)
        e.Graphics.DrawString("Όριο", Font12B, Brushes.White, Rec, sFormat)

        LeftMargin = e.MarginBounds.Left

        ' This rectangle is used only for its 66-unit height, which moves the cursor below the
        ' header band.
        Rec = New RectangleF(LeftMargin, TopMargin, 30, SpaceNoLine * 66)

        TopMargin += Rec.Height

        ' Counter numbers the non-AM_Kanenas rows from the top of the grid on every page and
        ' doubles as the printed serial number; only rows past LastRec are drawn.
        Dim Counter As Integer = 0

        For Each DGR As DataGridViewRow In Me.DataGridView1.Rows
            If DGR.Cells("ΑΜ").Value <> AM_Kanenas Then
                Counter += 1
                If LastRec < Counter Then
                    sFormat.Alignment = StringAlignment.Far
                    Rec = New RectangleF(LeftMargin, TopMargin, 40, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(Counter, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 050, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("ΑΜ").Value, Font12, Brushes.Black, Rec, sFormat)
                    sFormat.Alignment = StringAlignment.Near


                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 180, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Επίθετο").Value, Font12, Brushes.Black, Rec, sFormat)
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 180, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Ονομα").Value, Font12, Brushes.Black, Rec, sFormat)
                    sFormat.Alignment = StringAlignment.Center

                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 060, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Τμήμα").Value, Font12, Brushes.Black, Rec, sFormat)
                    sFormat.Alignment = StringAlignment.Near

                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 280, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Μάθημα").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 100, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 100, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Όριο").Value, Font12, Brushes.Black, Rec, sFormat)

                    LeftMargin = e.MarginBounds.Left
                    TopMargin += Rec.Height
                End If

                ' This check runs after every row, including skipped rows, which do not move the
                ' cursor. The page is closed once the cursor passes 40 units above the bottom
                ' margin, so no row starts lower than that. On landscape A4 with margins of 50 and
                ' 80, the bottom is 827 − 80 = 747 and the break comes past 707.
                If TopMargin > e.MarginBounds.Bottom - 40 Then

                    sFormat.Alignment = StringAlignment.Near
                    Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 20, 600, SpaceNoLine * 22)
                    ' The footer lines run from 20 above the bottom margin to 20 below it, inside
                    ' the 80-unit bottom margin set by the print entry points. The first line
                    ' states which threshold option produced the list.
                    If rbAll.Checked Then e.Graphics.DrawString("*Εμφανίζονται οι μαθητές ανεξάρτητα από τις απουσίες τους.", Font9, Brushes.Black, Rec, sFormat) _
                        Else If rb5x.Checked Then e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 5πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat) _
                        Else e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 7πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Far
                    Rec = New RectangleF(e.MarginBounds.Right - 40, e.MarginBounds.Bottom - 10, 40, SpaceNoLine * 22)
                    e.Graphics.DrawString(PageNo, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Near
                    Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom, 600, SpaceNoLine * 22)
                    e.Graphics.DrawString("**Εμφανίζονται πληροφορίες για το μάθημα: " & cbSubject.Text, Font9, Brushes.Black, Rec, sFormat)

                    If chkClass.Checked Then
                        sFormat.Alignment = StringAlignment.Near
                        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom + 20, 600, SpaceNoLine * 22)
                        e.Graphics.DrawString("***Εμφανίζονται πληροφορίες για το μαθητή: " & cbStudent.Text, Font9, Brushes.Black, Rec, sFormat)
                    End If

                    ' Recording Counter in LastRec is what lets the next call resume, because the
                    ' rows drawn so far are skipped there.
                    e.HasMorePages = True

                    PageNo += 1
                    LastRec = Counter

                    DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
                    Exit Sub
                End If
            End If
        Next

        ' When the loop runs out, the footer goes on the last page and HasMorePages is left unset,
        ' which ends the job.
        sFormat.Alignment = StringAlignment.Near
        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 20, 600, SpaceNoLine * 22)
        If rbAll.Checked Then e.Graphics.DrawString("*Εμφανίζονται οι μαθητές ανεξάρτητα από τις απουσίες τους.", Font9, Brushes.Black, Rec, sFormat) _
        Else If rb5x.Checked Then e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 5πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat) _
        Else e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 7πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat)

        sFormat.Alignment = StringAlignment.Far
        Rec = New RectangleF(e.MarginBounds.Right - 40, e.MarginBounds.Bottom - 10, 40, SpaceNoLine * 22)
        e.Graphics.DrawString(PageNo, Font12, Brushes.Black, Rec, sFormat)

        sFormat.Alignment = StringAlignment.Near
        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom, 600, SpaceNoLine * 22)
        e.Graphics.DrawString("**Εμφανίζονται πληροφορίες για το μάθημα: " & cbSubject.Text, Font9, Brushes.Black, Rec, sFormat)

        If chkClass.Checked Then
            sFormat.Alignment = StringAlignment.Near
            Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom + 20, 600, SpaceNoLine * 22)
            e.Graphics.DrawString("***Εμφανίζονται πληροφορίες για το μαθητή: " & cbStudent.Text, Font9, Brushes.Black, Rec, sFormat)
        End If

        DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
    End Sub
    ''' <summary>
    ''' Resets the page state before each print or preview run of a document.
    ''' </summary>
    Private Sub ResetPrintState(ByVal sender As Object, ByVal e As PrintEventArgs)
        ' The PrintPage handlers advance these fields. Without this reset, a preview followed by
        ' printing from the preview runs the document again starting past the last row and draws
        ' no rows.
        PageNo = 1
        LastRec = 0
        AA = 0
    End Sub
    ''' <summary>
    ''' Prints the flat layout on landscape A4 where the printer offers it. Confirming the print
    ''' dialog prints straight away; any other result, cancelling included, opens a print preview of
    ''' the same document instead.
    ''' </summary>
    Public Sub PrintStudentTotals()

        PageNo = 1
        LastRec = 0

        Dim ppd2 As New PrintDocument
        AddHandler ppd2.PrintPage, AddressOf PrintDocument2_PrintPage
        AddHandler ppd2.BeginPrint, AddressOf ResetPrintState

        Dim pprint As New PrintDialog
        ppd2.DefaultPageSettings.Landscape = True

        ' The first A4 entry in the printer's paper list is taken; if there is none, the printer's
        ' default paper stays.
        Dim LastPaper As Integer = ppd2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
        For PaperIndex = 0 To LastPaper
            If ppd2.DefaultPageSettings.PrinterSettings.PaperSizes(PaperIndex).Kind = PaperKind.A4 Then
                ppd2.DefaultPageSettings.PaperSize = ppd2.DefaultPageSettings.PrinterSettings.PaperSizes(PaperIndex)
                Exit For
            End If
        Next

        ' PageSettings margins are in hundredths of an inch, so these are 0.54 inch at the sides,
        ' 0.5 at the top and 0.8 at the bottom. The bottom margin leaves room for the footer lines
        ' drawn below it.
        ppd2.DefaultPageSettings.Margins.Left = 54
        ppd2.DefaultPageSettings.Margins.Right = 54
        ppd2.DefaultPageSettings.Margins.Top = 50
        ppd2.DefaultPageSettings.Margins.Bottom = 80

        pprint.Document = ppd2
        Select Case pprint.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                ppd2.Print()
            Case Else
                Dim ppv As New PrintPreviewDialog
                ppv.Document = ppd2
                ppv.ShowDialog()

        End Select

    End Sub

    Private Sub cmdPrint2_Click(sender As Object, e As EventArgs) Handles cmdPrint2.Click
        Me.Cursor = Cursors.WaitCursor
        PrintStudentTotals2()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Draws one page of the grouped layout, which gives each student a block. The block has a
    ''' heading row with a serial number, ΑΜ and full name and small column titles, then one line
    ''' per subject with total, weekly periods, limit and a five- or seven-times mark. A student's
    ''' rows are recognised as consecutive grid rows with the same ΑΜ and name. A whole block moves
    ''' to the next page when it does not fit, and PageNo, LastRec and AA carry the position between
    ''' calls.
    ''' </summary>
    Public Sub PrintDocument3_PrintPage(ByVal sender As System.Object, e As PrintPageEventArgs)

        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12
        Dim FontText As String = "Arial"
        Dim FontStyleNormal As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBoldUnderline As FontStyle = FontStyle.Bold + FontStyle.Underline
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim RightMargin As Single = 0

        Dim Font12B As New Font(FontText, FontSize, FontStyleBold)
        Dim Font22BU As New Font(FontText, FontSize + 10, FontStyleBoldUnderline)
        Dim Font12BU As New Font(FontText, FontSize, FontStyleBoldUnderline)
        Dim Font12 As New Font(FontText, FontSize, FontStyleNormal)
        Dim Font9 As New Font(FontText, FontSize - 3, FontStyleNormal)
        Dim pBrush As Brush = Brushes.Black

        Dim SpaceNoLine As Integer = 1
        Dim Rec As RectangleF

        Dim sFormat As New System.Drawing.StringFormat(StringFormatFlags.LineLimit)
        sFormat.Trimming = StringTrimming.EllipsisCharacter
        sFormat.LineAlignment = StringAlignment.Center

        Dim School_Year = (From Settings In Settings_ Select Settings!SchoolName, Settings!SchoolYear)
        If School_Year.Count = 0 Then
            DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", vbInformation, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        sFormat.Alignment = StringAlignment.Near
        Rec = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, (e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString(School_Year(0).SchoolName, Font9, Brushes.Black, Rec, sFormat)
        LeftMargin += Rec.Width

        sFormat.Alignment = StringAlignment.Far
        Rec = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, (e.MarginBounds.Width / 2), 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & School_Year(0).SchoolYear, Font9, Brushes.Black, Rec, sFormat)
        LeftMargin = e.MarginBounds.Left

        If PageNo = 1 Then
            sFormat.Alignment = StringAlignment.Center
            Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("ΚΑΤΑΣΤΑΣΗ ΑΠΟΥΣΙΩΝ κατά ΜΑΘΗΜΑ", Font22BU, Brushes.Black, Rec, sFormat)
            TopMargin += Rec.Height

            sFormat.Alignment = StringAlignment.Near
            Rec = New RectangleF(LeftMargin, TopMargin, 95, SpaceNoLine * 22)
            e.Graphics.DrawString(lblTeacherOrClass_Title.Text, Font12, Brushes.Black, Rec, sFormat)
            LeftMargin += Rec.Width

            Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 22)
            e.Graphics.DrawString(lblTeacherOrClass.Text, Font12B, Brushes.Black, Rec, sFormat)

            LeftMargin = e.MarginBounds.Left
            TopMargin += Rec.Height
            TopMargin += Rec.Height
        End If

        Rec = New RectangleF(LeftMargin, TopMargin, 40, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        sFormat.Alignment = StringAlignment.Center
        Rec = New RectangleF(LeftMargin, TopMargin + 22, 40, SpaceNoLine * 22)
        e.Graphics.DrawString("A/A", Font12B, Brushes.White, Rec, sFormat)
        sFormat.Alignment = StringAlignment.Center
        LeftMargin += Rec.Width

        ' The name header spans 350 units, and its label is centred over the whole 66-unit band.
        Rec = New RectangleF(LeftMargin, TopMargin, 350, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        e.Graphics.DrawString("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", Font12B, Brushes.White, Rec, sFormat)

        ' Subject lines and the ΜΑΘΗΜΑ strip start 110 units from the left margin, inside the name
        ' column, so they read as indented under each student's name.
        Dim LeftMarginSub As Integer = 110 + e.MarginBounds.Left ' For Subject

        LeftMargin += Rec.Width
        Rec = New RectangleF(LeftMarginSub, TopMargin + 44, 280, SpaceNoLine * 22)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        e.Graphics.DrawString("ΜΑΘΗΜΑ", Font12B, Brushes.White, Rec, sFormat)

        ' ΑΠΟΥΣΙΕΣ covers the rest of the width. Orientation is left at the printer default here,
        ' so on portrait A4 (827 − 108 = 719 wide) the subject lines of 110 + 280 + three 90s
        ' leave 59 for the mark column.
        Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 66)
        e.Graphics.FillRectangle(Brushes.Gray, Rec)
        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
        e.Graphics.DrawString("ΑΠΟΥΣΙΕΣ", Font12B, Brushes.White, Rec, sFormat)
        LeftMargin = e.MarginBounds.Left

        LeftMargin = e.MarginBounds.Left

        Rec = New RectangleF(LeftMargin, TopMargin, 30, SpaceNoLine * 66)

        TopMargin += Rec.Height

        Dim Counter As Integer = 0
        ' Key of the student whose block is open; a row with a different key starts a new block.
        ' It is Nothing at the start of every page, so the first row drawn on a page always begins
        ' with a heading.
        Dim FullNameTemp As String = Nothing

        For Each DGR As DataGridViewRow In Me.DataGridView1.Rows
            If DGR.Cells("ΑΜ").Value <> AM_Kanenas Then
                Dim FullName As String = DGR.Cells("ΑΜ").Value & " " & DGR.Cells("Επίθετο").Value & " " & DGR.Cells("Ονομα").Value
                Counter += 1
                ' Rows up to LastRec were drawn on earlier pages and are only counted here.
                If LastRec < Counter Then
                    If FullName <> FullNameTemp Then
                        Dim filterText As String

                        ' DataTable.Select searches the whole table and ignores the view's
                        ' RowFilter, so the subject condition is rebuilt here to count the same
                        ' rows the grid shows. The student selector needs no condition, since it
                        ' too filters by ΑΜ.
                        If cbSubject.SelectedIndex > 0 Then
                            filterText = "ΑΜ" & " = " & DGR.Cells("ΑΜ").Value & " AND " & "Μάθημα" & "= '" & cbSubject.Text.Replace("'", "''") & "'"
                        Else
                            filterText = "ΑΜ" & " = " & DGR.Cells("ΑΜ").Value
                        End If

                        Dim drs2 As DataRow()
                        drs2 = DataGridView1.DataSource.Select(filterText)

                        ' The block needs one 22-unit line per subject plus its heading. If it
                        ' would reach past 40 above the bottom margin, Counter is stepped back so
                        ' this row is not treated as printed, and control jumps to the footer.
                        ' With the break at 1049, for example, a student with 3 subjects needs 88
                        ' units and, at a cursor of 980, moves to the next page.
                        If (drs2.Count + 1) * 22 + TopMargin > e.MarginBounds.Bottom - 40 Then Counter -= 1 : GoTo PageFooter

                        ' The serial is raised only once the block is known to fit, so a moved
                        ' block gets its number on the page where it is drawn.
                        AA += 1

                        sFormat.Alignment = StringAlignment.Far
                        Rec = New RectangleF(LeftMargin, TopMargin, 40, SpaceNoLine * 22)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        e.Graphics.DrawString(AA, Font12, Brushes.Black, Rec, sFormat)

                        ' RecA outlines the serial and name columns down the full block height, so
                        ' they read as merged cells beside the subject lines.
                        Dim RecA = New RectangleF(LeftMargin, TopMargin, 40, SpaceNoLine * ((drs2.Count + 1) * 22))
                        e.Graphics.DrawRectangle(Pens.Black, RecA.Left, RecA.Top, RecA.Width, RecA.Height)

                        sFormat.Alignment = StringAlignment.Near
                        LeftMargin = LeftMargin + Rec.Width
                        Rec = New RectangleF(LeftMargin, TopMargin, 350, SpaceNoLine * 22)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        e.Graphics.DrawString(FullName, Font12B, Brushes.Black, Rec, sFormat)

                        RecA = New RectangleF(LeftMargin, TopMargin, 350, SpaceNoLine * ((drs2.Count + 1) * 22))

                        e.Graphics.DrawRectangle(Pens.Black, RecA.Left, RecA.Top, RecA.Width, RecA.Height)

                        sFormat.Alignment = StringAlignment.Center
                        LeftMargin = LeftMargin + Rec.Width
                        Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                        e.Graphics.FillRectangle(Brushes.Gray, Rec)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        ' The heading row's gray cells title the subject-line columns, with x7
                        ' heading the mark column.
                        e.Graphics.DrawString("Σύν", Font12B, Brushes.White, Rec, sFormat)

                        sFormat.Alignment = StringAlignment.Center
                        LeftMargin = LeftMargin + Rec.Width
                        Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                        e.Graphics.FillRectangle(Brushes.Gray, Rec)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        e.Graphics.DrawString("Περ", Font12B, Brushes.White, Rec, sFormat)

                        sFormat.Alignment = StringAlignment.Center
                        LeftMargin = LeftMargin + Rec.Width
                        Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                        e.Graphics.FillRectangle(Brushes.Gray, Rec)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        e.Graphics.DrawString("Όριο", Font12B, Brushes.White, Rec, sFormat)

                        sFormat.Alignment = StringAlignment.Center
                        LeftMargin = LeftMargin + Rec.Width
                        Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 22)
                        e.Graphics.FillRectangle(Brushes.Gray, Rec)
                        e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                        e.Graphics.DrawString("x7", Font12B, Brushes.White, Rec, sFormat)

                        TopMargin += Rec.Height
                    End If
                    ' The key is recorded after every drawn row, so the next row with the same key
                    ' joins the open block without a new heading.
                    FullNameTemp = FullName

                    sFormat.Alignment = StringAlignment.Near
                    ' Subject lines always start 110 units in, whether or not a heading was just
                    ' drawn.
                    LeftMargin = 110 + e.MarginBounds.Left
                    Rec = New RectangleF(LeftMargin, TopMargin, 280, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Μάθημα").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, 90, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    e.Graphics.DrawString(DGR.Cells("Όριο").Value, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Center
                    LeftMargin = LeftMargin + Rec.Width
                    Rec = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, SpaceNoLine * 22)
                    e.Graphics.DrawRectangle(Pens.Black, Rec.Left, Rec.Top, Rec.Width, Rec.Height)
                    ' The mark compares the total with the weekly periods p: at least 5p and under
                    ' 7p gives x5, at least 7p gives x7, and under 5p gives nothing. With p = 3,
                    ' 16 absences give x5, 21 give x7 and 14 give none.
                    e.Graphics.DrawString(If((DGR.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value >= 5 * DGR.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value And (DGR.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value < 7 * DGR.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value)), "x5", If(DGR.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value >= 7 * DGR.Cells("Περίοδοι" & vbCrLf & "ανα" & vbCrLf & "Εβδομάδα").Value, "x7", "")), Font12B, Brushes.Black, Rec, sFormat)

                    LeftMargin = e.MarginBounds.Left
                    TopMargin += Rec.Height
                End If

                ' Besides this overflow check, the footer is reached by the jump from the block
                ' fit test; otherwise the loop moves on to the next row.
                If TopMargin > e.MarginBounds.Bottom - 40 Then
PageFooter:

                    sFormat.Alignment = StringAlignment.Near
                    Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 20, 600, SpaceNoLine * 22)
                    If rbAll.Checked Then e.Graphics.DrawString("*Εμφανίζονται οι μαθητές ανεξάρτητα από τις απουσίες τους.", Font9, Brushes.Black, Rec, sFormat) _
                        Else If rb5x.Checked Then e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 5πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat) _
                        Else e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 7πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Far
                    Rec = New RectangleF(e.MarginBounds.Right - 40, e.MarginBounds.Bottom - 10, 40, SpaceNoLine * 22)
                    e.Graphics.DrawString(PageNo, Font12, Brushes.Black, Rec, sFormat)

                    sFormat.Alignment = StringAlignment.Near
                    Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom, 600, SpaceNoLine * 22)
                    e.Graphics.DrawString("**Εμφανίζονται πληροφορίες για το μάθημα: " & cbSubject.Text, Font9, Brushes.Black, Rec, sFormat)

                    If chkClass.Checked Then
                        sFormat.Alignment = StringAlignment.Near
                        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom + 20, 600, SpaceNoLine * 22)
                        e.Graphics.DrawString("***Εμφανίζονται πληροφορίες για το μαθητή: " & cbStudent.Text, Font9, Brushes.Black, Rec, sFormat)
                    End If

                    e.HasMorePages = True

                    PageNo += 1
                    ' After a jump, Counter was stepped back, so LastRec ends just before the
                    ' student who did not fit. If rows 1 to 12 were drawn and row 13 opened the
                    ' block, LastRec is 12, and the next page begins with row 13 and a fresh
                    ' heading.
                    LastRec = Counter

                    DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
                    Exit Sub

                Else
                    Continue For
                End If
            End If
        Next

        ' Last-page footer: HasMorePages stays unset and the job ends.
        sFormat.Alignment = StringAlignment.Near
        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom - 20, 600, SpaceNoLine * 22)
        If rbAll.Checked Then e.Graphics.DrawString("*Εμφανίζονται οι μαθητές ανεξάρτητα από τις απουσίες τους.", Font9, Brushes.Black, Rec, sFormat) _
        Else If rb5x.Checked Then e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 5πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat) _
        Else e.Graphics.DrawString("*Εμφανίζονται μόνο οι μαθητές με 7πλάσιο αριθμό απουσιών.", Font9, Brushes.Black, Rec, sFormat)

        sFormat.Alignment = StringAlignment.Far
        Rec = New RectangleF(e.MarginBounds.Right - 40, e.MarginBounds.Bottom - 10, 40, SpaceNoLine * 22)
        e.Graphics.DrawString(PageNo, Font12, Brushes.Black, Rec, sFormat)

        sFormat.Alignment = StringAlignment.Near
        Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom, 600, SpaceNoLine * 22)
        e.Graphics.DrawString("**Εμφανίζονται πληροφορίες για το μάθημα: " & cbSubject.Text, Font9, Brushes.Black, Rec, sFormat)

        If chkClass.Checked Then
            sFormat.Alignment = StringAlignment.Near
            Rec = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Bottom + 20, 600, SpaceNoLine * 22)
            e.Graphics.DrawString("***Εμφανίζονται πληροφορίες για το μαθητή: " & cbStudent.Text, Font9, Brushes.Black, Rec, sFormat)
        End If

        DisposeAll(sFormat, Font12B, Font22BU, Font12BU, Font12, Font9)
    End Sub
    ''' <summary>
    ''' Prints the grouped layout on A4 where the printer offers it. With Tag set to "Print All",
    ''' confirming the dialog prints one separate job per class, while cancelling previews only the
    ''' first class. Any other Tag prints or previews the grid as it stands; an unset Tag compares
    ''' as an empty string, so it counts as not Print All.
    ''' </summary>
    Public Sub PrintStudentTotals2()
        PageNo = 1
        LastRec = 0
        AA = 0

        Dim ppd2 As New PrintDocument
        AddHandler ppd2.PrintPage, AddressOf PrintDocument3_PrintPage
        AddHandler ppd2.BeginPrint, AddressOf ResetPrintState

        Dim pprint As New PrintDialog

        Dim LastPaper As Integer = ppd2.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
        For PaperIndex = 0 To LastPaper
            If ppd2.DefaultPageSettings.PrinterSettings.PaperSizes(PaperIndex).Kind = PaperKind.A4 Then
                ppd2.DefaultPageSettings.PaperSize = ppd2.DefaultPageSettings.PrinterSettings.PaperSizes(PaperIndex)
                Exit For
            End If
        Next

        ppd2.DefaultPageSettings.Margins.Left = 54
        ppd2.DefaultPageSettings.Margins.Right = 54
        ppd2.DefaultPageSettings.Margins.Top = 50
        ppd2.DefaultPageSettings.Margins.Bottom = 80
        pprint.Document = ppd2
        Select Case pprint.ShowDialog()
            Case Windows.Forms.DialogResult.OK
                ' Class names come from students that have at least one StudentChoices_ row and a
                ' non-empty Class, sorted and made distinct.
                If Me.Tag = "Print All" Then
                    Dim StudentChoicesAndClassesAndTimeTables = (From Students In Students_
                                    Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID")
                                    Select Students,
                                           StudentChoices).
                                    Where(Function(Item) Item.Students("Class").ToString.Length > 0)
                    Dim Classes = (From StudentChoicesAndClassesAndTimeTable In StudentChoicesAndClassesAndTimeTables
                                   Order By StudentChoicesAndClassesAndTimeTable.Students("Class")
                                 Select StudentChoicesAndClassesAndTimeTable.Students("Class")).Distinct

                    For Each ClassName In Classes

                        ' The class name reaches SelectTotals only through this label, which
                        ' SelectTotals reads only while chkClass is checked, so this loop relies
                        ' on class mode being on. LoadFormTotals then rebinds the grid that
                        ' PrintDocument3_PrintPage walks.
                        lblTeacherOrClass.Text = ClassName
                        LoadFormTotals()

                        ' Each Print call is a separate run starting from page 1; the BeginPrint
                        ' handler resets the same fields again.
                        PageNo = 1
                        LastRec = 0
                        AA = 0

                        ppd2.Print()
                    Next

                Else
                    ppd2.Print()
                End If
            Case Else

                If Me.Tag = "Print All" Then
                    Dim StudentChoicesAndClassesAndTimeTables = (From Students In Students_
                                    Join StudentChoices In StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID")
                                    Select Students,
                                           StudentChoices).
                                    Where(Function(Item) Item.Students("Class").ToString.Length > 0)

                    Dim Classes = (From StudentChoicesAndClassesAndTimeTable In StudentChoicesAndClassesAndTimeTables
                                   Order By StudentChoicesAndClassesAndTimeTable.Students("Class")
                                 Select StudentChoicesAndClassesAndTimeTable.Students("Class")).Distinct

                    ' When no class qualifies, no preview opens at all.
                    If Classes.Count > 0 Then
                        lblTeacherOrClass.Text = Classes(0)
                        LoadFormTotals()

                        Dim ppv As New PrintPreviewDialog
                        ppv.Document = ppd2
                        ppv.ShowDialog()
                    End If

                Else
                    Dim ppv As New PrintPreviewDialog
                    ppv.Document = ppd2
                    ppv.ShowDialog()
                End If

        End Select


    End Sub

    ''' <summary>
    ''' A change to either date recalculates the totals over the new range.
    ''' </summary>
    Private Sub dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged, dtpFrom.ValueChanged
        LoadFormTotals()
    End Sub
#End Region

End Class
