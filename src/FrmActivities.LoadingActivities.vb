' Partial form class that loads activity records into a grid and sets up the period, teacher and
' student filter combos. On load it fills the combos with their selection handlers detached,
' decides whether the DDK button shows, calls LoadActivities and then moves the date picker to the
' server's date without triggering its handler. LoadActivities turns the shared Activities_ rows
' into a DataTable bound to dgvActivities, then reapplies the filters through FilterActivities and
' restores the previous selection through SelectAppropriateRow. The allowEdit flag, set by the
' constructor, decides whether editing buttons and grid handlers stay active.
Partial Public Class FrmActivities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passing False opens the form read-only; the Load handler checks allowEdit to disable the
    ''' editing buttons and detach the grid handlers.
    ''' </summary>
    Sub New(Optional value As Boolean = True)

        InitializeComponent()
        allowEdit = value
    End Sub
    Public PageNo As Integer = 1
    Public LastRec As Integer = 0
    Public ActivityToprintIndx As Integer = 0
    Public StudentToPrintIndx As Integer = 0
    ''' <summary>
    ''' Opens the add dialog modally and disposes it, so the next click gets a new default instance,
    ''' then reloads the grid so a newly saved activity appears.
    ''' </summary>
    Private Sub CmdAddActivity_Click(sender As Object, e As EventArgs) Handles cmdAddActivity.Click
        Me.Cursor = Cursors.WaitCursor
        With FrmAddActivity
            .ShowDialog()
            .Dispose()
        End With
        Call LoadActivities()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub FrmActivities_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Filter entypo drasis
#Disable Warning BC42016 ' Μετατροπή αποκλεισμού από '[Integer]' σε '[Object]'.
        Dim schoolType = From Settings In Settings_ Select Settings("SchoolType")
#Enable Warning BC42016 ' Μετατροπή αποκλεισμού από '[Integer]' σε '[Object]'.
#Disable Warning BC42016 ' Μετατροπή αποκλεισμού από '[Integer]' σε '[Object]'.
        Dim daysByTwo = From Settings In Settings_ Select Settings("days8")
#Enable Warning BC42016 ' Μετατροπή αποκλεισμού από '[Integer]' σε '[Object]'.
        ' Only the first settings row is read, so Settings_ must hold at least one row. The days8
        ' value is a ';'-separated list of day names, and period 8 is offered only when the
        ' picker's current day is in that list.
        Dim daysByTwoArr() = Split(daysByTwo(0), ";")
        If (daysByTwoArr.Contains(GetDayNameByDate(dtpDate.Value))) Then cbPeriod.Items.Add(8) Else cbPeriod.Items.Remove(8)
        ' The catch-all entry goes at index 0 and the outside-hours entry goes last, so that
        ' selecting index 0 below means no period filter.
        cbPeriod.Items.Insert(0, "Όλες")
        cbPeriod.Items.Add("Εκτός ωραρίου σχολείου")
        ' The handler is detached while index 0 is set so the filter does not run before the grid
        ' has been loaded.
        RemoveHandler cbPeriod.SelectedIndexChanged, AddressOf CbPeriod_SelectedIndexChanged
        cbPeriod.SelectedIndex = 0
        AddHandler cbPeriod.SelectedIndexChanged, AddressOf CbPeriod_SelectedIndexChanged
        'Filter καθηγητή
        Dim teacherNames = From Teachers In Teachers_ Select Teachers("FullName")
        RemoveHandler cbTeacher.SelectedIndexChanged, AddressOf CbTeacher_SelectedIndexChanged
        cbTeacher.Items.Clear()
        cbTeacher.Items.Add("Όλοι οι Καθηγητές")
        For Each obj In teacherNames
            cbTeacher.Items.Add(obj)
        Next
        ' The teacher and student combos are filled the same way: handler off, a catch-all entry
        ' first, the data, index 0, handler back on.
        cbTeacher.SelectedIndex = 0
        AddHandler cbTeacher.SelectedIndexChanged, AddressOf CbTeacher_SelectedIndexChanged
        'Filter μαθητής
        Dim studentList = (From Students In Students_
            Order By Students("LastName"), Students("FirstName"), Students("AM")
            Select New With {.AM = Students("AM"), .LastName = Students("LastName"), .FirstName = Students("FirstName"), .Class = Students("Class")}).ToList()
        RemoveHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged
        cbStudent.Items.Clear()
        cbStudent.Items.Add("Όλοι οι Μαθητές")
        For Each obj In studentList
            ' Each student entry is one space-joined string of AM, last name, first name and
            ' class, sorted by last name, first name and AM.
            cbStudent.Items.Add(obj.AM & " " & obj.LastName & " " & obj.FirstName & " " & obj.Class)
        Next
        cbStudent.SelectedIndex = 0
        AddHandler cbStudent.SelectedIndexChanged, AddressOf cbStudent_SelectedIndexChanged
        Dim Privilages As Integer
        Privilages = UserPrivilages()
        If Privilages = 0 Or (Privilages >= 2 And Privilages <= 4) Then cmdDDK.Visible = True
        Dim sql As String
        ' Single quotes in the teacher name are doubled so the name stays inside the SQL string
        ' literal.
        sql = "SELECT dtClass FROM tblExtraDuties WHERE dtApproved=1 and dtTeacherName='" & Replace(TeacherName, "'", "''") & "' AND (dtType=2 or dtType=3 or dtType=5)"
        Dim dt As DataTable
        dt = RunSqlAccessR(sql, -10, 0)
        If dt.Rows.Count > 0 Then cmdDDK.Visible = True
        Call LoadActivities()
        ' The grid is loaded before the picker is moved to the server's date, and the ValueChanged
        ' handler is detached so this change does not trigger a second reload.
        If dtpDate.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer.ToString("yyyy/MM/dd") Then
            RemoveHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
            dtpDate.Value = GetDateTimeFromSQLServer()
            AddHandler dtpDate.ValueChanged, AddressOf DtpDate_ValueChanged
        End If
        If allowEdit = False Then
            cmdAddActivity.Enabled = False
            cmdEditActivity.Enabled = False
            cmdDeleteActivity.Enabled = False
            cmdCopyActivity.Enabled = False
            cmdDDK.Enabled = False
            ' In read-only mode printing the student list stays enabled, and the double-click,
            ' current-cell and sort handlers are removed so the grid cannot start edits.
            cmdPrintStudentList.Enabled = True
            RemoveHandler dgvActivities.CellDoubleClick, AddressOf DgvActivities_CellDoubleClick
            RemoveHandler dgvActivities.CurrentCellChanged, AddressOf DgvActivities_CurrentCellChanged
            RemoveHandler dgvActivities.Sorted, AddressOf dgvActivities_Sorted
        End If
        SetSelect(Me)
    End Sub
    Private Sub LoadActivities()
        Me.Cursor = Cursors.WaitCursor
        ' -1 means no row was selected; it is passed to SelectAppropriateRow after rebinding.
        Dim currentRow As Integer = -1
        If Not IsNothing(dgvActivities.CurrentRow) Then currentRow = dgvActivities.CurrentRow.Index
        Dim activities
        ' With past activities unchecked, a row is kept only if the last ';'-separated entry of
        ' ActDate is on or after today's date from the SQL server, so a multi-date activity stays
        ' listed until its final date has passed.
        If cbPastActivities.Checked = True Then
            activities = From Activity In Activities_
            Order By Activity("ActDate")
            Select New With {.ActivityID = Activity("ActivityID"), .ActName = Activity("ActName"), .ActDesc = Activity("ActDesc"), .ActPeriod = Activity("ActPeriod"), .ActDate = Activity("ActDate"), .ActTmSynd = Activity("ActTmSynd"), .ActAM = Activity("ActAM"), .ActRpt = Activity("ActRpt"), .ActRptText = Activity("ActRptText"), .ActRptString = Activity("ActRptString"), .ActTeacherName = Activity("ActTeacherName"), .ActSupervisor = Activity("ActSupervisor")}
        Else
            activities = From Activity In Activities_
            Order By Activity("ActDate")
            Where CDate(Split(Activity("ActDate"), ";")(Split(Activity("ActDate"), ";").Length - 1)) >= CDate(GetDateTimeFromSQLServer.ToString("yyyy/MM/dd"))
            Select New With {.ActivityID = Activity("ActivityID"), .ActName = Activity("ActName"), .ActDesc = Activity("ActDesc"), .ActPeriod = Activity("ActPeriod"), .ActDate = Activity("ActDate"), .ActTmSynd = Activity("ActTmSynd"), .ActAM = Activity("ActAM"), .ActRpt = Activity("ActRpt"), .ActRptText = Activity("ActRptText"), .ActRptString = Activity("ActRptString"), .ActTeacherName = Activity("ActTeacherName"), .ActSupervisor = Activity("ActSupervisor")}
        End If

        Dim dt As New DataTable()
        dt.Columns.Add("ActivityID", Type.GetType("System.Int32"))
        dt.Columns.Add("Όνομα", Type.GetType("System.String"))
        dt.Columns.Add("Περιγραφή", Type.GetType("System.String"))
        dt.Columns.Add("Περίοδος(οι)", Type.GetType("System.String"))
        dt.Columns.Add("Ημερομηνία(ες)", Type.GetType("System.String"))
        dt.Columns.Add("Τμήμα(τα)/Συνδιδασκαλία(ες)", Type.GetType("System.String"))
        dt.Columns.Add("ΑΜ", Type.GetType("System.String"))
        dt.Columns.Add("ActRpt", Type.GetType("System.Boolean"))
        dt.Columns.Add("Επανάληψη", Type.GetType("System.String"))
        dt.Columns.Add("ActRptString", Type.GetType("System.String"))
        dt.Columns.Add("Καταχωρήθηκε από", Type.GetType("System.String"))
        dt.Columns.Add("Υπεύθυνος", Type.GetType("System.String"))
        Dim row As DataRow
        For Each obj In activities
            row = dt.NewRow()
            row("ActivityID") = obj.ActivityID
            row("Όνομα") = obj.ActName
            row("Περιγραφή") = obj.ActDesc
            ' Shows the first and last ';'-separated periods: "3;4;5" gives "3 - 5" and a single
            ' "2" gives "2 - 2". A value of "99" gives "99 - 99", which the next line replaces
            ' with the outside-hours label.
            row("Περίοδος(οι)") = Split(obj.ActPeriod, ";")(0) & " - " & Split(obj.ActPeriod, ";")(Split(obj.ActPeriod, ";").Length - 1)
            If row("Περίοδος(οι)") = "99 - 99" Then row("Περίοδος(οι)") = "Εκτός ωραρίου σχολείου"
            row("Ημερομηνία(ες)") = obj.ActDate
            row("Τμήμα(τα)/Συνδιδασκαλία(ες)") = obj.ActTmSynd
            row("ΑΜ") = obj.ActAM
            row("ActRpt") = obj.ActRpt
            ' An empty repeat text is shown as a fixed label instead of a blank cell.
            row("Επανάληψη") = If(obj.ActRptText = "", "Δεν υπάρχει επανάληψη", obj.ActRptText)
            row("ActRptString") = obj.ActRptString
            row("Καταχωρήθηκε από") = obj.ActTeacherName
            row("Υπεύθυνος") = obj.ActSupervisor
            dt.Rows.Add(row)
        Next
        ' SelectionChanged is detached during rebinding so it does not fire for each transient
        ' selection, then it is called once by hand afterwards.
        RemoveHandler dgvActivities.SelectionChanged, AddressOf DgvActivities_SelectionChanged
        dgvActivities.DataSource = dt
        AddHandler dgvActivities.SelectionChanged, AddressOf DgvActivities_SelectionChanged
        ' These columns stay in the table for use by other code but are hidden in the grid.
        dgvActivities.Columns("ActivityID").Visible = False
        dgvActivities.Columns("ActRpt").Visible = False
        dgvActivities.Columns("ActRptString").Visible = False
        dgvActivities.Columns("Τμήμα(τα)/Συνδιδασκαλία(ες)").Visible = False
        dgvActivities.Columns("ΑΜ").Visible = False
        dgvActivities.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' The label is reset to "all shown" before FilterActivities runs, which reapplies the
        ' combo filters.
        lblFilterText.Text = "Εμφανίζονται όλες οι δραστηριότητες"
        Call DgvActivities_SelectionChanged(dgvActivities, Nothing)
        Call FilterActivities()
        Call SelectAppropriateRow(currentRow)
        Me.Cursor = Cursors.Default
    End Sub
End Class
