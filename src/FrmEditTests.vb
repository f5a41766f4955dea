' Lets a teacher browse, delete, grade, export and print declared tests, reading them from the
' in-memory tblDeclareTest_ table and showing them in dgvEditTests. Load sets the date pickers
' and, going by the user's userPrivilages value, reveals extra filters. Every filter control's
' change handler funnels into LoaddgvEditTests, which rebuilds a fresh DataTable in one of four
' modes: cbShowAllTeachers, cbShowTestsByDate and cbShowTestsByClass are checked in that order,
' and the teacher's own tests are the fallback. The three mode checkboxes uncheck each other, so
' at most one is active, and they hide the delete and grade buttons outside own-tests mode.
' Printing reads the rows back from the grid and pages through them with the PageNo and LastRec
' fields, which PrintTests resets before each run.
Imports System.Drawing.Printing

Public Class FrmEditTests

    ''' <summary>
    ''' 1-based number of the page being printed; only page 1 draws the report title block, and both
    ''' PrintTests and the BeginPrint handler set it back to 1.
    ''' </summary>
    Dim PageNo As Integer = 1
    ''' <summary>
    ''' Count of grid rows already printed on earlier pages; PrintDocument2_PrintPage skips rows
    ''' numbered up to this value, so if page 1 ends after row 18, page 2 starts drawing at row 19.
    ''' </summary>
    Dim LastRec As Integer = 0

    Private Sub FrmEditTests_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The pickers are compared as date text only, so a value with another time on the same day
        ' is left alone. The handler is detached while the value is set, because otherwise
        ' ValueChanged would rebuild the grid before the rest of Load has run.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
            dtpFrom.Value = GetDateTimeFromSQLServer()
            AddHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
        End If

        ' Only the first Settings row is read; a DBNull value in the column leaves the flag False.
        Dim sqlstring As String = "SELECT tstViewAllNotReturned FROM Settings"
        Dim dt As DataTable = RunSqlAccessR(sqlstring)
        Dim tstViewAllNotReturned As Boolean = False
        If Not IsDBNull(dt.Rows(0)("tstViewAllNotReturned")) Then tstViewAllNotReturned = dt.Rows(0)("tstViewAllNotReturned")

        ' When the flag is set, From moves back to the teacher's earliest test date so all of that
        ' teacher's tests fall inside the range; with no tests Min gives Nothing and the server
        ' date is used.
        If tstViewAllNotReturned Then

            Dim vdMin = (From tblDeclareTest In tblDeclareTest_
                         Where tblDeclareTest("tstTeacher") = TeacherName
                         Select tblDeclareTest("tstTestDate")).Min

            RemoveHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged
            dtpFrom.Value = If(IsNothing(vdMin), GetDateTimeFromSQLServer(), vdMin)
            AddHandler dtpFrom.ValueChanged, AddressOf Dtp_ValueChanged


        End If

        ' To becomes the teacher's latest test date, or the server date when there is none. Unlike
        ' the From changes above, the ValueChanged handler stays attached here, so a changed value
        ' reloads the grid.
        Dim vdMax = (From tblDeclareTest In tblDeclareTest_
                     Where tblDeclareTest("tstTeacher") = TeacherName
                     Select tblDeclareTest("tstTestDate")).Max
        dtpTo.Value = If(IsNothing(vdMax), GetDateTimeFromSQLServer(), vdMax)

        ' Επιλογή Διαγωνισμάτων για έναν Καθηγητή
        Dim vUserPrivilages = (From tblUsers In tblUsers_
                               Where tblUsers("xGUID") = My.Settings.xGUID
                               Select tblUsers("userPrivilages")
                               )

        ' A lower userPrivilages value unlocks more controls: 4 or below adds the subject,
        ' all-teachers and by-date filters, and 2 or below also the by-class filter. The grid is
        ' moved down and shortened each time to make room (top 103, then 160).
        If vUserPrivilages(0) <= 4 Then

            cbShowAllTeachers.Visible = True

            cmbSubject.Visible = True
            cmbSubject.Enabled = False

            ' The delete and grade buttons are shown only while none of the broad modes is
            ' checked; the checkbox handlers keep this rule afterwards.
            cmdDeleteTest.Visible = Not cbShowAllTeachers.Checked
            cmdAddGrades.Visible = Not cbShowAllTeachers.Checked

            cbShowTestsByDate.Visible = True
            dtpTestDate.Visible = True
            If dtpTestDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
                RemoveHandler dtpTestDate.ValueChanged, AddressOf DtpTestDate_ValueChanged
                dtpTestDate.Value = GetDateTimeFromSQLServer()
                AddHandler dtpTestDate.ValueChanged, AddressOf DtpTestDate_ValueChanged
            End If
            dgvEditTests.Top = 103
            dgvEditTests.Height = 275

            ' This branch has no explicit grid load. Binding a non-empty subject list selects its
            ' first item and raises SelectedIndexChanged, and LoadcmbTmhmata sets SelectedIndex to
            ' 0; both handlers call LoaddgvEditTests.
            LoadcmbSubject()

            If vUserPrivilages(0) <= 2 Then
                cbShowTestsByClass.Visible = True
                chkShowOnlyNoTest.Visible = True

                cmbClasses.Visible = True
                cmbClasses.Enabled = False

                dgvEditTests.Top = 160
                dgvEditTests.Height = 228

                LoadcmbTmhmata()
            End If

        Else
            ' Users above level 4 only ever see their own tests, so the grid is loaded directly.
            LoaddgvEditTests()
        End If

        SetSelect(Me)

    End Sub

    ''' <summary>
    ''' Fills cmbClasses with a leading all-classes entry, followed by the distinct, sorted,
    ''' non-empty Class values of students whose AM text is no longer than AM_Length.
    ''' LoaddgvEditTests relies on index 0 being that all-classes entry.
    ''' </summary>
    Private Sub LoadcmbTmhmata()

        Dim vclass = (From Students In Students_
            Where Students("AM").ToString.Length <= AM_Length And Students("Class").ToString <> ""
            Order By Students("Class")
            Select Students("Class")).Distinct

        cmbClasses.Items.Add("Όλα τα τμήματα")
        For Each cls In vclass
            cmbClasses.Items.Add(cls)
        Next
        ' Moving from no selection to index 0 raises SelectedIndexChanged, which loads the grid in
        ' by-class terms.
        cmbClasses.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Binds cmbSubject to the distinct, sorted, non-empty subjects of TimeTable_. Its text is the
    ''' subject filter of the all-teachers mode only.
    ''' </summary>
    Private Sub LoadcmbSubject()

        Dim vSubject = (From TimeTable In TimeTable_
                     Where TimeTable("Subject") <> ""
                     Order By TimeTable("Subject")
                     Select TimeTable("Subject")).Distinct

        cmbSubject.DataSource = vSubject.ToList

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from tblDeclareTest_ on every filter change. Each mode copies its query
    ''' results into a new DataTable with typed columns, so the grid gets readable Greek headers and
    ''' true DateTime columns that honour the date formats set after binding.
    ''' </summary>
    Private Sub LoaddgvEditTests()

        Me.Cursor = Cursors.WaitCursor
        ' Clearing the source first drops the previous mode's columns;
        ' DgvEditTests_DataSourceChanged sees no rows then and does nothing.
        dgvEditTests.DataSource = Nothing

        ' All-teachers mode lists every teacher's tests for the chosen subject between From and
        ' To, by test date. The bounds are passed as yyyy/MM/dd text, so only the date part of
        ' each picker counts.
        If cbShowAllTeachers.Checked Then

            Dim vDeclareTest = (From tblDeclareTest In tblDeclareTest_
                                   Where tblDeclareTest("tstSubject") = cmbSubject.Text _
                                   And tblDeclareTest("tstTestDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") _
                                   And tblDeclareTest("tstTestDate") <= dtpTo.Value.ToString("yyyy/MM/dd")
                               Order By tblDeclareTest("tstTestDate")
                               Select New With {
                                           .DeclareTestID = tblDeclareTest("DeclareTestID"),
                                           .Μάθημα = tblDeclareTest("tstSubject"),
                                           .ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"),
                                           .Περίοδος = tblDeclareTest("tstPeriod"),
                                           .ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"),
                                           .ΗμΔήλωσης = tblDeclareTest("tstDecDate"),
                                           .Καθηγητής = tblDeclareTest("tstTeacher"),
                                           .tstWarned = tblDeclareTest("tstWarned"),
                                           .tstActWarned = tblDeclareTest("tstActWarned"),
                                           .TestType = tblDeclareTest("TestType")
                                       }).ToList

            ' These column names must match the ones the styling lines, the delete handler and
            ' PrintDocument2_PrintPage look up by name.
            Dim dataTable = New DataTable
            dataTable.Columns.Add("DeclareTestID", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Μάθημα", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Διαγωνίσματος", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Δήλωσης", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            dataTable.Columns.Add("Άλλο Διαγώνισμα/Εκδήλωση", Type.GetType("System.String"))
            dataTable.Columns.Add("Τύπος", Type.GetType("System.String"))

            For Each tblDeclareTest In vDeclareTest

                Dim row = dataTable.NewRow()
                row("DeclareTestID") = tblDeclareTest.DeclareTestID
                row("Μάθημα") = tblDeclareTest.Μάθημα
                row("Ημ. Διαγωνίσματος") = tblDeclareTest.ΗμΔιαγωνίσματος
                row("Περίοδος") = tblDeclareTest.Περίοδος
                row("Τμήμα/Συνδιδασκαλία") = tblDeclareTest.ΤμήμαΣυνδιδασκαλία
                row("Ημ. Δήλωσης") = tblDeclareTest.ΗμΔήλωσης
                row("Καθηγητής") = tblDeclareTest.Καθηγητής
                ' Two flags become one text: tstWarned True and tstActWarned False gives Ναι/Όχι.
                row("Άλλο Διαγώνισμα/Εκδήλωση") = (If(tblDeclareTest.tstWarned, "Ναι", "Όχι") & "/" & If(tblDeclareTest.tstActWarned, "Ναι", "Όχι"))
                ' TestType 1 shows 45 minutes and 2 shows 20 minutes; any other value falls
                ' through to 90 minutes.
                row("Τύπος") = If(tblDeclareTest.TestType = 1, "45 Λεπτά", If(tblDeclareTest.TestType = 2, "20 Λεπτά", "90 Λεπτά"))
                dataTable.Rows.Add(row)

            Next

            dgvEditTests.DataSource = dataTable

            ' The ID is hidden but must stay in the table, because delete and add-grades read it
            ' from the current row.
            dgvEditTests.Columns("DeclareTestID").Visible = False
            dgvEditTests.Columns("Άλλο Διαγώνισμα/Εκδήλωση").MinimumWidth = 100
            dgvEditTests.Columns("Τύπος").MinimumWidth = 100
            ' These formats apply only because the columns are typed DateTime: the test date shows
            ' weekday and month names, the declaration date stays numeric.
            dgvEditTests.Columns("Ημ. Διαγωνίσματος").DefaultCellStyle.Format = "dddd, dd MMMM yyyy"
            dgvEditTests.Columns("Ημ. Δήλωσης").DefaultCellStyle.Format = "dd/MM/yyyy"

            dgvEditTests.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ElseIf cbShowTestsByDate.Checked Then

            ' By-date mode lists all teachers' tests on the single day in dtpTestDate, ordered by
            ' period; From and To play no part here.
            Dim vDeclareTest = (From tblDeclareTest In tblDeclareTest_
                                   Where tblDeclareTest("tstTestDate") = dtpTestDate.Value.ToString("yyyy/MM/dd")
                               Order By tblDeclareTest("tstPeriod")
                               Select New With {
                                            .DeclareTestID = tblDeclareTest("DeclareTestID"),
                                            .Μάθημα = tblDeclareTest("tstSubject"),
                                            .ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"),
                                            .Περίοδος = tblDeclareTest("tstPeriod"),
                                            .ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"),
                                            .ΗμΔήλωσης = tblDeclareTest("tstDecDate"),
                                            .Καθηγητής = tblDeclareTest("tstTeacher"),
                                            .tstWarned = tblDeclareTest("tstWarned"),
                                            .tstActWarned = tblDeclareTest("tstActWarned"),
                                            .TestType = tblDeclareTest("TestType")
                                        }).ToList

            Dim dataTable = New DataTable
            dataTable.Columns.Add("DeclareTestID", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Μάθημα", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Διαγωνίσματος", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Δήλωσης", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            dataTable.Columns.Add("Άλλο Διαγώνισμα/Εκδήλωση", Type.GetType("System.String"))
            dataTable.Columns.Add("Τύπος", Type.GetType("System.String"))

            For Each tblDeclareTest In vDeclareTest

                Dim row = dataTable.NewRow()
                row("DeclareTestID") = tblDeclareTest.DeclareTestID
                row("Μάθημα") = tblDeclareTest.Μάθημα
                row("Ημ. Διαγωνίσματος") = tblDeclareTest.ΗμΔιαγωνίσματος
                row("Περίοδος") = tblDeclareTest.Περίοδος
                row("Τμήμα/Συνδιδασκαλία") = tblDeclareTest.ΤμήμαΣυνδιδασκαλία
                row("Ημ. Δήλωσης") = tblDeclareTest.ΗμΔήλωσης
                row("Καθηγητής") = tblDeclareTest.Καθηγητής
                row("Άλλο Διαγώνισμα/Εκδήλωση") = (If(tblDeclareTest.tstWarned, "Ναι", "Όχι") & "/" & If(tblDeclareTest.tstActWarned, "Ναι", "Όχι"))
                row("Τύπος") = If(tblDeclareTest.TestType = 1, "45 Λεπτά", If(tblDeclareTest.TestType = 2, "20 Λεπτά", "90 Λεπτά"))
                dataTable.Rows.Add(row)

            Next

            dgvEditTests.DataSource = dataTable

            dgvEditTests.Columns("DeclareTestID").Visible = False
            dgvEditTests.Columns("Άλλο Διαγώνισμα/Εκδήλωση").MinimumWidth = 100
            dgvEditTests.Columns("Τύπος").MinimumWidth = 100
            dgvEditTests.Columns("Ημ. Διαγωνίσματος").DefaultCellStyle.Format = "dddd, dd MMMM yyyy"
            dgvEditTests.Columns("Ημ. Δήλωσης").DefaultCellStyle.Format = "dd/MM/yyyy"

            dgvEditTests.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        ElseIf cbShowTestsByClass.Checked Then

            ' By-class mode: for each selected class, lists tests of that class and of the groups
            ' its students chose within From and To, then adds an undated row for each timetable
            ' subject of those groups that has no test row yet.
            Dim dataTable = New DataTable

            ' Stays Nothing only when index 0 is selected and no class names follow it, in which
            ' case the table stays empty.
            Dim vClasses() As String = Nothing

            ' Index 0 is the all-classes entry, so items 1 to Count-1 are copied; with three
            ' classes after it, vClasses ends with three elements, grown one at a time by ReDim
            ' Preserve.
            If cmbClasses.SelectedIndex = 0 Then

                For index = 1 To cmbClasses.Items.Count - 1
                    ReDim Preserve vClasses(index - 1)
                    vClasses(index - 1) = cmbClasses.Items.Item(index)
                Next

            Else
                ReDim Preserve vClasses(0)
                vClasses(0) = cmbClasses.SelectedItem
            End If

            dataTable.Columns.Add("DeclareTestID", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Μάθημα", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Διαγωνίσματος", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Δήλωσης", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            dataTable.Columns.Add("Άλλο Διαγώνισμα/Εκδήλωση", Type.GetType("System.String"))
            ' Only this mode carries a return-date column.
            dataTable.Columns.Add("Ημ. Επιστροφής", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Τύπος", Type.GetType("System.String"))

            If Not IsNothing(vClasses) Then

                For Each cls In vClasses

                    Dim vtmhma = cls

                    ' vStudents holds the StudentID of each student in the class; vChoices then
                    ' gathers the distinct Choice values of those students, so a test declared for
                    ' a shared group counts for every class that has a student in it.
                    Dim vStudents = (From Students In Students_
                                    Where Students("Class") = vtmhma
                                    Select Students("StudentID")).ToList

                    Dim vChoices = (From StudentChoices In StudentChoices_
                                   Where vStudents.Contains(StudentChoices("StudentID"))
                                   Select StudentChoices("Choice")).Distinct.ToList

                    ' A test matches when its tstTmSynd is the class itself or one of those
                    ' groups; rows are sorted by group, subject, date and period.
                    Dim vDeclareTest = (From tblDeclareTest In tblDeclareTest_
                                           Where tblDeclareTest("tstTestDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") _
                                           And tblDeclareTest("tstTestDate") <= dtpTo.Value.ToString("yyyy/MM/dd") _
                                           And (vChoices.Contains(tblDeclareTest("tstTmSynd")) Or tblDeclareTest("tstTmSynd") = vtmhma)
                                       Order By tblDeclareTest("tstTmSynd"), tblDeclareTest("tstSubject"), tblDeclareTest("tstTestDate"), tblDeclareTest("tstPeriod")
                                       Select New With {
                                                .DeclareTestID = tblDeclareTest("DeclareTestID"),
                                                .Μάθημα = tblDeclareTest("tstSubject"),
                                                .ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"),
                                                .Περίοδος = tblDeclareTest("tstPeriod"),
                                                .ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"),
                                                .ΗμΔήλωσης = tblDeclareTest("tstDecDate"),
                                                .Καθηγητής = tblDeclareTest("tstTeacher"),
                                                .tstWarned = tblDeclareTest("tstWarned"),
                                                .tstActWarned = tblDeclareTest("tstActWarned"),
                                                .tstRetDate = tblDeclareTest("tstRetDate"),
                                                .TestType = tblDeclareTest("TestType")
                                            }).ToList

                    For Each tblDeclareTest In vDeclareTest

                        Dim row = dataTable.NewRow()
                        row("DeclareTestID") = tblDeclareTest.DeclareTestID
                        row("Μάθημα") = tblDeclareTest.Μάθημα
                        row("Ημ. Διαγωνίσματος") = tblDeclareTest.ΗμΔιαγωνίσματος
                        row("Περίοδος") = tblDeclareTest.Περίοδος
                        row("Τμήμα/Συνδιδασκαλία") = tblDeclareTest.ΤμήμαΣυνδιδασκαλία
                        row("Ημ. Δήλωσης") = tblDeclareTest.ΗμΔήλωσης
                        row("Καθηγητής") = tblDeclareTest.Καθηγητής
                        row("Άλλο Διαγώνισμα/Εκδήλωση") = (If(tblDeclareTest.tstWarned, "Ναι", "Όχι") & "/" & If(tblDeclareTest.tstActWarned, "Ναι", "Όχι"))
                        ' A missing return date leaves the new row's cell at its default DBNull.
                        If Not IsDBNull(tblDeclareTest.tstRetDate) Then row("Ημ. Επιστροφής") = tblDeclareTest.tstRetDate
                        row("Τύπος") = If(tblDeclareTest.TestType = 1, "45 Λεπτά", If(tblDeclareTest.TestType = 2, "20 Λεπτά", "90 Λεπτά"))

                        dataTable.Rows.Add(row)

                    Next

                    ' Timetable subjects taught to this class or its groups that have no row yet
                    ' in dataTable with the same subject and group, skipping entries with no
                    ' subject or teacher. Since dataTable keeps the rows of earlier classes in the
                    ' loop, a group shared by two classes gets its placeholder only once.
                    Dim vDeclareTestNo = (From TimeTable In TimeTable_
                             Where (vChoices.Contains(TimeTable("TmSynd")) Or TimeTable("TmSynd") = vtmhma) _
                                  And dataTable.Select("Μάθημα='" & TimeTable("Subject") & "' AND [Τμήμα/Συνδιδασκαλία]='" & TimeTable("TmSynd") & "'").Count <= 0 _
                                  And TimeTable("Subject") <> "" _
                                  And TimeTable("TeacherName") <> ""
                             Order By TimeTable("TmSynd"), TimeTable("Subject")
                             Select Subject = TimeTable("Subject"),
                                         TeacherName = TimeTable("TeacherName"),
                                         TmSynd = TimeTable("TmSynd")
                             ).Distinct

                    ' Placeholder rows carry no ID, test date, period or declaration date;
                    ' chkShowOnlyNoTest relies on the empty test date to keep only these.
                    For Each tblDeclareTest In vDeclareTestNo

                        Dim row = dataTable.NewRow()
                        row("Μάθημα") = tblDeclareTest.Subject
                        row("Τμήμα/Συνδιδασκαλία") = tblDeclareTest.TmSynd
                        row("Καθηγητής") = tblDeclareTest.TeacherName
                        row("Άλλο Διαγώνισμα/Εκδήλωση") = ""
                        row("Τύπος") = ""
                        dataTable.Rows.Add(row)
                    Next

                Next

            End If

            ' Keeps only the placeholder rows, that is, subjects of the class that still have no
            ' declared test.
            If chkShowOnlyNoTest.Checked Then
                Try
                    ' CopyToDataTable throws when no row matches, so an empty copy of the table is
                    ' used in that case.
                    Dim noTestRows = dataTable.Select("[Ημ. Διαγωνίσματος] IS NULL")
                    dataTable = If(noTestRows.Length > 0, noTestRows.CopyToDataTable(), dataTable.Clone())
                Catch ex As Exception

                End Try
            End If

            dgvEditTests.DataSource = dataTable

            ' Any exception while styling the columns is caught and dropped, leaving the grid
            ' bound without these settings.
            Try
                dgvEditTests.Columns("DeclareTestID").Visible = False
                dgvEditTests.Columns("Άλλο Διαγώνισμα/Εκδήλωση").MinimumWidth = 100
                dgvEditTests.Columns("Τύπος").MinimumWidth = 100
                dgvEditTests.Columns("Ημ. Διαγωνίσματος").DefaultCellStyle.Format = "dddd, dd MMMM yyyy"
                dgvEditTests.Columns("Ημ. Δήλωσης").DefaultCellStyle.Format = "dd/MM/yyyy"

                dgvEditTests.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            Catch ex As Exception

            End Try

        Else

            ' Own-tests mode shows the current TeacherName's tests between From and To, by date,
            ' with the return date kept for the filter below.
            Dim vDeclareTest = (From tblDeclareTest In tblDeclareTest_
                                   Where tblDeclareTest("tstTeacher") = TeacherName _
                                   And tblDeclareTest("tstTestDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") _
                                   And tblDeclareTest("tstTestDate") <= dtpTo.Value.ToString("yyyy/MM/dd")
                               Order By tblDeclareTest("tstTestDate")
                               Select New With {
                                           .DeclareTestID = tblDeclareTest("DeclareTestID"),
                                           .Μάθημα = tblDeclareTest("tstSubject"),
                                           .ΗμΔιαγωνίσματος = tblDeclareTest("tstTestDate"),
                                           .Περίοδος = tblDeclareTest("tstPeriod"),
                                           .ΤμήμαΣυνδιδασκαλία = tblDeclareTest("tstTmSynd"),
                                           .ΗμΔήλωσης = tblDeclareTest("tstDecDate"),
                                           .Καθηγητής = tblDeclareTest("tstTeacher"),
                                           .tstWarned = tblDeclareTest("tstWarned"),
                                           .tstActWarned = tblDeclareTest("tstActWarned"),
                                           .tstRetDate = tblDeclareTest("tstRetDate"),
                                           .TestType = tblDeclareTest("TestType")
                                       }).ToList

            Dim dataTable = New DataTable
            dataTable.Columns.Add("DeclareTestID", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Μάθημα", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Διαγωνίσματος", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Περίοδος", Type.GetType("System.Int32"))
            dataTable.Columns.Add("Τμήμα/Συνδιδασκαλία", Type.GetType("System.String"))
            dataTable.Columns.Add("Ημ. Δήλωσης", Type.GetType("System.DateTime"))
            dataTable.Columns.Add("Καθηγητής", Type.GetType("System.String"))
            dataTable.Columns.Add("Άλλο Διαγώνισμα/Εκδήλωση", Type.GetType("System.String"))
            dataTable.Columns.Add("Τύπος", Type.GetType("System.String"))

            For Each tblDeclareTest In vDeclareTest

                Dim row = dataTable.NewRow()
                row("DeclareTestID") = tblDeclareTest.DeclareTestID
                row("Μάθημα") = tblDeclareTest.Μάθημα
                row("Ημ. Διαγωνίσματος") = tblDeclareTest.ΗμΔιαγωνίσματος
                row("Περίοδος") = tblDeclareTest.Περίοδος
                row("Τμήμα/Συνδιδασκαλία") = tblDeclareTest.ΤμήμαΣυνδιδασκαλία
                row("Ημ. Δήλωσης") = tblDeclareTest.ΗμΔήλωσης
                row("Καθηγητής") = tblDeclareTest.Καθηγητής
                row("Άλλο Διαγώνισμα/Εκδήλωση") = (If(tblDeclareTest.tstWarned, "Ναι", "Όχι") & "/" & If(tblDeclareTest.tstActWarned, "Ναι", "Όχι"))
                row("Τύπος") = If(tblDeclareTest.TestType = 1, "45 Λεπτά", If(tblDeclareTest.TestType = 2, "20 Λεπτά", "90 Λεπτά"))
                ' With chkViewAllNotReturned checked, only tests whose tstRetDate is DBNull are
                ' added; unchecked, every row is added. At most one of the two lines adds a given
                ' row.
                If chkViewAllNotReturned.Checked And (IsDBNull(tblDeclareTest.tstRetDate)) Then dataTable.Rows.Add(row)
                If Not chkViewAllNotReturned.Checked Then dataTable.Rows.Add(row)

            Next

            dgvEditTests.DataSource = dataTable

            ' Rows whose test date is earlier than the server's current time are drawn gray; the
            ' server clock is read once for the whole loop.
            Dim nDate As Date = GetDateTimeFromSQLServer()
            For Each t As DataGridViewRow In dgvEditTests.Rows
                If CDate(t.Cells("Ημ. Διαγωνίσματος").Value) < nDate Then
                    For Each d As DataGridViewCell In t.Cells()
                        d.Style.ForeColor = Color.Gray
                    Next
                End If
            Next

            dgvEditTests.Columns("Τύπος").MinimumWidth = 100
            dgvEditTests.Columns("DeclareTestID").Visible = False
            ' Every row here belongs to the same teacher, so that column is hidden.
            dgvEditTests.Columns("Καθηγητής").Visible = False
            dgvEditTests.Columns("Ημ. Διαγωνίσματος").DefaultCellStyle.Format = "dddd, dd MMMM yyyy"
            dgvEditTests.Columns("Ημ. Δήλωσης").DefaultCellStyle.Format = "dd/MM/yyyy"

            dgvEditTests.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Deletes the selected test and its grades from the database and from the cached
    ''' tblDeclareTest_, then rebuilds the grid. The button is visible only in own-tests mode, where
    ''' every row has a DeclareTestID.
    ''' </summary>
    Private Sub CmdDeleteTest_Click(sender As Object, e As EventArgs) Handles cmdDeleteTest.Click
        If Not IsNothing(dgvEditTests.CurrentRow) Then
            Dim DeclareTestID As Integer = dgvEditTests.CurrentRow.Cells("DeclareTestID").Value
            If MsgBox("Διαγραφή Διαγωνίσματος:" & vbCrLf &
                      "Τμήμα/Συνδιδασκαλία: " & dgvEditTests.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value & vbCrLf &
                      "Μάθημα: " & dgvEditTests.CurrentRow.Cells("Μάθημα").Value & vbCrLf &
                      "Ημερομηνία: " & dgvEditTests.CurrentRow.Cells("Ημ. Διαγωνίσματος").Value & vbCrLf &
                      "Περίοδος: " & dgvEditTests.CurrentRow.Cells("Περίοδος").Value & vbCrLf &
                      "Θέλετε να προχωρήσετε με την Διαγραφή;", MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then

                Dim sqlstring As String
                ' Grades are counted first so the user gets a second warning before grades are
                ' removed along with the test.
                sqlstring = "SELECT COUNT(*) AS cnt FROM tblDeclareTest_Grades WHERE DeclareTestID=" & DeclareTestID
                Dim dt As DataTable = RunSqlAccessR(sqlstring)

                If dt.Rows(0)("cnt") > 0 Then
                    If MsgBox("Υπάρχουν καταχωρημένες βαθμολογίες για το επιλεγμένο διαγώνισμα. Αν διαγράψετε το διαγώνισμα θα διαγραφούν και οι βαθμολογίες." &
                          "Θέλετε να προχωρήσετε με την Διαγραφή;", MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.No Then
                        MsgBox("Η διαγραφή ακυρώθηκε", MsgBoxStyle.Information, "Δεν πραγματοποιήθηκε η διαγραφή")
                        Exit Sub
                    End If
                End If

                Me.Cursor = Cursors.WaitCursor
                ' Grade rows are removed before the test row they refer to.
                sqlstring = "DELETE FROM tblDeclareTest_Grades WHERE DeclareTestID=" & DeclareTestID & ";"
                RunSqlAccessR(sqlstring)

                sqlstring = "DELETE FROM tblDeclareTest WHERE DeclareTestID=" & DeclareTestID & ";"
                RunSqlAccessR(sqlstring)

                ' The grid is built from tblDeclareTest_, not from the database, so the cached row
                ' must also go or the reload would still show the test.
                Dim criteria As String = "DeclareTestID = " & DeclareTestID
                Dim foundRow = tblDeclareTest_.Select(criteria)
                For Each row As DataRow In foundRow
                    tblDeclareTest_.Rows.Remove(row)
                Next

                LoaddgvEditTests()

                MsgBox("Η διαγραφή ολοκληρώθηκε με επιτυχία", MsgBoxStyle.Information, "Επιτυχία Διαγραφής")
                Me.Cursor = Cursors.Default
            Else
                MsgBox("Η διαγραφή ακυρώθηκε", MsgBoxStyle.Information, "Δεν πραγματοποιήθηκε η διαγραφή")
            End If
        End If
    End Sub

    Private Sub CmdExport2Excel_Click(sender As Object, e As EventArgs) Handles cmdExport2Excel.Click

        Me.Cursor = Cursors.WaitCursor
        ExportDGVtoExcel(dgvEditTests)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CmbSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSubject.SelectedIndexChanged
        LoaddgvEditTests()
    End Sub

    ''' <summary>
    ''' Checking this box unchecks the other two modes, whose own handlers run and reload the grid
    ''' first; that is why the button visibility is set again after them.
    ''' </summary>
    Private Sub CbShowAllTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowAllTeachers.CheckedChanged

        If cbShowAllTeachers.Checked Then
            cbShowTestsByDate.Checked = False
            cbShowTestsByClass.Checked = False
        End If

        cmbSubject.Enabled = cbShowAllTeachers.Checked
        cmdDeleteTest.Visible = Not cbShowAllTeachers.Checked
        cmdAddGrades.Visible = Not cbShowAllTeachers.Checked

        Dim vOldDateTo

        ' To moves to the latest test date of all teachers while the box is checked, or of this
        ' teacher when unchecked, and to the server date when there are none. A changed dtpTo
        ' fires Dtp_ValueChanged, so the grid may reload twice.
        If cbShowAllTeachers.Checked Then
            vOldDateTo = (From tblDeclareTest In tblDeclareTest_
                           Select tblDeclareTest("tstTestDate")
                           ).Max
        Else
            vOldDateTo = (From tblDeclareTest In tblDeclareTest_
                           Where tblDeclareTest("tstTeacher") = TeacherName
                           Select tblDeclareTest("tstTestDate")
                           ).Max
        End If

        dtpTo.Value = If(IsNothing(vOldDateTo), GetDateTimeFromSQLServer(), vOldDateTo)

        LoaddgvEditTests()

    End Sub

    ''' <summary>
    ''' Both range pickers share this handler; Load detaches it while it sets dtpFrom without a
    ''' reload.
    ''' </summary>
    Private Sub Dtp_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        LoaddgvEditTests()
    End Sub

    ''' <summary>
    ''' After each rebind that has rows, every column sizes to its cells and the last column fills
    ''' the remaining width.
    ''' </summary>
    Private Sub DgvEditTests_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvEditTests.DataSourceChanged
        If dgvEditTests.Rows.Count > 0 Then
            For Each Column As DataGridViewColumn In sender.Columns
                Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next
            sender.Columns(sender.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End If
    End Sub

    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor
        PrintTests()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' By-date mode uses the single dtpTestDate, so the From and To pickers and their labels are
    ''' hidden while it is checked and shown again when it is unchecked.
    ''' </summary>
    Private Sub CbShowTestsByDate_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowTestsByDate.CheckedChanged

        Dim Visible As Boolean = Not cbShowTestsByDate.Checked

        dtpFrom.Visible = Visible
        dtpTo.Visible = Visible
        Label1.Visible = Visible
        Label2.Visible = Visible

        If cbShowTestsByDate.Checked Then
            cbShowAllTeachers.Checked = False
            cbShowTestsByClass.Checked = False
        End If

        dtpTestDate.Enabled = cbShowTestsByDate.Checked

        cmdDeleteTest.Visible = Not cbShowTestsByDate.Checked
        cmdAddGrades.Visible = Not cbShowTestsByDate.Checked

        LoaddgvEditTests()

    End Sub

    Private Sub DtpTestDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpTestDate.ValueChanged
        LoaddgvEditTests()
    End Sub

    ''' <summary>
    ''' Draws one page from the rows now in dgvEditTests: a school line in the top margin, the title
    ''' block on page 1 only, a gray header row, then 22-unit rows until the page is full. The three
    ''' broad modes add a Teacher column and a taller header.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim LeftMargin As Single = e.MarginBounds.Left
        Dim FontSize As Integer = 12

        Dim FontName As String = "Arial"
        Dim FontStyleRegular As FontStyle = FontStyle.Regular
        Dim FontStyleBold As FontStyle = FontStyle.Bold
        Dim FontStyleBold_Underline As FontStyle = FontStyle.Bold Or FontStyle.Underline
        Dim TopMargin As Single = e.MarginBounds.Top
        Dim LineHeight As Single = 0
        Dim myRectF As RectangleF
        Dim Font_H1 As Font = New Font(FontName, FontSize, FontStyleBold)
        Dim Font_H2 As Font = New Font(FontName, FontSize + 10, FontStyleBold_Underline)
        Dim Font_Bold_Underline As Font = New Font(FontName, FontSize, FontStyleBold_Underline)

        Dim Font_Ανακοίνωση As Font = New Font(FontName, FontSize, FontStyleRegular)
        Dim Font_TimeTable As Font = New Font(FontName, FontSize - 3, FontStyleRegular)
        Dim Font_Brush As Brush = Brushes.Black
        ' Data rows are RowHeight times 22 and the header RowHeight times hData; RowHeight stays
        ' 1.
        Dim RowHeight As Integer = 1

        ' LineLimit keeps only whole lines inside each cell rectangle, and cut text ends in an
        ' ellipsis.
        Dim sFormat As New StringFormat(StringFormatFlags.LineLimit)
        sFormat.Trimming = StringTrimming.EllipsisCharacter
        sFormat.LineAlignment = StringAlignment.Center
        Try

        ' Only the first Settings row's school name and year are printed. With none, the user is
        ' told and the page ends with HasMorePages still False, so nothing more prints, while
        ' Finally still disposes the fonts.
        Dim vSettings = (From Settings In Settings_
                         Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))

        If vSettings.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            Exit Sub
        End If

        sFormat.Alignment = StringAlignment.Near
        ' This band sits 30 units above the margin area in two halves: the school name on the
        ' left, the school year right-aligned in the right half.
        myRectF = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString(vSettings(0).SchoolName, Font_TimeTable, Brushes.Black, myRectF, sFormat)
        LeftMargin += myRectF.Width

        sFormat.Alignment = StringAlignment.Far
        myRectF = New RectangleF(LeftMargin, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & vSettings(0).SchoolYear, Font_TimeTable, Brushes.Black, myRectF, sFormat)
        LeftMargin = e.MarginBounds.Left

        ' The title, filter summary and period range appear on the first page only; later pages
        ' start straight with the column header.
        If PageNo = 1 Then

            sFormat.Alignment = StringAlignment.Center
            myRectF = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width, 44)
            e.Graphics.DrawString("Αναφορά Διαγωνισμάτων", Font_H2, Brushes.Black, myRectF, sFormat)
            TopMargin += myRectF.Height

            ' width is a fixed label width for each mode, and the value then takes whatever
            ' remains to the right margin.
            Dim info As String, value As String, width As Integer

            If cbShowAllTeachers.Checked Then
                info = "Διαγωνίσματα που δηλώθηκαν για το μάθημα: "
                value = cmbSubject.Text
                width = 360
            ElseIf cbShowTestsByDate.Checked Then
                info = "Διαγωνίσματα που δηλώθηκαν τη(ν): "
                value = dtpTestDate.Value.ToString("dddd, dd MMMM yyyy")
                width = 290
            ElseIf cbShowTestsByClass.Checked Then
                info = "Αναφορά Διαγωνισμάτων για το τμήμα: "
                value = cmbClasses.SelectedItem
                width = 310
            Else
                info = "Καθηγητής/τρια: "
                value = TeacherName
                width = 130
            End If

            sFormat.Alignment = StringAlignment.Near
            myRectF = New RectangleF(LeftMargin, TopMargin, width, RowHeight * 22)
            e.Graphics.DrawString(info, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)
            LeftMargin += myRectF.Width
            ' Remaining width to the right margin: with a 34 left margin, 1101 margin width and
            ' the 360 label, LeftMargin is 394 and the value box is 1101 - 394 + 34 = 741 wide.
            myRectF = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, RowHeight * 22)
            e.Graphics.DrawString(value, Font_H1, Brushes.Black, myRectF, sFormat)
            LeftMargin = e.MarginBounds.Left
            TopMargin += myRectF.Height

            ' The date-range line is skipped in by-date mode, where From and To are hidden and
            ' unused.
            If Not cbShowTestsByDate.Checked Then
                sFormat.Alignment = StringAlignment.Near
                myRectF = New RectangleF(LeftMargin, TopMargin, 90, RowHeight * 22)
                e.Graphics.DrawString("Περίοδος: ", Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, e.MarginBounds.Width - LeftMargin + e.MarginBounds.Left, RowHeight * 22)
                e.Graphics.DrawString("ΑΠΟ " + dtpFrom.Value.ToString("dddd, dd MMMM yyyy") + " ΜΕΧΡΙ " + dtpTo.Value.ToString("dddd, dd MMMM yyyy"), Font_H1, Brushes.Black, myRectF, sFormat)
                LeftMargin = e.MarginBounds.Left
                TopMargin += myRectF.Height
            End If

            ' Adds one more row height (22) as a gap between the title block and the header.
            TopMargin += myRectF.Height

        End If

        Dim hData As Integer = 0
        Dim CellWidth As Integer
        ' The broad modes get a 66-high header, own-tests mode a 44-high one.
        If cbShowAllTeachers.Checked Or cbShowTestsByDate.Checked Or cbShowTestsByClass.Checked Then
            hData = 66
        Else
            hData = 44
        End If

        ' Draw No Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 40, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        sFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("A/A", Font_H1, Brushes.White, myRectF, sFormat)
        sFormat.Alignment = StringAlignment.Center
        LeftMargin += myRectF.Width

        ' Draw Subject Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 200, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        sFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Μάθημα", Font_H1, Brushes.White, myRectF, sFormat)
        sFormat.Alignment = StringAlignment.Center
        LeftMargin += myRectF.Width

        ' Draw Test Date Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 120, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Ημ. Διαγωνίσματος", Font_H1, Brushes.White, myRectF, sFormat)
        LeftMargin += myRectF.Width

        ' Draw Period Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 45, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Περ.", Font_H1, Brushes.White, myRectF, sFormat)
        LeftMargin += myRectF.Width

        ' Draw Class Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 190, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Τμήμα/Συνδιδασκαλία", Font_H1, Brushes.White, myRectF, sFormat)
        LeftMargin += myRectF.Width

        ' Draw Declaration Date Column.
        myRectF = New RectangleF(LeftMargin, TopMargin, 100, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Ημ. Δήλωσης", Font_H1, Brushes.White, myRectF, sFormat)

        If cbShowAllTeachers.Checked Or cbShowTestsByDate.Checked Or cbShowTestsByClass.Checked Then

            LeftMargin += myRectF.Width
            myRectF = New RectangleF(LeftMargin, TopMargin, 145, RowHeight * hData)
            e.Graphics.FillRectangle(Brushes.Gray, myRectF)
            e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
            e.Graphics.DrawString("Καθηγητής", Font_H1, Brushes.White, myRectF, sFormat)
        End If

        ' Draw Other Test/Event Column.
        LeftMargin += myRectF.Width
        CellWidth = (e.MarginBounds.Width - LeftMargin) + e.MarginBounds.Left

        CellWidth = 215

        myRectF = New RectangleF(LeftMargin, TopMargin, CellWidth, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Άλλο Διαγώνισμα/Εκδήλωση", Font_H1, Brushes.White, myRectF, sFormat)

        ' Draw Type Column.
        LeftMargin += myRectF.Width
        ' The Type column takes what is left to the right margin, and this width is reused for
        ' every data row. On A4 landscape, 1169 wide with 34 margins, the fixed columns
        ' 40+200+120+45+190+100+145+215 = 1055 leave 1101 - 1055 = 46; in own-tests mode with 54
        ' margins, 1061 - 910 = 151.
        CellWidth = (e.MarginBounds.Width - LeftMargin) + e.MarginBounds.Left
        myRectF = New RectangleF(LeftMargin, TopMargin, CellWidth, RowHeight * hData)
        e.Graphics.FillRectangle(Brushes.Gray, myRectF)
        e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
        e.Graphics.DrawString("Τύπος", Font_H1, Brushes.White, myRectF, sFormat)

        LeftMargin = e.MarginBounds.Left

        'Draw Columns
        myRectF = New RectangleF(LeftMargin, TopMargin, 30, RowHeight * hData)
        ' Moves below the header by its hData height to the first data row.
        TopMargin += myRectF.Height

        ' End of Draw Columns

        Dim ColNo As Integer = 0

        ' Rows are numbered from 1 in grid order; numbers up to LastRec were printed on earlier
        ' pages and are skipped, and since skipped rows do not move TopMargin they never trigger a
        ' page break.
        For Each row As DataGridViewRow In dgvEditTests.Rows

            ColNo += 1

            If LastRec < ColNo Then

                sFormat.Alignment = StringAlignment.Center
                myRectF = New RectangleF(LeftMargin, TopMargin, 40, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(ColNo, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                sFormat.Alignment = StringAlignment.Near

                ' Draw Subject Column.
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 200, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(row.Cells("Μάθημα").Value, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)
                sFormat.Alignment = StringAlignment.Near

                ' Draw Test Date Column.
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 120, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                ' Placeholder rows from by-class mode have DBNull date and period, which are drawn
                ' as empty text.
                e.Graphics.DrawString(If(IsDBNull(row.Cells("Ημ. Διαγωνίσματος").Value), "", CDate(row.Cells("Ημ. Διαγωνίσματος").Value).ToString("dd/MM/yyyy")), Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                ' Draw Period Column.
                sFormat.Alignment = StringAlignment.Center
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 45, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(If(IsDBNull(row.Cells("Περίοδος").Value), "", row.Cells("Περίοδος").Value), Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)
                sFormat.Alignment = StringAlignment.Near

                ' Draw Class Column.
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 190, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(row.Cells("Τμήμα/Συνδιδασκαλία").Value, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                ' Draw Declaration Date Column.
                sFormat.Alignment = StringAlignment.Center
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 100, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(If(IsDBNull(row.Cells("Ημ. Δήλωσης").Value), "", row.Cells("Ημ. Δήλωσης").Value), Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                ' The Teacher cell appears only in the broad modes, matching the header; in
                ' own-tests mode that column is also hidden in the grid.
                If cbShowAllTeachers.Checked Or cbShowTestsByDate.Checked Or cbShowTestsByClass.Checked Then
                    sFormat.Alignment = StringAlignment.Near
                    LeftMargin += myRectF.Width
                    myRectF = New RectangleF(LeftMargin, TopMargin, 145, RowHeight * 22)
                    e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                    e.Graphics.DrawString(row.Cells("Καθηγητής").Value, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)
                End If

                sFormat.Alignment = StringAlignment.Center

                ' Draw Other Test/Event Column.
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, 215, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(row.Cells("Άλλο Διαγώνισμα/Εκδήλωση").Value, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                ' Draw Type Column.
                LeftMargin += myRectF.Width
                myRectF = New RectangleF(LeftMargin, TopMargin, CellWidth, RowHeight * 22)
                e.Graphics.DrawRectangle(Pens.Black, myRectF.Left, myRectF.Top, myRectF.Width, myRectF.Height)
                e.Graphics.DrawString(row.Cells("Τύπος").Value, Font_Ανακοίνωση, Brushes.Black, myRectF, sFormat)

                LeftMargin = e.MarginBounds.Left
                TopMargin += myRectF.Height

            End If

            ' Once TopMargin passes 40 above the bottom margin the page ends and LastRec records
            ' the last row drawn. On A4 landscape (827 tall) with the 50 bottom margin, Bottom is
            ' 777, so the break comes once TopMargin passes 737; when the loop ends normally,
            ' HasMorePages stays False.
            If TopMargin > e.MarginBounds.Bottom - 40 Then
                e.HasMorePages = True
                PageNo += 1
                LastRec = ColNo
                Exit Sub
            End If

        Next

        Finally
            ' The fonts and StringFormat are created for each page and disposed here on every exit
            ' path, including the early Exit Sub calls; the stock brushes and pens are not.
            Font_H1.Dispose()
            Font_H2.Dispose()
            Font_Bold_Underline.Dispose()
            Font_Ανακοίνωση.Dispose()
            Font_TimeTable.Dispose()
            sFormat.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh landscape PrintDocument wired to PrintDocument2_PrintPage and offers the
    ''' print dialog; OK prints, and any other answer opens a print preview of the same document
    ''' instead.
    ''' </summary>
    Public Sub PrintTests()

        PageNo = 1
        LastRec = 0
        Dim pd As New System.Drawing.Printing.PrintDocument
        Dim pdsb As New PrintDialog
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        ' Also reset at the start of each rendering, so printing from the preview starts at page 1.
        AddHandler pd.BeginPrint, Sub(s, ev)
                                      PageNo = 1
                                      LastRec = 0
                                  End Sub
        pd.DefaultPageSettings.Landscape = True
        ' A4 is picked when the printer lists it; otherwise the printer's default paper stays.
        Dim PaperLen As Integer = pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1

        For i As Integer = 0 To PaperLen
            If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next i

        ' The broad modes print an extra Teacher column, so their side margins are 34 instead of
        ' 54 hundredths of an inch, giving 40 more units of width.
        If cbShowAllTeachers.Checked Or cbShowTestsByDate.Checked Or cbShowTestsByClass.Checked Then
            pd.DefaultPageSettings.Margins.Left = 34
            pd.DefaultPageSettings.Margins.Right = 34
            pd.DefaultPageSettings.Margins.Top = 50
            pd.DefaultPageSettings.Margins.Bottom = 50
            pdsb.Document = pd
        Else
            pd.DefaultPageSettings.Margins.Left = 54
            pd.DefaultPageSettings.Margins.Right = 54
            pd.DefaultPageSettings.Margins.Top = 50
            pd.DefaultPageSettings.Margins.Bottom = 50
            pdsb.Document = pd
        End If

        Dim dialogResult As DialogResult = pdsb.ShowDialog()

        If dialogResult = System.Windows.Forms.DialogResult.OK Then
            pd.Print()
        Else
            Dim ppvw As New PrintPreviewDialog
            ppvw.Document = pd
            ppvw.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Same mutual-exclusion pattern as the other mode checkboxes. From is reset to the earliest
    ''' declaration date (tstDecDate) of all tests when checked, or of this teacher's tests when
    ''' unchecked, and a changed value reloads through Dtp_ValueChanged before the explicit reload.
    ''' </summary>
    Private Sub CbShowTestsByClass_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowTestsByClass.CheckedChanged

        If cbShowTestsByClass.Checked Then
            cbShowAllTeachers.Checked = False
            cbShowTestsByDate.Checked = False
        End If

        cmbClasses.Enabled = cbShowTestsByClass.Checked
        cmdDeleteTest.Visible = Not cbShowTestsByClass.Checked
        cmdAddGrades.Visible = Not cbShowTestsByClass.Checked

        Dim vOldDateFrom

        If cbShowTestsByClass.Checked Then
            vOldDateFrom = (From tblDeclareTest In tblDeclareTest_
                           Select tblDeclareTest("tstDecDate")
                           ).Min
        Else
            vOldDateFrom = (From tblDeclareTest In tblDeclareTest_
                           Where tblDeclareTest("tstTeacher") = TeacherName
                           Select tblDeclareTest("tstDecDate")
                           ).Min
        End If

        dtpFrom.Value = If(IsNothing(vOldDateFrom), GetDateTimeFromSQLServer(), vOldDateFrom)

        LoaddgvEditTests()

    End Sub

    Private Sub CmbClasses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbClasses.SelectedIndexChanged
        LoaddgvEditTests()
    End Sub

    Private Sub ChkShowOnlyNoTest_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyNoTest.CheckedChanged
        LoaddgvEditTests()
    End Sub

    ''' <summary>
    ''' Delete and add-grades both need a current row to read DeclareTestID from.
    ''' </summary>
    Private Sub DgvEditTests_SelectionChanged(sender As Object, e As EventArgs) Handles dgvEditTests.SelectionChanged
        cmdDeleteTest.Enabled = Not IsNothing(dgvEditTests.CurrentRow)
        cmdAddGrades.Enabled = Not IsNothing(dgvEditTests.CurrentRow)
    End Sub

    ''' <summary>
    ''' First removes grade rows whose DeclareTestID no longer exists in tblDeclareTest; this runs
    ''' on every click, even with no row selected. The modal grading form then gets the selected ID
    ''' and is disposed once closed.
    ''' </summary>
    Private Sub CmdAddGrades_Click(sender As Object, e As EventArgs) Handles cmdAddGrades.Click

        RunSqlAccessR("DELETE FROM tblDeclareTest_Grades WHERE DeclareTestID NOT IN (SELECT DeclareTestID FROM tblDeclareTest)")

        If Not IsNothing(dgvEditTests.CurrentRow) Then
            Me.Cursor = Cursors.WaitCursor
            Dim DeclareTestID As Integer = dgvEditTests.CurrentRow.Cells("DeclareTestID").Value

            Dim FrmEditTests_AddGrades As New FrmEditTests_AddGrades
            FrmEditTests_AddGrades.DeclareTestID = DeclareTestID
            FrmEditTests_AddGrades.ShowDialog()
            FrmEditTests_AddGrades.Dispose()
            FrmEditTests_AddGrades = Nothing

            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub chkViewAllNotReturned_CheckedChanged(sender As Object, e As EventArgs) Handles chkViewAllNotReturned.CheckedChanged
        LoaddgvEditTests()
    End Sub


End Class
