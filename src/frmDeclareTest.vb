' On load, the form shows the current teacher's distinct class/subject pairs from the timetable in
' a grid and fills a test-type combo box. It first sets the date picker to the server date without
' firing the picker's change handler. It then shows or hides period 8, depending on whether the
' current day is listed in the settings. Next it binds the grid and runs the grid's selection
' handler once by hand, so the dependent state matches the first row before the user acts.
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    Private Sub frmDeclareTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor

        ' Only the date part is compared, so a differing time of day alone does not reset the
        ' picker.
        If Not dtAllOrAvailableDatesDate.Value.ToString("yyyy/MM/dd") = GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") Then
            ' The handler is detached so that setting Value below does not run the date-change
            ' logic during load.
            RemoveHandler dtAllOrAvailableDatesDate.ValueChanged, AddressOf dtAllOrAvailableDatesDate_ValueChanged
            dtAllOrAvailableDatesDate.Value = GetDateTimeFromSQLServer()
            AddHandler dtAllOrAvailableDatesDate.ValueChanged, AddressOf dtAllOrAvailableDatesDate_ValueChanged
        End If

        'Selection based on current date.
        If Split(
            (From Settings In Settings_ Select Settings("days8")).ElementAtOrDefault(0), ";"
            ).Contains(GetDayNameByDate(dtAllOrAvailableDatesDate.Value)) Then
            ' Period 8 is offered only when the day name appears in the semicolon-separated
            ' "days8" value of the first settings row.
            cbAllOrAvailableDatesPeriod.Items.Add(8)
        Else
            cbAllOrAvailableDatesPeriod.Items.Remove(8)
        End If
        ' Rows with an empty subject, or belonging to other teachers, are dropped before grouping.
        Dim SelectWhere = From TimeTable In TimeTable_
                          Where TimeTable("Subject") <> "" And TimeTable("TeacherName") = TeacherName

        Dim grouping = From TimeTable In SelectWhere
                       Group By TmSynd = TimeTable("TmSynd"), Subject = TimeTable("Subject"), TeacherName = TimeTable("TeacherName")
                       Into Group
        Dim OrderBy = From g In grouping
                      Order By g.TmSynd, g.Subject

        ' Pairing each group with its own rows repeats the pair once per row; Distinct below
        ' collapses these repeats by value.
        Dim ClassesIteach = From g In OrderBy, TimeTable In g.Group
                            Select ΤμήμαΣυνδιδασκαλία = g.TmSynd,
                                   Μάθημα = g.Subject

        Dim DisctinctClassesIteach = ClassesIteach.Distinct

        Dim dtClassesIteach As New DataTable
        dtClassesIteach.Columns.Add("Τμήμα/Συνδιδασκαλία", GetType(String))
        dtClassesIteach.Columns.Add("Μάθημα", GetType(String))

        For Each _ClassesIteach In DisctinctClassesIteach
            Dim dr As DataRow = dtClassesIteach.NewRow
            dr("Τμήμα/Συνδιδασκαλία") = _ClassesIteach.ΤμήμαΣυνδιδασκαλία
            dr("Μάθημα") = _ClassesIteach.Μάθημα
            dtClassesIteach.Rows.Add(dr)
        Next

        ' Detached while binding so that rebinding does not raise selection events for a
        ' half-built grid.
        RemoveHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        dgvClassesITeach.DataSource = dtClassesIteach
        For Each col As DataGridViewColumn In dgvClassesITeach.Columns
            ' Disabling sorting keeps the TmSynd-then-Subject order produced by the query.
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        AddHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        dgvClassesITeach.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ' Nothing is passed as the event args, so the handler gets no event data.
        dgvClassesITeach_SelectionChanged(dgvClassesITeach, Nothing)

        loadcbTestType()

        Me.Cursor = Cursors.Default

        SetSelect(Me)
    End Sub

    Private Sub loadcbTestType()
        Dim tblTestTypes As New DataTable
        tblTestTypes.Columns.Add("text", GetType(String))
        tblTestTypes.Columns.Add("value", GetType(Integer))
        Dim TestTypes As New Dictionary(Of Integer, String) From {
            {1, "Άσκηση (μεγάλη)"},
            {2, "Μικρή Άσκηση"}
        }
        For Each TestType As KeyValuePair(Of Integer, String) In TestTypes
            Dim drow As DataRow = tblTestTypes.NewRow
            drow.Item("text") = TestType.Value
            drow.Item("value") = TestType.Key
            tblTestTypes.Rows.Add(drow)
        Next
        cbTestType.DataSource = tblTestTypes
        cbTestType.DisplayMember = "text"
        cbTestType.ValueMember = "value"
        ' Preselects the entry with key 1, "Άσκηση (μεγάλη)", through ValueMember.
        cbTestType.SelectedValue = 1
    End Sub

End Class
