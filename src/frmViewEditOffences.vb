''' <summary>
''' Lists offences in three tabbed grids: the user's own filings, those of students in classes where
''' the user holds a duty, and all offences. Each row is coloured by how far its viewing and
''' punishment have progressed. LoadData drives everything. It first collects the OffenceIDs that
''' match the free-text search, the AM box and the optional teacher/class/student combos. It then
''' fills each grid from its own query and keeps only the rows whose ID is in that collected list,
''' and finally colours the rows. The Load event hides tabs and combos by privilege level before the
''' first LoadData; the combos cascade teacher → class → student and end in a reload. Double-clicks
''' open the offence dialog and reload, while sorting and tab changes recolour, and the OffenceID
''' field chosen in the constructor is reselected after every load.
''' </summary>
Public Class frmViewEditOffences

    ''' <summary>
    ''' -1 means no offence to preselect. Any other value makes every LoadData switch to the class
    ''' tab and move the current cell to that offence.
    ''' </summary>
    Private OffenceID As Integer = -1
    ''' <summary>
    ''' The string argument is converted to Integer by VB on assignment, so text that is not a
    ''' number raises InvalidCastException here.
    ''' </summary>
    Public Sub New(_OffenceID As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        OffenceID = _OffenceID

    End Sub
    Private Sub FrmViewEditOffences_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The privilege level is read once for layout purposes. LoadData reads it again from
        ' tblUsers on every reload.
        Dim Privilage As Integer = UserPrivilages()

        ' Levels above 3 lose the third tab (index 2) and all three filter combos. Level 4 then
        ' gets the class and student combos back.
        If Privilage > 3 Then
            'Μόνο Admin και επικυρωτές ξεχάσατε και Διοίκηση μπορούν να δουν τις καταγγελίες και εκτός τμήματος
            TabOff.TabPages.Remove(TabOff.TabPages(2))

            Label13.Visible = False
            cbTeacherBD.Visible = False
            Label14.Visible = False
            cbClassBD.Visible = False
            Label15.Visible = False
            cbStudent.Visible = False
            If Privilage = 4 Then 'Η διοίκηση
                Label14.Visible = True
                cbClassBD.Visible = True
                Label15.Visible = True
                cbStudent.Visible = True

                ' 832 \ 2 is integer division, giving 416. Both remaining combos and their labels
                ' move 416 pixels left into the space the hidden teacher combo leaves, and the
                ' student combo grows by the same 416.
                Label14.Left -= 832 \ 2
                cbClassBD.Left -= 832 \ 2

                Label15.Left -= 832 \ 2
                cbStudent.Left -= 832 \ 2

                cbStudent.Width += 832 \ 2
            End If
        End If

        ' Only approved duties are loaded, so the dtApproved test in the next query always holds
        ' for these rows.
        Dim sql As String = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
        Dim DT As DataTable = RunSqlAccessR(sql)

        ' Students_ is filled lazily, and both this method and LoadData rely on it being non-null
        ' before they query it.
        If IsNothing(Students_) Then CopyTableStudents_()

        ' These are the distinct classes present in the student table, later used to decide
        ' whether the user holds any duty over a known class.
        Dim Classes As List(Of Object) = (From Students As DataRow In Students_
                                          Select Students.Item("Class")).Distinct.ToList

        ' These are the user's approved duties in a class that exists among students. The plain
        ' And evaluates all three conditions for every row.
        Dim ClassList = From ExtraDuty In DT
                        Where Classes.Contains(ExtraDuty("dtClass")) And
                        ExtraDuty("dtTeacherName") = TeacherName And
                        ExtraDuty("dtApproved")
                        Select ExtraDuty

        ' With no such duty the class tab (index 1) is removed. Index 1 is still that tab even
        ' after index 2 was removed above, because removal only shifts later pages.
        If ClassList.Count = 0 Then TabOff.TabPages.Remove(TabOff.TabPages(1))


        ' These are the names of teachers holding an approved type 3 duty, sorted so that the
        ' combo lists them alphabetically after Distinct.
        Dim TcBD = From ExtraDuty In DT
                   Where ExtraDuty("dtType") = 3 AndAlso ExtraDuty("dtApproved")
                   Order By ExtraDuty("dtTeacherName")
                   Select ExtraDuty("dtTeacherName")

        Dim TcBDList As List(Of Object) = TcBD.Distinct.ToList
        ' The blank first entry stands for "no teacher filter". LoadData treats empty combo text
        ' as no filter.
        TcBDList.Insert(0, "")


        ' The handler is detached while binding, because setting DataSource raises
        ' SelectedIndexChanged and would rebuild the class combo too early. It is reattached right
        ' after.
        RemoveHandler cbTeacherBD.SelectedIndexChanged, AddressOf cbTeacherBD_SelectedIndexChanged
        cbTeacherBD.DataSource = TcBDList
        AddHandler cbTeacherBD.SelectedIndexChanged, AddressOf cbTeacherBD_SelectedIndexChanged

        If Privilage = 4 Then 'Η διοίκηση
            ' Level 4 users start filtered to their own name. If the name is in the list, the
            ' reattached handler fills the class combo from it.
            cbTeacherBD.Text = TeacherName
        End If

        LoadData()
    End Sub

    ''' <summary>
    ''' Works in phases: it builds sql_OIDs from the search filters, fills the own, all and class
    ''' grids by intersecting each grid's query with that list, and then colours them. It restores
    ''' each grid's previous current row, then applies the constructor's OffenceID.
    ''' </summary>
    Private Sub LoadData()
        Me.Cursor = Cursors.WaitCursor
        If IsNothing(Students_) Then CopyTableStudents_()

        Dim CurrentlySelectedRow As Integer
        ' The current row index is remembered so the selection can be restored after rebinding.
        ' With no current row it stays 0.
        If Not IsNothing(dgvMyOffences.CurrentRow) Then CurrentlySelectedRow = dgvMyOffences.CurrentRow.Index

        Me.Cursor = Cursors.WaitCursor
        ' The grid is unbound before the new table is assigned.
        dgvMyOffences.DataSource = Nothing
        'First, filling my Offences
        Dim sql As String = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "'"
        ' The user's level comes from tblUsers by the stored GUID. No matching row means the
        ' session is gone.
        Dim DT As DataTable = RunSqlAccessR(sql)
        If DT.Rows.Count = 0 Then
            ' After the message, End terminates the whole application at once, so nothing below
            ' runs without a user row.
            MessageBox.Show("Έχετε αποσυνδεθεί από το σύστημα. Παρακαλώ συνδεθείτε ξανά και ξαναδοκιμάστε.", "Αποσύνδεση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End
        End If
        Dim Privilages As Integer = CInt(DT.Rows(0)("userPrivilages"))

        ' Single quotes are doubled so that the typed text stays inside the SQL string literal.
        Dim SearchString = txtSearch.Text.Replace("'", "''")
        Dim SearchStringAM = txtSearchAM.Text.Replace("'", "''")
        Dim AMFilter As String = ""

        ' P1 lets a temporarily saved offence through only when the current teacher filed it. For
        ' example, a draft by another teacher is dropped, except at level 0, which sees every
        ' draft.
        Dim P1 = "(ofSavedTemp=0 OR (ofSavedTemp=1 AND ofTeacherName='" & TeacherName.Replace("'", "''") & "'))"
        If Privilages = 0 Then
            P1 = "(ofSavedTemp=0 OR ofSavedTemp=1)"
        End If

        ' The two variants differ only in the appended AM equality. AMFilter keeps that condition
        ' for the combo branch below, which rebuilds the query from scratch.
        If SearchStringAM = "" Then
            ' @find wraps the text in %, so an empty search becomes '%%'. That matches any
            ' non-null value and does not narrow the result. The inner joins mean an offence with
            ' no linked student is never found.
            sql = "DECLARE @find varchar(255) = '%" & SearchString & "%';" &
            "DECLARE @TN varchar(255) = '" & TeacherName.Replace("'", "''") & "';" &
                "SELECT OffenceID FROM tblOffences JOIN tblOffences_Students ON tblOffences.OffenceID=tblOffences_Students.of_st_OffenceID JOIN Students ON Students.StudentID=tblOffences_Students.ofStudentID " &
                "WHERE (OffenceID like @find OR ofTeacherName like @find OR OffenceName like @find OR OffenceDetails like @find" &
                " OR ofPun_TeacherBD like @find OR ofPun_Comments like @find OR ofPun_Punishment like @find OR AM like @find " &
                " OR LastName like @find " &
                " OR FirstName like @find " &
                " OR Class like @find " &
                " OR OMP like @find" &
                ") AND " & P1
        Else
            sql = "DECLARE @find varchar(255) = '%" & SearchString & "%';" &
            "DECLARE @TN varchar(255) = '" & TeacherName.Replace("'", "''") & "';" &
                "SELECT OffenceID FROM tblOffences JOIN tblOffences_Students ON tblOffences.OffenceID=tblOffences_Students.of_st_OffenceID JOIN Students ON Students.StudentID=tblOffences_Students.ofStudentID " &
                "WHERE (OffenceID like @find OR ofTeacherName like @find OR OffenceName like @find OR OffenceDetails like @find" &
                " OR ofPun_TeacherBD like @find OR ofPun_Comments like @find OR ofPun_Punishment like @find OR AM like @find " &
                " OR LastName like @find " &
                " OR FirstName like @find " &
                " OR Class like @find " &
                " OR OMP like @find" &
                ") AND " & P1 & " AND AM='" & SearchStringAM & "'"
            AMFilter = " AND AM='" & SearchStringAM & "'"
        End If
        ' Any non-blank combo replaces the query. The extra join on tblExtraDuties by class lets
        ' an offence match when @TN is a duty teacher of a linked student's class or the filer.
        ' Here @TN takes the teacher combo text, not the logged-in name.
        If cbTeacherBD.Text <> "" Or cbClassBD.Text <> "" Or cbStudent.Text <> "" Then
            sql = "DECLARE @find varchar(255) = '%" & SearchString & "%';" &
            "DECLARE @TN varchar(255) = '" & cbTeacherBD.Text.Replace("'", "''") & "';" &
                "SELECT OffenceID FROM tblOffences JOIN tblOffences_Students ON tblOffences.OffenceID=tblOffences_Students.of_st_OffenceID JOIN Students ON Students.StudentID=tblOffences_Students.ofStudentID JOIN tblExtraDuties ON dtclass=class " &
                "WHERE (OffenceID like @find OR ofTeacherName like @find OR OffenceName like @find OR OffenceDetails like @find" &
                " OR ofPun_TeacherBD like @find OR ofPun_Comments like @find OR ofPun_Punishment like @find OR AM like @find " &
                " OR LastName like @find " &
                " OR FirstName like @find " &
                " OR Class like @find " &
                " OR OMP like @find" &
                ") AND " & P1 & " AND (dtTeacherName=@TN OR ofTeacherName=@TN)" & AMFilter
            ' The class filter is appended with its quotes doubled.
            If cbClassBD.Text <> "" Then sql &= " AND Class ='" & cbClassBD.Text.Replace("'", "''") & "'"
            If cbStudent.Text <> "" Then
                ' Student combo items have the form "AM LastName FirstName", built in
                ' cbClassBD_SelectedIndexChanged. Splitting at the first space recovers the AM.
                Dim SelectedStudentAM As String = cbStudent.SelectedItem.ToString()

                'Check if the string is not null or empty
                If Not String.IsNullOrWhiteSpace(SelectedStudentAM) Then
                    'Perform the split and retrieve the first part
                    Dim SelectedStudent As String = SelectedStudentAM.Split(" "c)(0)

                    ' The AM is mapped back to a StudentID through the cached student table,
                    ' taking the first match.
                    Dim AllStudentsWSpecificAM = (From st In Students_
                                                  Where st.Item("AM") = SelectedStudent
                                                  Select st.Item("StudentID")).FirstOrDefault

                    sql &= " AND ofStudentID = " & AllStudentsWSpecificAM
                End If
            End If
        End If


        ' The joins return one row per student (and per duty in the combo branch), so sql_OIDs may
        ' repeat IDs. Only membership is tested later, so repeats are harmless.
        Dim sql_IDsTable As DataTable = RunSqlAccessR(sql)
        Dim sql_OIDs As List(Of Object) = (From sql_IDs In sql_IDsTable
                                           Select sql_IDs.Item("OffenceID")).ToList
        ' The user's own filings are selected newest first, with Greek column aliases that the
        ' grid code below looks up by name.
        sql = "SELECT OffenceID, ofTeacherName AS Καταγγέλλων, ofFiledDate AS [Ημερ. Καταχώρησης], OffenceName AS Παράπτωμα, ofSavedTemp AS [Προσωρινά Αποθηκευμένη] FROM tblOffences " &
                        "WHERE ofTeacherName='" & TeacherName.Replace("'", "''") & "' " &
                        "ORDER BY ofFiledDate DESC;"
        DT = RunSqlAccessR(sql)
        ' Only own offences that also matched the search are kept.
        Dim Temp = From r As DataRow In DT
                   Where sql_OIDs.Contains(r.Item("OffenceID"))

        ' CopyToDataTable throws on an empty sequence. Clearing the original table instead keeps
        ' its columns, so the grid still shows headers and the column lookups below still find
        ' them.
        If Temp.Count > 0 Then
            DT = Temp.CopyToDataTable
        Else
            DT.Clear()
        End If

        dgvMyOffences.DataSource = DT
        ' The filer column is hidden because every row here belongs to the user.
        dgvMyOffences.Columns("Καταγγέλλων").Visible = False
        dgvMyOffences.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvMyOffences.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvMyOffences.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True

        dgvMyOffences.AutoResizeRows()

        ' The own grid is coloured with one grouped query rather than the per-row work of
        ' SetColoursToDgv.
        SetColoursToDgv2(dgvMyOffences)

        ' When nothing was current before, CurrentlySelectedRow is 0 and row 0 is selected.
        SelectAppropriateRow(CurrentlySelectedRow, dgvMyOffences)

        '2. Filling all offences
        If Not IsNothing(dgvOtherOffences.CurrentRow) Then CurrentlySelectedRow = dgvOtherOffences.CurrentRow.Index
        ' CurrentlySelectedRow is only overwritten when the class grid has a current row, so
        ' otherwise the own grid's index carries over.
        dgvOtherOffences.DataSource = Nothing
        ' Levels 2 and 3 see only finalised offences, without the draft column. Every other level
        ' sees all offences with it.
        If Privilages = 2 Or Privilages = 3 Then
            sql = "SELECT OffenceID, ofTeacherName AS Καταγγέλλων, ofFiledDate AS [Ημερ. Καταχώρησης], OffenceName AS Παράπτωμα " &
                            "FROM tblOffences WHERE ofSavedTemp=0 ORDER BY ofFiledDate DESC;"
        Else
            sql = "SELECT OffenceID, ofTeacherName AS Καταγγέλλων, ofFiledDate AS [Ημερ. Καταχώρησης], OffenceName AS Παράπτωμα, ofSavedTemp AS [Προσωρινά Αποθηκευμένη] " &
                            "FROM tblOffences ORDER BY ofFiledDate DESC;"
        End If
        DT = RunSqlAccessR(sql)
        Temp = From r As DataRow In DT
               Where sql_OIDs.Contains(r.Item("OffenceID"))
        If Temp.Count > 0 Then
            DT = Temp.CopyToDataTable
        Else
            DT.Clear()
        End If
        ' This table feeds the all-offences grid. dgvOtherOffences stays unbound here and is
        ' filled below only if the class section finds students.
        dgvAllOffences.DataSource = DT


        ' The layout settings are applied only when the bound table has an OffenceID column.
        If Not IsNothing(dgvAllOffences.Columns("OffenceID")) Then
            dgvAllOffences.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgvAllOffences.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvAllOffences.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvAllOffences.AutoResizeRows()
        End If

        'Now Deal with BD offences (Mαθητής Δ.Δ. Διοικητικός  ΒΔ)
        sql = "SELECT ofStudentID FROM tblOffences_Students;"
        ' Every student-offence link is read here, regardless of the search. Visibility is
        ' narrowed later through sql_OIDs.
        DT = RunSqlAccessR(sql)
        ' The array is grown one slot at a time with ReDim Preserve. It stays Nothing when there
        ' are no links, which skips the whole class section.
        Dim Classes_Teachers() As String = Nothing
        Dim counter = 0
        For Each row As DataRow In DT.Rows
            ReDim Preserve Classes_Teachers(counter)
            Classes_Teachers(counter) = row("ofStudentID")
            counter += 1
        Next row

        If Not IsNothing(Classes_Teachers) Then
            ' These are the classes of all students who have any offence.
            Dim ClassList = (From Students In Students_
                             Where Classes_Teachers.Contains(Students("StudentID"))
                             Select Students.Item("Class")).Distinct.ToList


            sql = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
            DT = RunSqlAccessR(sql)

            ' These are the approved duties of any type in those classes, projected to class,
            ' teacher and type.
            Dim TeacherDutyClassList = From ExtraDuty As DataRow In DT
                                       Where ClassList.Contains(ExtraDuty("dtClass"))
                                       Select dtClass = ExtraDuty.Item("dtClass"), dtTeacherName = ExtraDuty.Item("dtTeacherName"), dtType = ExtraDuty.Item("dtType")
            ' The join yields one row per student per duty of the student's class, ordered by
            ' class and name.
            Dim Query1 = From Students In Students_
                         Join Duty In TeacherDutyClassList
                         On Students("Class") Equals Duty.dtClass
                         Where Classes_Teachers.Contains(Students("StudentID"))
                         Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName")
                         Select StudentID = Students("StudentID"), [Class] = Students("Class"), AM = Students("AM"), LastName = Students("LastName"), FirstName = Students("FirstName"), Duty.dtTeacherName, Duty.dtType
            Dim Bds_Teachers As DataTable = Nothing
            ' These are the students whose class has a duty held by the current teacher.
            Dim Query = From q In Query1
                        Where q.dtTeacherName = TeacherName
                        Select (q.StudentID)
            Dim Bds_TeachersList = Query.ToList
            If Bds_TeachersList.Any Then
                'Βρήκε Β.Δ. για να εμφανίσει... Οι Συνάδελφοι Β.Δ. πέραν του Διαχειριστή μπορούν να δουν όλες τις καταγγελίες του ΒΔ και όχι μόνο αυτές που προβλήθηκαν
                Dim BDs As String = String.Join(",", Bds_TeachersList)

                ' Level 5 sees the ofViewedByTec flag as the read column, and every other level
                ' sees ofViewedByBD.
                Dim Viewed = If(Privilages <> 5, "ofViewedByBD", "ofViewedByTec")
                sql = "SELECT DISTINCT O.OffenceID, O.ofTeacherName AS Καταγγέλλων, O.ofFiledDate AS [Ημερ. Καταχώρησης], O.OffenceName AS Παράπτωμα, " &
                  $"OS.{Viewed} AS [Διαβάστηκε] " &
                  "FROM tblOffences O INNER JOIN tblOffences_Students OS ON O.OffenceID = OS.of_st_OffenceID WHERE O.ofSavedTemp = 0 " &
                  $"AND OS.ofStudentID IN ({BDs})"

                DT = RunSqlAccessR(sql)
                ' The rows are kept only if they matched the search, then re-sorted by date,
                ' newest first. Field(Of Integer) requires OffenceID to come back as an integer.
                Dim DT_Temp = From row In DT
                              Where sql_OIDs.Contains(row.Field(Of Integer)("OffenceID"))
                              Order By row.Field(Of DateTime)("Ημερ. Καταχώρησης") Descending
                              Select row
                ' Clone copies the schema without rows, for the same empty-sequence reason as
                ' above.
                If DT_Temp.Any Then
                    Bds_Teachers = DT_Temp.CopyToDataTable
                Else
                    Bds_Teachers = DT.Clone
                End If

                dgvOtherOffences.DataSource = Nothing
                dgvOtherOffences.DataSource = Bds_Teachers

                With dgvOtherOffences
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                    'Check if the column exists before attempting to set AutoSizeMode
                    If .Columns.Contains("Παράπτωμα") Then
                        .Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        .Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    End If
                    .AutoResizeRows()
                End With
            End If
        End If


        ' Both non-own grids use the per-row colouring. An unbound dgvOtherOffences has no rows
        ' and is left as is.
        SetColoursToDgv(dgvOtherOffences)
        SetColoursToDgv(dgvAllOffences)

        ' This reuses whichever index was captured last, as noted above.
        SelectAppropriateRow(CurrentlySelectedRow, dgvOtherOffences)


        ' The requested offence wins over the restored selection. The loop scans every row, and if
        ' none matches, the restored current cell stays.
        If OffenceID <> -1 Then
            TabOff.SelectedTab = MyClassOff
            For Each row As DataGridViewRow In dgvOtherOffences.Rows
                If row.Cells("OffenceID").Value = OffenceID Then
                    dgvOtherOffences.CurrentCell = (row.Cells("Παράπτωμα"))
                End If
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores a selection by index: it clamps to the last row and looks for a row whose Παράπτωμα
    ''' cell is visible, first forward, then backward from the end. For example, with 5 rows and
    ''' index 7 the forward loop stops at once, the index is not equal to 5, so row 4 is selected.
    ''' -1 or an empty grid does nothing.
    ''' </summary>
    Private Sub SelectAppropriateRow(CurrentlySelectedRow As Integer, dgv As DataGridView)
        If CurrentlySelectedRow <> -1 Then
            If dgv.RowCount > 0 Then
                Dim b As Boolean = False
                ' The index inside Rows() is clamped because And evaluates both sides. Without the
                ' clamp, Rows(5) on a 5-row grid would throw before the bound test fails.
                While (Not dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells.Item("Παράπτωμα").Visible) And CurrentlySelectedRow <= dgv.RowCount - 1
                    CurrentlySelectedRow += 1
                End While

                'At this stage CrSR points to the first visible row of not more
                'CrSR could not select the last line cause the loop stops at that row with is equal to VisCount
                'This loop from that position backwards
                If CurrentlySelectedRow = dgv.RowCount Then
                    ' The backward scan starts from the clamped last row. Reaching -1 means no
                    ' visible row, and nothing is selected.
                    While (Not dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells.Item("Παράπτωμα").Visible) And CurrentlySelectedRow >= 0
                        CurrentlySelectedRow -= 1
                        If CurrentlySelectedRow < 0 Then Exit While
                    End While
                    If Not CurrentlySelectedRow < 0 Then b = True
                Else
                    b = True
                End If
                If b Then
                    ' The same clamp keeps the final index within range.
                    dgv.CurrentCell = dgv.Rows(If(CurrentlySelectedRow <= dgv.RowCount - 1, CurrentlySelectedRow, dgv.RowCount - 1)).Cells("Παράπτωμα")
                End If
            End If
        End If
    End Sub
    'Click

    Private Sub DgvMyOffences_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMyOffences.CellDoubleClick
        ' RowIndex -1 is the header row.
        If e.RowIndex = -1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' The offence dialog is shown modally and disposed once it closes.
        Dim FrmOffence As New Melvirel.Frmoffense(dgvMyOffences.CurrentRow.Cells("OffenceID").Value)
        FrmOffence.ShowDialog()
        FrmOffence.Dispose()

        ' The reload picks up any changes made in the dialog. The following call then overrides
        ' the selection LoadData restored, using the clicked row index.
        LoadData()
        SelectAppropriateRow(e.RowIndex, sender)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DgvOtherOffences_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOtherOffences.CellDoubleClick,
    dgvAllOffences.CellDoubleClick
        If e.RowIndex = -1 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' This handler serves two grids. sender is late-bound, so CurrentRow comes from whichever
        ' grid was clicked.
        Dim FrmOffence As New Melvirel.Frmoffense(sender.CurrentRow.Cells("OffenceID").Value)
        FrmOffence.ShowDialog()
        FrmOffence.Dispose()

        LoadData()
        SelectAppropriateRow(e.RowIndex, sender)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Colours each row of the given grid in passes that overwrite one another. The first pass is
    ''' red/orange by unviewed duties. In the grids it handles, the row is then recoloured
    ''' red/orange by ofViewedByBD, then green when every relevant punishment is finalised, and
    ''' finally white for drafts. All lookups run against tables fetched once at the start.
    ''' </summary>
    Private Sub SetColoursToDgv(dgv As DataGridView)

        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        Dim TempDT As DataTable

        Dim IAmAdminSEAOREC As Boolean = False
        ' CurrentStatus holds the privilege level. The initial 5 is always overwritten from the
        ' query.
        Dim CurrentStatus As Integer = 5


        'Fetch user privileges
        sql = "SELECT userPrivilages FROM tblUsers WHERE xGUID='" & My.Settings.xGUID & "'"
        TempDT = RunSqlAccessR(sql)

        ' Rows(0) is read without a count check.
        IAmAdminSEAOREC = (TempDT.Rows(0)("userPrivilages") = 0)
        CurrentStatus = CInt(TempDT.Rows(0)("userPrivilages"))
        ' Fetch extra duties
        sql = "SELECT * FROM tblExtraDuties WHERE dtApproved=1;"
        Dim tblExtraDuties_ As DataTable = RunSqlAccessR(sql)

        ' Fetch offence students not yet viewed
        sql = "SELECT [ofStudentID], dtTeacherName, dtType, OffenceID FROM [tblOffences_Students] " &
              "INNER JOIN [tblOffences] ON [tblOffences_Students].of_st_OffenceID = [tblOffences].[OffenceID]  " &
              "INNER JOIN [Students] ON [Students].StudentID = [tblOffences_Students].ofStudentID " &
              "INNER JOIN [tblExtraDuties] ON [tblExtraDuties].dtClass = [Students].Class " &
              "WHERE dtApproved = 1 And [tblOffences].[ofSavedTemp] = 0 AND " &
              "((dtType=3 and ofViewedByBD=0) or (dtType=5 and ofViewedBySEA=0) or (dtType=2 and ofViewedByTec=0))"
        ' This returns one row per offence, student and duty whose type's own viewed flag is still
        ' 0. Type 3 pairs with ofViewedByBD, type 5 with ofViewedBySEA, and type 2 with
        ' ofViewedByTec.
        Dim tblOffences_StudentsExtraDuties As DataTable = RunSqlAccessR(sql)
        ' Fetch offence students

        sql = "SELECT of_st_OffenceID, ofStudentID, ofPun_SavedTemp, ofViewedByBD FROM tblOffences_Students;"
        Dim OffencesStudents As DataTable = RunSqlAccessR(sql)

        ' Fetch saved temp offences
        sql = "SELECT COUNT(*) AS cnt, OffenceID FROM [tblOffences] WHERE [tblOffences].ofSavedTemp=1 Group By OffenceID"
        ' Grouping by OffenceID gives one row per draft offence. Only the presence of a row is
        ' used below.
        Dim tblSvdTmp As DataTable = RunSqlAccessR(sql)


        'NOW TO MAIN PROCESS

        For Each row As DataGridViewRow In dgv.Rows
            'Eεδώ κατά προτεραιότητα
            '1. Δεν έχει καμμία ποινή επιλεγεί προς επιβολή - Λευκή γραμμή. Δεν έχει γίνει αντιληπτό όρισμα ΕΠ σε άλλο ρόλο ότι το πεδίο ποινή ενημερώνεται και για άλλους, }
            'οπότε η δουλειά γίνεται στο backend από το user που αποθηκεύει μια καταγγελία. Εδώ απλά μόνο εμφανίζουμε. Επίσης δεν έχει γίνει αντιληπτό όρισμα ΕΠ σε άλλο ρόλο ότι η 
            'καταγγελία αποθηκεύει νήματα. Ακριβώς το ίδιο ως η αποθήκευση κειμένου στο πεδίο ποινή. ]
            'Το Admin Δε χρειάζεται να επιλέξει ποινή. Άρα βλέπει ως γενικός χρήστης εκτός αν αποθήκευσε προς απόκρυψη

            sql = "OffenceID=" & row.Cells("OffenceID").Value
            ' DataTable.Select takes a filter expression, here "OffenceID=<id>", built in the
            ' reused sql variable.
            Dim tblOffences_StudentsExtraDuty() As DataRow = tblOffences_StudentsExtraDuties.Select(sql)
            If tblOffences_StudentsExtraDuty.Length > 0 Then
                TempDT = tblOffences_StudentsExtraDuty.CopyToDataTable
            Else
                TempDT = Nothing
            End If

            ' At least one unviewed duty row gives red, otherwise orange. Later passes may
            ' override this.
            If Not IsNothing(TempDT) Then
                '2. Έχει επιλεγεί τουλάχιστον μια ποινή, αλλά η καταγγελία δεν την έχουν δει όλοι οι Β.Δ - Κόκκινη γραμμή
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Red
                Next
            Else
                '3. Έχουν δει όλοι οι Β.Δ - Έχει επιλεγεί τουλάχιστον μια ποινή αλλά δεν έχουν όλοι αποδεχθεί - Πορτοκαλί
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Orange
                Next
            End If


            'Για τους υπολοίπους (Ρόλοι: Επικυρωτής, Διοίκηση, Γραμματεια + όλους)

            Dim StudentIDs As List(Of Object) = (From tblOffences_Students In OffencesStudents
                                                 Where tblOffences_Students("of_st_OffenceID") = row.Cells("OffenceID").Value
                                                 Select tblOffences_Students("ofStudentID")).ToList
            ' These are the StudentIDs linked to this row's offence, copied into a growing array
            ' as in LoadData.
            Dim Classes_Teachers() As String = Nothing

            Dim counter = 0
            For Each ofStudentID In StudentIDs
                ReDim Preserve Classes_Teachers(counter)
                Classes_Teachers(counter) = ofStudentID
                counter += 1
            Next ofStudentID

            ' Nothing means the offence has no linked students, so only the draft check below can
            ' still change the colour.
            If Not IsNothing(Classes_Teachers) Then
                If Classes_Teachers.Length > 0 Then
                    Dim ClassList = (From Students In Students_
                                     Where Classes_Teachers.Contains(Students("StudentID"))
                                     Order By Students("Class")
                                     Select Students.Item("Class")).Distinct.ToList

                    ' VB And binds tighter than Or. The filter therefore reads: class in
                    ' ClassList, and either (type 2, 3 or 5 and held by the current teacher) or
                    ' level ≤ 3. So users at level 3 or below count every duty in those classes.
                    Dim TeacherDutyClassList = From ExtraDuty In tblExtraDuties_
                                               Where ClassList.Contains(ExtraDuty.Item("dtClass")) And
                                               ((ExtraDuty.Item("dtType") = 2 Or ExtraDuty.Item("dtType") = 3 Or ExtraDuty.Item("dtType") = 5) And
                                               ExtraDuty.Item("dtTeacherName") = TeacherName Or (CurrentStatus < 4 And CurrentStatus <= 3))
                                               Order By ExtraDuty.Item("dtClass")
                                               Select dtClass = ExtraDuty.Item("dtClass"), dtTeacherName = ExtraDuty.Item("dtTeacherName"),
                                                   dtType = ExtraDuty.Item("dtType")

                    ' These are the offence's students whose class has one of those duties.
                    Dim StudentDuties = (From Students In Students_
                                         Join Duty In TeacherDutyClassList
                                             On Students("Class") Equals Duty.dtClass
                                         Where Classes_Teachers.Contains(Students("StudentID"))
                                         Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName")
                                         Select StudentID = Students.Item("StudentID"), [Class] = Students.Item("Class"), AM = Students.Item("AM"),
                                            LastName = Students.Item("LastName"), FirstName = Students.Item("FirstName")).Distinct()

                    ' Both flags start True. With no matching students they stay True, and the row
                    ' ends green unless it is a draft.
                    Dim AllSeen As Boolean = True
                    Dim AllAccepted As Boolean = True
                    For Each StudentDuty In StudentDuties
                        ' Check if the punishment is not temporarily saved for the given criteria
                        Dim CheckViewdByBD = From tblOffences_Students In OffencesStudents
                                             Where tblOffences_Students("of_st_OffenceID") = row.Cells("OffenceID").Value And
                                                   tblOffences_Students("ofStudentID") = StudentDuty.StudentID
                                             Select tblOffences_Students("ofPun_SavedTemp")



                        ' AllSeen stays True only while the first matching link of every student
                        ' has ofPun_SavedTemp false.
                        AllSeen = AllSeen And Not CheckViewdByBD(0)

                        ' Check if all offences are viewed by BD for the given criteria
                        If dgv.Name = "dgvAllOffences" Or dgv.Name = "dgvOtherOffences" Then
                            'Για προβολή όλα, προβολή παραπτωμάτων Δ.Δ. και καταγγελίες Δ.
                            Dim CheckViewdByBDorNRR = From tblOffences_Students In OffencesStudents
                                                      Where tblOffences_Students("of_st_OffenceID") = row.Cells("OffenceID").Value And
                                                            tblOffences_Students("ofStudentID") = StudentDuty.StudentID
                                                      Select tblOffences_Students("ofViewedByBD")

                            ' AllAccepted stays True only while every such link has ofViewedByBD
                            ' set.
                            AllAccepted = AllAccepted And CheckViewdByBDorNRR(0)
                        End If
                    Next StudentDuty
                    ' For these two grids, red/orange is recomputed from ofViewedByBD, replacing
                    ' the first pass.
                    If dgv.Name = "dgvAllOffences" Or dgv.Name = "dgvOtherOffences" Then
                        If AllAccepted Then
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Orange
                            Next
                        Else
                            For Each cell As DataGridViewCell In row.Cells
                                cell.Style.BackColor = Color.Red
                            Next
                        End If
                    End If
                    ' Green is applied after red/orange, so finalised punishments override the
                    ' viewing state.
                    If AllSeen Then
                        For Each cell As DataGridViewCell In row.Cells
                            cell.Style.BackColor = Color.Green
                        Next
                    End If
                End If
            End If

            ' The draft check comes last, so a temporarily saved offence is white whatever was set
            ' before.
            Dim savedTempCounts = From SvdTmp In tblSvdTmp
                        Where SvdTmp.Item("OffenceID") = row.Cells("OffenceID").Value
                        Select SvdTmp.Item("cnt")
            Dim savedTempList As List(Of Object) = savedTempCounts.ToList

            If savedTempList.Count > 0 Then
                ' Cell-level Style takes precedence over the row's DefaultCellStyle that
                ' SetColoursToDgv2 uses.
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.White
                Next
            End If
        Next row

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Σύγκριση αριθμού μαθητών που έχουν ενημερωθεί με αριθμό Δ.Δ. που έχουν δει την καταγγελία
    ''' </summary>
    ''' <param name="dgv"></param>
    Private Sub SetColoursToDgv1(dgv As DataGridView)
        ' Colours by running three queries per row, each later match overriding the previous
        ' colour.
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String
        Dim TempDT As DataTable
        For Each row As DataGridViewRow In dgv.Rows
            'Ποιός έχει δει την καταγγελία
            sql = "SELECT * FROM [tblOffences_Students] WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value &
                                " AND(" &
                                " (SELECT COUNT(ofViewedByBD)" &
                                " FROM [tblOffences_Students]" &
                                " WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value & ") =" &
                                " (SELECT COUNT(ofViewedByBD)" &
                                " FROM [tblOffences_Students]" &
                                " WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value &
                                " AND ofViewedByBD=1)" &
                                " )"

            ' The query returns the offence's links only when all its non-null ofViewedByBD values
            ' are 1, which gives orange. Otherwise, including an offence with no links, the row is
            ' red.
            TempDT = RunSqlAccessR(sql)
            If TempDT.Rows.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Orange
                Next
            Else
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Red
                Next
            End If

            'Υπολογίζει την ποινή
            sql = "SELECT * FROM [tblOffences_Students] WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value &
                            " AND(" &
                            " (SELECT COUNT(ofPun_SavedTemp)" &
                            " FROM [tblOffences_Students]" &
                            " WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value & ") =" &
                            " (SELECT COUNT(ofPun_SavedTemp)" &
                            " FROM [tblOffences_Students]" &
                            " WHERE [tblOffences_Students].of_st_OffenceID=" & row.Cells("OffenceID").Value &
                            "  AND tblOffences_Students.ofPun_SavedTemp=0" &
                            " AND ofViewedByBD=1)" &
                            " )"

            ' Rows are returned only when every non-null ofPun_SavedTemp link is also 0 and
            ' viewed. For example, 3 links with 2 finalised give no rows and no green.
            TempDT = RunSqlAccessR(sql)
            If TempDT.Rows.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Green
                Next
            End If

            'Και τέλος είναι προσωρινά αποθηκευμένο να μην έχει γραμμή προβολής
            sql = "SELECT * FROM [tblOffences] WHERE [tblOffences].OffenceID=" & row.Cells("OffenceID").Value & " AND [tblOffences].ofSavedTemp=1"
            ' Drafts are white, overriding both earlier checks.
            TempDT = RunSqlAccessR(sql)
            If TempDT.Rows.Count > 0 Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.White
                Next
            End If
        Next row
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Colours the rows of a grid with a single query for all its offences
    ''' </summary>
    ''' <param name="dgv"></param>
    Private Sub SetColoursToDgv2(dgv As DataGridView)
        ' An empty grid would produce "IN ()", which is not valid SQL, so it exits early.
        If dgv.Rows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        ' Collect all OffenceIDs from the DataGridView rows into a list
        Dim offenceIDs As New List(Of String)
        For Each row As DataGridViewRow In dgv.Rows
            ' The placeholder new row has no OffenceID and is skipped.
            If Not row.IsNewRow Then
                offenceIDs.Add(row.Cells("OffenceID").Value.ToString())
            End If
        Next

        ' Create a comma-separated string of OffenceIDs for the SQL IN clause
        Dim offenceIDsString As String = String.Join(",", offenceIDs)

        ' SQL query to get all required data in one go
        Dim sql As String = "SELECT O.OffenceID, O.ofSavedTemp, SUM(CASE WHEN OS.ofViewedByBD = 1 THEN 1 ELSE 0 END) as ViewedCount, " &
                            "SUM(CASE WHEN OS.ofPun_SavedTemp = 0 AND OS.ofViewedByBD = 1 THEN 1 ELSE 0 END) as ProcessedCount, " &
                            "COUNT(OS.of_st_OffenceID) as TotalStudents " &
                            "FROM tblOffences O " &
                            "LEFT JOIN tblOffences_Students OS ON O.OffenceID = OS.of_st_OffenceID " &
                            "WHERE O.OffenceID IN (" & offenceIDsString & ") " &
                            "GROUP BY O.OffenceID, O.ofSavedTemp"

        ' Execute SQL query and store results in DataTable
        Dim dt As DataTable = RunSqlAccessR(sql)

        ' Convert DataTable to a dictionary for easier access
        Dim offenceDataDict As Dictionary(Of Integer, DataRow) = dt.AsEnumerable().ToDictionary(
            Function(r As DataRow) r.Field(Of Integer)("OffenceID"),
            Function(r As DataRow) r
        )

        ' Loop through each row in the DataGridView and set the background color based on the SQL results
        dgv.SuspendLayout() ' Suspend layout updates to improve performance
        For Each row As DataGridViewRow In dgv.Rows
            ' Rows whose ID was not returned keep their existing colour.
            Dim currentOffenceID As Integer = CInt(row.Cells("OffenceID").Value)

            ' Check if the current offenceID exists in the dictionary
            If offenceDataDict.ContainsKey(currentOffenceID) Then
                Dim offenceData As DataRow = offenceDataDict(currentOffenceID)
                Dim isSavedTemp As Boolean = CBool(offenceData("ofSavedTemp"))
                Dim viewedCount As Integer = CInt(offenceData("ViewedCount"))
                Dim processedCount As Integer = CInt(offenceData("ProcessedCount"))
                Dim totalStudents As Integer = CInt(offenceData("TotalStudents"))

                ' The priority is white for drafts, then green when every linked student is
                ' processed, then orange when all are viewed, else red. For example, 3 students, 3
                ' viewed and 2 processed gives orange. With no students, TotalStudents is 0 from
                ' the LEFT JOIN, and the row is red unless it is a draft.
                Dim rowColor As Color = Color.Red ' Default color

                If isSavedTemp Then
                    rowColor = Color.White
                ElseIf totalStudents > 0 AndAlso processedCount = totalStudents Then
                    rowColor = Color.Green
                ElseIf totalStudents > 0 AndAlso viewedCount = totalStudents Then
                    rowColor = Color.Orange
                End If

                ' Set the background color for the entire row
                row.DefaultCellStyle.BackColor = rowColor
            End If
        Next
        ' Layout updates suspended before the loop are resumed after all rows are coloured.
        dgv.ResumeLayout() ' Resume layout updates
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DgvOtherOffences_Sorted(sender As Object, e As EventArgs) Handles dgvOtherOffences.Sorted, dgvAllOffences.Sorted
        ' Row colours do not follow a re-sort, so they are recomputed against the new row order.
        ' sender is late-bound and is one of the two grids.
        SetColoursToDgv(sender)
        sender.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        sender.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        sender.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        sender.AutoResizeRows()
    End Sub
    Private Sub DgvMyOffences_Sorted(sender As Object, e As EventArgs) Handles dgvMyOffences.Sorted
        ' The own grid is recoloured with the same grouped query used when it was loaded.
        SetColoursToDgv2(dgvMyOffences)
        dgvMyOffences.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dgvMyOffences.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvMyOffences.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgvMyOffences.AutoResizeRows()
    End Sub


    Private Sub TabOff_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabOff.SelectedIndexChanged
        ' Switching tabs recolours the two non-own grids but not the own grid.
        SetColoursToDgv(dgvOtherOffences)
        SetColoursToDgv(dgvAllOffences)
    End Sub
    'TextChanged

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged, txtSearchAM.TextChanged
        Me.Cursor = Cursors.WaitCursor
        ' Every keystroke in either search box runs a full reload with its several queries.
        LoadData()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim dgv As DataGridView = Nothing
        Dim SelOffID As Integer = -1

        ' The grid to print is picked from whichever tab page is visible.
        If MyOff.Visible = True Then
            dgv = dgvMyOffences
        Else
            If MyClassOff.Visible = True Then
                dgv = dgvOtherOffences
            Else
                If AllOff.Visible = True Then dgv = dgvAllOffences
            End If
        End If
        Dim SelectedRows As DataGridViewSelectedRowCollection = dgv.SelectedRows
        If SelectedRows.Count > 0 Then
            ' The dialog is created with -1 only to drive printing. It receives the selected
            ' OffenceIDs and, when an AM is typed, one StudentID, or -1 if no student has that AM.
            Dim FrmOffence As New Melvirel.Frmoffense(-1)
            FrmOffence.OffenceIDsToPrint = New List(Of String)
            If txtSearchAM.Text <> "" Then
                FrmOffence.StudentIDsToPrint = New List(Of Integer)
                Dim StudentID_ = (From st In Students_
                                  Where st.Item("AM") = txtSearchAM.Text
                                  Select st.Item("StudentID")).ToList

                Dim StudentID As Integer = -1
                If StudentID_.Count > 0 Then StudentID = StudentID_(0)

                FrmOffence.StudentIDsToPrint.Add(StudentID)
            End If
            For Each row As DataGridViewRow In SelectedRows
                ' SelOffID is an Integer added to a List(Of String), so VB converts it to its text
                ' form.
                SelOffID = row.Cells("OffenceID").Value
                FrmOffence.OffenceIDsToPrint.Add(SelOffID)
            Next
            FrmOffence.PrintOffence()
        End If


    End Sub


    'ComboBox
    Private Sub cbTeacherBD_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTeacherBD.SelectedIndexChanged
        ' tblExtraDuties_ is filled lazily before its first use.
        If IsNothing(tblExtraDuties_) Then CopyTabletblExtraDuties_()
        Dim Teachers As String = cbTeacherBD.SelectedItem.ToString
        ' These are the classes where the chosen teacher holds an approved type 3 duty. Choosing
        ' the blank entry matches no teacher name and leaves only the blank class.
        Dim ClassList = From ExtraDuty In tblExtraDuties_
                        Where ExtraDuty("dtType") = 3 AndAlso
                         ExtraDuty("dtApproved") AndAlso
                         ExtraDuty("dtTeacherName") = Teachers
                        Order By ExtraDuty("dtClass")
                        Select ExtraDuty("dtClass")


        Dim ClassList1 As List(Of Object) = ClassList.Distinct.ToList

        ClassList1.Insert(0, "")
        cbClassBD.DataSource = ClassList1
        ' Setting SelectedIndex raises cbClassBD_SelectedIndexChanged, which rebuilds the student
        ' list and in turn triggers a reload.
        cbClassBD.SelectedIndex = 0

    End Sub

    Private Sub cbClassBD_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbClassBD.SelectedIndexChanged
        ' A blank class matches no student because of the non-empty check, so the list holds only
        ' the blank entry.
        Dim KLass As String = cbClassBD.SelectedItem.ToString
        Dim Query1 = From st In Students_
                     Where st.Item("Class") = KLass And st.Item("Class") <> ""
                     Order By st.Item("LastName"), st.Item("FirstName")

        ' Items are built as "AM LastName FirstName". LoadData splits this text at the first space
        ' to get the AM back.
        Dim StudentsList2As = (From st In Query1 Select st.Item("AM") & " " & st.Item("LastName") & " " & st.Item("FirstName")).Distinct.ToList
        StudentsList2As.Insert(0, "")
        cbStudent.DataSource = StudentsList2As
        ' Selecting the blank entry raises cbStudent_SelectedIndexChanged, so every class change
        ' ends in a reload.
        cbStudent.SelectedIndex = 0
    End Sub

    Private Sub cbStudent_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStudent.SelectedIndexChanged
        ' The shared text handler ignores its arguments, so Nothing is passed for both.
        txtSearch_TextChanged(Nothing, Nothing)
    End Sub

End Class
