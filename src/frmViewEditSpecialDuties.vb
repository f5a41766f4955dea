' Shows the extra duties stored in tblExtraDuties either by teacher or by class, and lets
' permitted users delete them, open the add and approval dialogs, and print a one-page report for
' the selected teacher or class. Load reads the whole table into tblExtraDuties_, and every grid
' and printout is then built in memory from that cache, counting only rows whose dtApproved is
' true. The radio-button handlers fill the left grid with distinct teacher names or class names,
' and selecting a row there makes DgvTeachersClasses_SelectionChanged fill the right grid with one
' line per duty type. The other handlers tell which mode is active from the left grid's column
' name ("Καθηγητής" or "Τμήμα"). After any delete, add or approval change, they reload the cache
' and rerun the active mode's handler so the view matches the database. Editing depends on the
' constructor flag AllowEdit, and the add controls also need the current user's userPrivilages to
' be 0.
Imports System.Drawing.Printing

Public Class FrmViewEditSpecialDuties
    ''' <summary>
    ''' In-memory copy of the whole tblExtraDuties table, filled by Load and refilled after every
    ''' delete, add or approval change. All listing, selection and printing code queries this cache
    ''' rather than the database, so it must be reloaded before a view is rebuilt, or the rebuilt
    ''' view will still show deleted rows.
    ''' </summary>
    Dim tblExtraDuties_ As DataTable

    ''' <summary>
    ''' Set only by the constructor. When it is false, Load detaches both double-click delete
    ''' handlers and hides the help labels and approval link, and the add controls stay hidden
    ''' whatever the user's privilege level.
    ''' </summary>
    Private AllowEdit As Boolean = False

    ''' <summary>
    ''' The edit flag is stored after InitializeComponent, so it is already set when the Load
    ''' handler runs.
    ''' </summary>
    Public Sub New(AllowEdt As Boolean)

        ' Αυτή η κλήση απαιτείται από το σχεδιαστή.
        InitializeComponent()

        ' Προσθέστε οποιονδήποτε κώδικα αρχικοποίησης μετά την κλήση InitializeComponent().
        AllowEdit = AllowEdt
    End Sub


    ''' <summary>
    ''' Builds teacher mode. It runs when rbTeachers is toggled and is also called directly to
    ''' rebuild after data changes. The handler acts only when rbTeachers is checked, so the
    ''' unchecking event raised when switching to classes does nothing.
    ''' </summary>
    Private Sub RbTeachers_CheckedChanged(sender As Object, e As EventArgs) Handles rbTeachers.CheckedChanged

        If rbTeachers.Checked Then
            ' With editing allowed, the two labels and the link explain the double-click deletes
            ' and the approval dialog. Without it, they are hidden so no action is offered.
            If AllowEdit Then
                lblDeleteAllDutiesFromTeacher.Text = "Πατήστε διπλό κλικ στο όνομα του καθηγητή για να διαγράψετε όλα τα επιπρόσθετα καθήκοντά του."
                lblDeleteAllDutiesFromTeacher.Visible = True
                lblDeleteExtraDutyFromTeacher.Text = "Πατήστε διπλό κλικ σε ένα επιπρόσθετο καθήκον για να το διαγράψετε από τον καθηγητή."
                lblDeleteExtraDutyFromTeacher.Visible = True

                llblApproveOrNot.Text = "Πατήστε εδώ για να εγκρίνετε/αναιρέσετε την έγκριση σε επιπρόσθετο καθήκον."
                llblApproveOrNot.Visible = True
            Else
                lblDeleteAllDutiesFromTeacher.Visible = False
                lblDeleteExtraDutyFromTeacher.Visible = False

                llblApproveOrNot.Visible = False
            End If

            ' The handler is detached while both grids are emptied, so clearing does not start a
            ' duties rebuild. The title gets the "nothing defined" text, which stays if no teacher
            ' row ends up selected.
            RemoveHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged
            dgvTeachersClasses.DataSource = Nothing
            dgvTeacherClassSpecialDuties.DataSource = Nothing
            lblSpecialDutiesTitle.Text = "Δεν έχουν οριστεί επιπρόσθετα καθήκοντα από κανένα καθηγητή."
            AddHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged

            ' Distinct approved teacher names in name order. A teacher whose duties are all
            ' unapproved is not listed. The query is deferred, so Count and the For Each below
            ' each evaluate it against the current cache.
            Dim dataRows = (From tblExtraDuties In tblExtraDuties_
                            Where tblExtraDuties("dtApproved")
                            Order By tblExtraDuties("dtTeacherName")).Select(Function(tblExtraDuties) tblExtraDuties("dtTeacherName")).Distinct()

            ' The grid's single column is named "Καθηγητής". Both double-click handlers and
            ' SelectionChanged detect teacher mode by this column name.
            Dim dtDuties = New DataTable
            dtDuties.Columns.Add("Καθηγητής", Type.GetType("System.String"))

            If dataRows.Count > 0 Then

                For Each dt As Object In dataRows
                    Dim dr = dtDuties.NewRow()
                    dr("Καθηγητής") = dt
                    dtDuties.Rows.Add(dr)
                Next
            End If
            ' Detaching here keeps binding and ClearSelection from raising the duties rebuild for
            ' intermediate states. The rebuild then runs exactly once, when row 0 is selected
            ' below.
            RemoveHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged
            ' Unlike class mode, the table is bound even when it has no rows. The column header
            ' therefore still exists, teacher mode is still recognised, and the print button
            ' reports that there is no data.
            dgvTeachersClasses.DataSource = dtDuties
            dgvTeachersClasses.ClearSelection()
            AddHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged
            ' Selecting row 0 raises SelectionChanged, which reads CurrentRow to fill the duties
            ' grid and replace the placeholder title.
            If dgvTeachersClasses.Rows.Count > 0 Then
                dgvTeachersClasses.Rows(0).Selected = True
            End If
            dgvTeachersClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvTeachersClasses.AutoResizeColumns()

        End If
    End Sub

    ''' <summary>
    ''' Builds class mode in the same way as teacher mode, listing distinct class names instead of
    ''' teacher names.
    ''' </summary>
    Private Sub RbClasses_CheckedChanged(sender As Object, e As EventArgs) Handles rbClasses.CheckedChanged

        If rbClasses.Checked Then
            If AllowEdit Then
                lblDeleteAllDutiesFromTeacher.Text = "Πατήστε διπλό κλικ στο τμήμα για να διαγράψετε όλα τα επιπρόσθετα καθήκοντά του."
                lblDeleteAllDutiesFromTeacher.Visible = True
                lblDeleteExtraDutyFromTeacher.Text = "Πατήστε διπλό κλικ σε ένα επιπρόσθετο καθήκον για να το διαγράψετε."
                lblDeleteExtraDutyFromTeacher.Visible = True

                llblApproveOrNot.Text = "Πατήστε εδώ για να εγκρίνετε/αναιρέσετε την έγκριση σε επιπρόσθετο καθήκον."
                llblApproveOrNot.Visible = True
            Else
                lblDeleteAllDutiesFromTeacher.Visible = False
                lblDeleteExtraDutyFromTeacher.Visible = False

                llblApproveOrNot.Visible = False
            End If
            ' Detached for the same reason as in teacher mode, so emptying the grids does not
            ' trigger the duties rebuild.
            RemoveHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged

            dgvTeachersClasses.DataSource = Nothing
            dgvTeacherClassSpecialDuties.DataSource = Nothing
            lblSpecialDutiesTitle.Text = "Δεν έχουν οριστεί επιπρόσθετα καθήκοντα σε τμήμα."
            AddHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged

            ' Rows with an empty dtClass are excluded, so duties not tied to a class never show in
            ' class mode, although teacher mode lists them.
            Dim dataRows = (From tblExtraDuties In tblExtraDuties_
                            Where tblExtraDuties("dtClass") <> "" And tblExtraDuties("dtApproved")
                            Order By tblExtraDuties("dtClass")).Select(Function(tblExtraDuties) tblExtraDuties("dtClass")).Distinct()

            Dim dtDuties = New DataTable
            dtDuties.Columns.Add("Τμήμα", Type.GetType("System.String"))

            ' The table is bound only when at least one class exists. Otherwise the grid keeps no
            ' columns, so neither column check in the other handlers matches and the placeholder
            ' title remains.
            If dataRows.Count > 0 Then

                For Each dt As Object In dataRows
                    Dim dr = dtDuties.NewRow()
                    dr("Τμήμα") = dt
                    dtDuties.Rows.Add(dr)
                Next
                RemoveHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged
                dgvTeachersClasses.DataSource = dtDuties
                dgvTeachersClasses.ClearSelection()
                AddHandler dgvTeachersClasses.SelectionChanged, AddressOf DgvTeachersClasses_SelectionChanged
                If dgvTeachersClasses.Rows.Count > 0 Then
                    dgvTeachersClasses.Rows(0).Selected = True
                End If
                dgvTeachersClasses.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgvTeachersClasses.AutoResizeColumns()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides which add controls to show, loads the cache, opens teacher mode and applies the
    ''' AllowEdit restrictions.
    ''' </summary>
    Private Sub FrmViewEditSpecialDuties_Load(sender As Object, e As EventArgs) Handles Me.Load

        Cursor = Cursors.WaitCursor
        ' A DataTable.Select filter for the user whose xGUID equals the stored setting, placed
        ' between single quotes.
        Dim SqlTxt = "xGUID = '" & My.Settings.xGUID & "'"
        Dim dr = tblUsers_.Select(SqlTxt)
        ' Only the first matching user row is checked. If none matches, the add button and combo
        ' box keep the visibility set in the designer.
        If dr.Count > 0 Then
            If dr(0)("userPrivilages") = 0 And AllowEdit Then
                cmdAddSpecialDuties.Visible = True
                cbTeacher.Visible = True
                ' The combo box gets every teacher's FullName in sorted order. SelectionChanged
                ' later moves it to the shown teacher, and the add dialog receives its text.
                cbTeacher.DataSource = (From Teachers In Teachers_
                                        Order By Teachers("FullName")).Select(Function(Teachers) Teachers("FullName")).ToList

            End If
        End If

        Dim SQL = "SELECT * FROM tblExtraDuties;"
        ' The cache must be filled before rbTeachers is checked, because RbTeachers_CheckedChanged
        ' queries tblExtraDuties_.
        tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)

        rbTeachers.Checked = True

        ' The double-click handlers are attached through Handles clauses, so RemoveHandler is what
        ' turns off both delete paths in read-only use.
        If Not AllowEdit Then
            RemoveHandler dgvTeachersClasses.CellDoubleClick, AddressOf DgvTeachersClasses_CellDoubleClick
            RemoveHandler dgvTeacherClassSpecialDuties.CellDoubleClick, AddressOf DgvTeacherClassSpecialDuties_CellDoubleClick

            lblDeleteAllDutiesFromTeacher.Visible = False
            lblDeleteExtraDutyFromTeacher.Visible = False

            llblApproveOrNot.Visible = False
        End If
        Cursor = Cursors.Default
        SetSelect(Me)
    End Sub

    ''' <summary>
    ''' Double-clicking a teacher or class in the left grid deletes every duty stored for it, after
    ''' the user confirms.
    ''' </summary>
    Private Sub DgvTeachersClasses_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTeachersClasses.CellDoubleClick
        Dim Teacher As String
        Dim Class_ As String
        Dim SQL As String
        ' RowIndex is -1 for a column-header double-click, which must not delete anything.
        If e.RowIndex < 0 Then Exit Sub
        If dgvTeachersClasses.Columns.Contains("Καθηγητής") Then
            Teacher = Nothing
            ' The name comes from CurrentRow, the row the double-click made current, not from
            ' e.RowIndex.
            Teacher = dgvTeachersClasses.CurrentRow.Cells("Καθηγητής").Value
            If MsgBox("Σίγουρα θέλετε να διαγράψετε όλα τα επιπρόσθετα καθήκοντα του καθηγητή: " & Teacher, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then
                ' Removes every row for the teacher, approved or not, including ones never shown.
                ' Quotes are doubled for the SQL literal, so ab'c is sent as 'ab''c'.
                SQL = "DELETE FROM tblExtraDuties WHERE dtTeacherName='" & Replace(Teacher, "'", "''") & "';"
                RunSqlAccessR(SQL, -10, 0)
                SQL = "SELECT * FROM tblExtraDuties;"
                ' The cache is reloaded before the rebuild so the deleted teacher disappears from
                ' the list. The rebuild selects row 0 again.
                tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
                RbTeachers_CheckedChanged(rbTeachers, Nothing)
            End If
        End If

        ' After a teacher rebuild the grid still has the "Καθηγητής" column, so this block is
        ' skipped. Only one of the two branches acts per double-click.
        Class_ = Nothing
        If dgvTeachersClasses.Columns.Contains("Τμήμα") Then
            Class_ = dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value
            If MsgBox("Σίγουρα θέλετε να διαγράψετε όλα τα επιπρόσθετα καθήκοντα του τμήματος: " & Class_, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then
                ' Deletes the class's rows for every teacher, whether approved or not.
                SQL = "DELETE FROM tblExtraDuties WHERE dtClass='" & Replace(Class_, "'", "''") & "';"
                RunSqlAccessR(SQL, -10, 0)
                SQL = "SELECT * FROM tblExtraDuties;"
                tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
                ' The handler does not read its sender, so passing rbTeachers still rebuilds class
                ' mode.
                RbClasses_CheckedChanged(rbTeachers, Nothing)
            End If

        End If
    End Sub



    ''' <summary>
    ''' Fills the right grid with one row per approved duty type for the teacher or class in the
    ''' left grid's CurrentRow, and updates the title and the teacher combo box to match.
    ''' </summary>
    Private Sub DgvTeachersClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTeachersClasses.SelectionChanged
        ' There is no CurrentRow while the grid is unbound or empty. In that case the duties grid
        ' and title are left as the caller set them.
        If IsNothing(dgvTeachersClasses.CurrentRow) Then
            Exit Sub
        End If

        ' Cleared first, so that if no duty rows are found the grid stays empty instead of showing
        ' the previous selection's duties.
        dgvTeacherClassSpecialDuties.DataSource = Nothing
        Dim sTeacher As String
        sTeacher = Nothing
        Dim dtSpecialDuties = New DataTable

        If dgvTeachersClasses.Columns.Contains("Καθηγητής") Then
            sTeacher = dgvTeachersClasses.CurrentRow.Cells("Καθηγητής").Value
            ' Distinct approved dtType codes for this teacher, ordered by code. Each code becomes
            ' one row.
            Dim dataRows = (From tblExtraDuties In tblExtraDuties_
                            Where tblExtraDuties("dtTeacherName") = sTeacher And tblExtraDuties("dtApproved")
                            Order By tblExtraDuties("dtType")).Select(Function(tblExtraDuties) tblExtraDuties("dtType")).Distinct()


            dtSpecialDuties.Columns.Add("Επιπρόσθετο Καθήκον", Type.GetType("System.String"))
            dtSpecialDuties.Columns.Add("Τμήμα(τα)", Type.GetType("System.String"))

            ' For each type, the distinct classes this teacher holds it for. Empty dtClass values
            ' are kept in teacher mode.
            For Each dataRow In dataRows
                Dim strClasses = (From tblExtraDuties In tblExtraDuties_
                                  Where tblExtraDuties("dtType") = dataRow And tblExtraDuties("dtTeacherName") = sTeacher And tblExtraDuties("dtApproved")
                                  Select tblExtraDuties("dtClass")).Distinct.ToList

                Dim dr = dtSpecialDuties.NewRow()
                ' SpDt is indexed here by the type code to get the text shown. The delete handler
                ' reverses this by searching SpDt's values.
                dr("Επιπρόσθετο Καθήκον") = SpDt(dataRow)
                ' The classes are joined with comma and space. For classes "" and "A1" the cell
                ' reads ", A1", and for only "" it is empty, which the delete confirmation treats
                ' as having no classes.
                dr("Τμήμα(τα)") = String.Join(", ", strClasses.ToArray())
                dtSpecialDuties.Rows.Add(dr)
            Next

            ' The table is bound only when it has rows, so an empty result leaves the grid
            ' cleared.
            If dtSpecialDuties.Rows.Count > 0 Then
                dgvTeacherClassSpecialDuties.DataSource = dtSpecialDuties
                dgvTeacherClassSpecialDuties.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgvTeacherClassSpecialDuties.AutoResizeColumns()
                dgvTeacherClassSpecialDuties.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            lblSpecialDutiesTitle.Text = "Επιπρόσθετα καθήκοντα καθηγητή: "
            lblSpecialDutiesTitle.Text &= sTeacher
            ' FindString returns the first item that starts with the text, ignoring case, or -1 if
            ' none does, which clears the selection. This keeps cbTeacher on the shown teacher, so
            ' the add button opens for that teacher.
            cbTeacher.SelectedIndex = cbTeacher.FindString(sTeacher)
        End If


        Dim sClass As String
        sClass = Nothing
        ' Class-mode branch. The grid has only one of the two column names, so at most one branch
        ' runs.
        If dgvTeachersClasses.Columns.Contains("Τμήμα") Then
            sClass = dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value
            ' Grouping by dtType and flattening each group again gives back the same filtered
            ' rows. The result is the distinct approved non-empty-class types used with sClass, in
            ' dtType order.
            Dim dataRows = (From tblExtraDuties In tblExtraDuties_
                            Where tblExtraDuties("dtClass") <> "" And tblExtraDuties("dtApproved")
                            Group By dtType = tblExtraDuties("dtType") Into Group
                            From g In Group
                            Where g("dtClass") = sClass
                            Order By g("dtType")
                            Select g("dtType")).Distinct()


            dtSpecialDuties.Columns.Add("Επιπρόσθετο Καθήκον", Type.GetType("System.String"))
            dtSpecialDuties.Columns.Add("Καθηγητής", Type.GetType("System.String"))

            For Each dataRow In dataRows
                ' The teachers holding this duty type for the class, by the same filter. They are
                ' joined with a bare comma, for example "A,B", unlike the ", " used for classes.
                Dim strTeachers = (From tblExtraDuties In tblExtraDuties_
                                   Where tblExtraDuties("dtClass") <> "" And tblExtraDuties("dtApproved")
                                   Group By dtType = tblExtraDuties("dtType") Into Group
                                   From g In Group
                                   Where g("dtType") = dataRow And g("dtClass") = sClass
                                   Select g("dtTeacherName")).Distinct.ToList

                Dim dr = dtSpecialDuties.NewRow()
                dr("Επιπρόσθετο Καθήκον") = SpDt(dataRow)
                dr("Καθηγητής") = String.Join(",", strTeachers.ToArray())
                dtSpecialDuties.Rows.Add(dr)
            Next

            If dtSpecialDuties.Rows.Count > 0 Then
                dgvTeacherClassSpecialDuties.DataSource = dtSpecialDuties
                dgvTeacherClassSpecialDuties.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgvTeacherClassSpecialDuties.AutoResizeColumns()
                dgvTeacherClassSpecialDuties.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
            ' The title names the class, whether or not any duty rows were found.
            lblSpecialDutiesTitle.Text = "Επιπρόσθετα καθήκοντα καθηγητών που αφορούν στο τμήμα: "
            lblSpecialDutiesTitle.Text &= sClass
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a duty line deletes that duty type for the current teacher or class after
    ''' confirmation, then rebuilds the view and reselects the same teacher or class.
    ''' </summary>
    Private Sub DgvTeacherClassSpecialDuties_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvTeacherClassSpecialDuties.CellDoubleClick

        Dim Teacher As String
        Dim Class_ As String
        Dim SQL As String
        ' Duty keeps its default of 0 if no SpDt value equals the cell text.
        Dim Duty As Integer
        If e.RowIndex < 0 Then Exit Sub

        If dgvTeachersClasses.Columns.Contains("Καθηγητής") Then
            Teacher = Nothing
            Teacher = dgvTeachersClasses.CurrentRow.Cells("Καθηγητής").Value
            ' Reverse lookup from the displayed duty text to its type code. The pairs are scanned
            ' and the first one whose value matches gives the key.
            For Each dt In SpDt
                If dt.value = dgvTeacherClassSpecialDuties.CurrentRow.Cells("Επιπρόσθετο Καθήκον").Value Then
                    Duty = dt.key
                    Exit For
                End If
            Next
            ' The class lines appear only when the "Τμήμα(τα)" cell is non-empty, so a duty held
            ' only with empty classes is confirmed with just the duty and the teacher.
            If MsgBox("Σίγουρα θέλετε να διαγράψετε το επιπρόσθετο καθήκον: " & vbCrLf & "      " & dgvTeacherClassSpecialDuties.CurrentRow.Cells("Επιπρόσθετο Καθήκον").Value & vbCrLf & If(dgvTeacherClassSpecialDuties.CurrentRow.Cells("Τμήμα(τα)").Value <> "", "για τα τμήματα: " & vbCrLf & "      " & dgvTeacherClassSpecialDuties.CurrentRow.Cells("Τμήμα(τα)").Value & vbCrLf, "") & "του καθηγητή: " & vbCrLf & "      " & Teacher, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then
                ' Deletes every row of this type for the teacher, covering all classes and
                ' unapproved rows too, not only the classes listed in the cell.
                SQL = "DELETE FROM tblExtraDuties WHERE dtTeacherName='" & Replace(Teacher, "'", "''") & "' AND dtType=" & Duty & ";"
                RunSqlAccessR(SQL, -10, 0)
                SQL = "SELECT * FROM tblExtraDuties;"
                tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
                ' The rebuild selects row 0, which may be a different teacher. The loop below
                ' restores the original teacher, and it runs whether or not the user confirmed.
                RbTeachers_CheckedChanged(rbTeachers, Nothing)
            End If

            ' This reselects the teacher after the rebuild. The match is exact and the loop stops
            ' at the first row whose name equals Teacher. If no row matches, the selection stays on
            ' row 0.
            For Each dgvrTeachers As DataGridViewRow In dgvTeachersClasses.Rows
                If dgvrTeachers.Cells("Καθηγητής").Value.ToString() = Teacher Then
                    dgvTeachersClasses.CurrentCell = dgvrTeachers.Cells("Καθηγητής")
                    ' The explicit call rebuilds the duties grid even when setting CurrentCell
                    ' does not change the selection, such as when the teacher was already in the
                    ' current row.
                    DgvTeachersClasses_SelectionChanged(dgvTeachersClasses, Nothing)
                    Exit For
                End If
            Next
        End If

        ' Skipped after a teacher-mode rebuild, because the grid then still has the teacher
        ' column.
        Class_ = Nothing
        If dgvTeachersClasses.Columns.Contains("Τμήμα") Then
            Class_ = dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value
            For Each dt In SpDt
                If dt.value = dgvTeacherClassSpecialDuties.CurrentRow.Cells("Επιπρόσθετο Καθήκον").Value Then
                    Duty = dt.key
                    Exit For
                End If
            Next
            ' The teacher names in this message come from the duty row's "Καθηγητής" cell, which
            ' lists only approved holders.
            If MsgBox("Σίγουρα θέλετε να διαγράψετε το επιπρόσθετο καθήκον: " & vbCrLf & "      " & dgvTeacherClassSpecialDuties.CurrentRow.Cells("Επιπρόσθετο Καθήκον").Value & vbCrLf & "του τμήματος: " & dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value & vbCrLf & "του καθηγητή: " & dgvTeacherClassSpecialDuties.CurrentRow.Cells("Καθηγητής").Value, MsgBoxStyle.Information + MsgBoxStyle.YesNo, "Διαγραφή") = MsgBoxResult.Yes Then
                ' Deletes this type for the class for every teacher, including unapproved rows.
                SQL = "DELETE FROM tblExtraDuties WHERE dtClass='" & Replace(Class_, "'", "''") & "' AND dtType=" & Duty & ";"
                RunSqlAccessR(SQL, -10, 0)
                SQL = "SELECT * FROM tblExtraDuties;"
                tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
                ' The rebuild ignores the rbTeachers sender and reselects row 0, so the loop below
                ' restores the class.
                RbClasses_CheckedChanged(rbTeachers, Nothing)
            End If

            ' This reselects the class after the rebuild by exact match. The first matching row
            ' wins. If no class is left, the grid has no rows and nothing is reselected.
            For Each dgvrClasses As DataGridViewRow In dgvTeachersClasses.Rows
                If dgvrClasses.Cells("Τμήμα").Value.ToString() = Class_ Then
                    dgvTeachersClasses.CurrentCell = dgvrClasses.Cells("Τμήμα")
                    ' Called explicitly so the duties grid is refreshed even when setting
                    ' CurrentCell leaves the selection unchanged.
                    DgvTeachersClasses_SelectionChanged(dgvTeachersClasses, Nothing)
                    Exit For
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Prints the report for the selected teacher or class, chosen by which radio button is
    ''' checked.
    ''' </summary>
    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Cursor = Cursors.WaitCursor
        ' Class mode with no classes leaves the grid unbound, and teacher mode with none binds an
        ' empty table. Both cases have zero rows and end here.
        If dgvTeachersClasses.Rows.Count = 0 Then
            MsgBox("Δεν υπάρχουν δεδομένα για εκτύπωση.", MsgBoxStyle.Information, "Εκτύπωση")
        Else
            If rbTeachers.Checked Then
                PrintSpecialDutiesForTeacher()
            Else
                PrintSpecialDutiesForClass()
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets up a PrintDocument whose PrintPage handler draws the teacher report, then prints it or
    ''' opens a preview.
    ''' </summary>
    Public Sub PrintSpecialDutiesForTeacher()
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument2_PrintPage
        Dim PrintDialog As New PrintDialog()
        ' Page margins are in hundredths of an inch: 0.54 in at the sides and 0.50 in at the top
        ' and bottom.
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog.Document = pd
        ' OK selects A4 and prints. Any other result, Cancel included, opens a preview of the same
        ' document, which still runs the PrintPage handler.
        Dim DialogResult As DialogResult = PrintDialog.ShowDialog()
        If DialogResult = Windows.Forms.DialogResult.OK Then
            ' The first A4 entry in the chosen printer's paper list is used. If the printer offers
            ' no A4, the paper size stays at its default.
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            pd.Print()
        Else

            Dim PrintPreviewDialog As New PrintPreviewDialog()
            PrintPreviewDialog.Document = pd
            PrintPreviewDialog.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Draws the whole teacher report on one page: a school header, a title, the teacher's name and
    ''' a three-column table. Nothing sets HasMorePages, so all rows go on this single page and any
    ''' that run past the bottom margin are not carried to another page.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As [Object], ByVal e As PrintPageEventArgs)
        Dim xPos As Single = e.MarginBounds.Left
        Dim yPos As Single = e.MarginBounds.Top
        Dim rownum = 1

        Dim FontHead = 12
        Dim Font = "Arial"
        Dim FontStyleBold = FontStyle.Bold
        Dim FontStyleRegular = FontStyle.Regular
        Dim FontStyleBoldUnderline = FontStyle.Bold Or FontStyle.Underline
        Dim rect As RectangleF
        ' LineLimit shows only whole lines, and together with center line alignment and ellipsis
        ' trimming, text that is too long is cut with "…" inside its box.
        Dim stringFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)

        Dim ptblData As New DataTable
        Dim FontSmall = New Font(Font, FontHead, FontStyleRegular)
        Dim FontTiny = New Font(Font, 10, FontStyleRegular)
        Dim FontLittleBold = New Font(Font, FontHead, FontStyleBold)
        Dim FontLittleBoldBig = New Font(Font, FontHead, FontStyleBold)
        Dim FontBig = New Font(Font, 14, FontStyleBold)
        Dim myBrush As Brush = Brushes.Black

        stringFormat.LineAlignment = StringAlignment.Center
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        'Print School Name and School Year
        Dim dataRows = (From Settings In Settings_
                        Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))
        ptblData = New DataTable
        ptblData.Columns.Add("SchoolName", Type.GetType("System.String"))
        ptblData.Columns.Add("SchoolYear", Type.GetType("System.String"))
        Dim dr As DataRow
        For Each dataRow In dataRows
            dr = ptblData.NewRow()
            dr("SchoolName") = dataRow.SchoolName
            dr("SchoolYear") = dataRow.SchoolYear
            ptblData.Rows.Add(dr)
        Next

        ' With no school name, the message is shown and the handler returns before drawing, which
        ' leaves an empty page.
        If IsDBNull(ptblData.Rows(0)("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(FontSmall, FontTiny, FontLittleBold, FontLittleBoldBig, FontBig, stringFormat)
            Exit Sub
        End If
        stringFormat.Alignment = StringAlignment.Near
        ' On A4 (827 wide) with 54 side margins, MarginBounds spans 54 to 773, 719 wide. The name
        ' fills 54 to 413.5, and the year is right-aligned from 413.5 to 773.
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 60)
        e.Graphics.DrawString(ptblData.Rows(0)("SchoolName"), FontTiny, myBrush, rect, stringFormat)
        xPos += rect.Width
        stringFormat.Alignment = StringAlignment.Far
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 60)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & ptblData.Rows(0)("SchoolYear"), FontTiny, myBrush, rect, stringFormat)
        xPos += rect.Width

        yPos += rect.Height


        ptblData = New DataTable
        Dim SelectTeacher As String
        SelectTeacher = Nothing
        ' The teacher is read from the left grid's CurrentRow. CmdPrint checks only the row count,
        ' so a current row is assumed.
        SelectTeacher = dgvTeachersClasses.CurrentRow.Cells("Καθηγητής").Value
        ' Rebuilds the same rows as the teacher branch of SelectionChanged, directly from the
        ' cache.
        Dim dutyTypes = (From tblExtraDuties In tblExtraDuties_
                         Where tblExtraDuties("dtTeacherName") = SelectTeacher And tblExtraDuties("dtApproved")
                         Order By tblExtraDuties("dtType")).Select(Function(tblExtraDuties) tblExtraDuties("dtType")).Distinct()


        ptblData.Columns.Add("Επιπρόσθετο Καθήκον", Type.GetType("System.String"))
        ptblData.Columns.Add("Τμήμα(τα)", Type.GetType("System.String"))

        For Each dataRow In dutyTypes
            Dim strClasses = (From tblExtraDuties In tblExtraDuties_
                              Where tblExtraDuties("dtType") = dataRow And tblExtraDuties("dtTeacherName") = SelectTeacher And tblExtraDuties("dtApproved")
                              Select tblExtraDuties("dtClass")).Distinct.ToList

            Dim drow = ptblData.NewRow()
            drow("Επιπρόσθετο Καθήκον") = SpDt(dataRow)
            drow("Τμήμα(τα)") = String.Join(", ", strClasses.ToArray())
            ptblData.Rows.Add(drow)
        Next

        xPos = e.MarginBounds.Left

        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 60)
        ' Print to page
        e.Graphics.DrawString("Επιπρόσθετα καθήκοντα καθηγητή", FontBig, myBrush, rect, stringFormat)
        ' Advance X position
        xPos += rect.Width
        ' Advance Y position
        yPos += rect.Height

        xPos = e.MarginBounds.Left
        stringFormat.Alignment = StringAlignment.Near
        ' A 200-wide label box, with the teacher's name filling the rest of the line.
        rect = New RectangleF(xPos, yPos, 200, 40)
        e.Graphics.DrawString("Όνομα Καθηγητή/ριας:", FontLittleBold, myBrush, rect, stringFormat)
        xPos += rect.Width
        stringFormat.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 40)
        e.Graphics.DrawString(SelectTeacher, FontSmall, myBrush, rect, stringFormat)
        xPos += rect.Width
        yPos += rect.Height

        ' Header row 22 high, with columns 50 and 300 wide and the remainder for classes, which is
        ' 369 on the A4 example.
        xPos = e.MarginBounds.Left
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, 50, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Α/Α", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, 300, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Επιπρόσθετο Καθήκον", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Τμήμα(τα)", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        yPos += rect.Height
        ' α is the serial number printed in the "Α/Α" column.
        Dim α = 1
        For Each ptblRow As Object In ptblData.Rows
            rownum = 1
            ' rect still holds the last column's box from the header or the previous row, so the
            ' division uses the classes column width. VB's \ rounds both Singles to Long first, so
            ' a text width of 500 in 369 gives 1 + 1 = 2 lines, 44 high, and empty text gives 1
            ' line.
            rownum = e.Graphics.MeasureString(ptblRow("Τμήμα(τα)"), FontSmall).Width \ rect.Width + 1
            rownum = Math.Max(rownum, 1)
            xPos = e.MarginBounds.Left
            ' Center text
            stringFormat.Alignment = StringAlignment.Center
            ' Printing rectangle
            rect = New RectangleF(xPos, yPos, 50, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(CStr(α), FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            stringFormat.Alignment = StringAlignment.Near
            rect = New RectangleF(xPos, yPos, 300, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(ptblRow("Επιπρόσθετο Καθήκον"), FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            stringFormat.Alignment = StringAlignment.Near
            rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(ptblRow("Τμήμα(τα)"), FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            ' Advance Y position
            yPos += rect.Height
            α += 1
        Next
        ' Releases the fonts and string format created for this page.
        DisposeAll(FontSmall, FontTiny, FontLittleBold, FontLittleBoldBig, FontBig, stringFormat)

    End Sub

    ''' <summary>
    ''' Same printer setup as the teacher report, drawing the class report through
    ''' PrintDocument3_PrintPage.
    ''' </summary>
    Public Sub PrintSpecialDutiesForClass()
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf PrintDocument3_PrintPage
        Dim PrintDialog As New PrintDialog()
        pd.DefaultPageSettings.Margins.Left = 54
        pd.DefaultPageSettings.Margins.Right = 54
        pd.DefaultPageSettings.Margins.Top = 50
        pd.DefaultPageSettings.Margins.Bottom = 50

        PrintDialog.Document = pd
        Dim DialogResult As DialogResult = PrintDialog.ShowDialog()
        If DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To pd.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
                If pd.DefaultPageSettings.PrinterSettings.PaperSizes(i).Kind = PaperKind.A4 Then
                    pd.DefaultPageSettings.PaperSize = pd.DefaultPageSettings.PrinterSettings.PaperSizes(i)
                    Exit For
                End If
            Next
            pd.Print()
        Else

            Dim PrintPreviewDialog As New PrintPreviewDialog()
            PrintPreviewDialog.Document = pd
            PrintPreviewDialog.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Draws the class report on one page, with the same layout rules as the teacher report:
    ''' teachers replace classes in the third column and the label box is narrower.
    ''' </summary>
    Public Sub PrintDocument3_PrintPage(ByVal sender As [Object], ByVal e As PrintPageEventArgs)
        Dim xPos As Single = e.MarginBounds.Left
        Dim yPos As Single = e.MarginBounds.Top
        Dim rownum = 1

        Dim FontHead = 12
        Dim Font = "Arial"
        Dim FontStyleBold = FontStyle.Bold
        Dim FontStyleRegular = FontStyle.Regular
        Dim FontStyleBoldUnderline = FontStyle.Bold Or FontStyle.Underline
        Dim rect As RectangleF
        Dim stringFormat As StringFormat = New StringFormat(StringFormatFlags.LineLimit)

        Dim ptblData As New DataTable
        Dim FontSmall = New Font(Font, FontHead, FontStyleRegular)
        Dim FontTiny = New Font(Font, 10, FontStyleRegular)
        Dim FontLittleBold = New Font(Font, FontHead, FontStyleBold)
        Dim FontLittleBoldBig = New Font(Font, FontHead, FontStyleBold)
        Dim FontBig = New Font(Font, 14, FontStyleBold)
        Dim myBrush As Brush = Brushes.Black

        stringFormat.LineAlignment = StringAlignment.Center
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        'Print School Name and School Year
        Dim dataRows = (From Settings In Settings_
                        Select SchoolName = Settings("SchoolName"), SchoolYear = Settings("SchoolYear"))
        ptblData = New DataTable
        ptblData.Columns.Add("SchoolName", Type.GetType("System.String"))
        ptblData.Columns.Add("SchoolYear", Type.GetType("System.String"))
        Dim dr As DataRow
        For Each dataRow In dataRows
            dr = ptblData.NewRow()
            dr("SchoolName") = dataRow.SchoolName
            dr("SchoolYear") = dataRow.SchoolYear
            ptblData.Rows.Add(dr)
        Next

        ' Without a school name, the handler shows the message and returns with an empty page, as
        ' in the teacher report.
        If IsDBNull(ptblData.Rows(0)("SchoolName")) Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." + vbCrLf + "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε", MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
            DisposeAll(FontSmall, FontTiny, FontLittleBold, FontLittleBoldBig, FontBig, stringFormat)
            Exit Sub
        End If
        stringFormat.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width / 2, 60)
        e.Graphics.DrawString(ptblData.Rows(0)("SchoolName"), FontTiny, myBrush, rect, stringFormat)
        xPos += rect.Width
        stringFormat.Alignment = StringAlignment.Far
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 60)
        e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & ptblData.Rows(0)("SchoolYear"), FontTiny, myBrush, rect, stringFormat)
        xPos += rect.Width

        yPos += rect.Height


        ptblData = New DataTable
        Dim SelectClass As String
        SelectClass = Nothing
        ' The class comes from CurrentRow's "Τμήμα" cell. CmdPrint routes here only when rbClasses
        ' is checked, and the grid then has that column.
        SelectClass = dgvTeachersClasses.CurrentRow.Cells("Τμήμα").Value

        ' Same type list as the class branch of SelectionChanged, so the printout matches the
        ' grid.
        Dim dutyTypes = (From tblExtraDuties In tblExtraDuties_
                         Where tblExtraDuties("dtClass") <> "" And tblExtraDuties("dtApproved")
                         Group By dtType = tblExtraDuties("dtType") Into Group
                         From g In Group
                         Where g("dtClass") = SelectClass
                         Order By g("dtType")
                         Select g("dtType")).Distinct()


        ptblData.Columns.Add("Επιπρόσθετο Καθήκον", Type.GetType("System.String"))
        ptblData.Columns.Add("Καθηγητής", Type.GetType("System.String"))

        For Each dataRow In dutyTypes
            Dim strTeachers = (From tblExtraDuties In tblExtraDuties_
                               Where tblExtraDuties("dtClass") <> "" And tblExtraDuties("dtApproved")
                               Group By dtType = tblExtraDuties("dtType") Into Group
                               From g In Group
                               Where g("dtType") = dataRow And g("dtClass") = SelectClass
                               Select g("dtTeacherName")).Distinct.ToList

            Dim drow = ptblData.NewRow()
            drow("Επιπρόσθετο Καθήκον") = SpDt(dataRow)
            ' Teachers are joined with a bare comma, as in the grid.
            drow("Καθηγητής") = String.Join(",", strTeachers.ToArray())
            ptblData.Rows.Add(drow)
        Next


        xPos = e.MarginBounds.Left

        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Width, 60)
        ' Print to page
        e.Graphics.DrawString("Επιπρόσθετα καθήκοντα τμήματος", FontBig, myBrush, rect, stringFormat)
        ' Advance X position
        xPos += rect.Width
        ' Advance Y position
        yPos += rect.Height

        xPos = e.MarginBounds.Left
        stringFormat.Alignment = StringAlignment.Near
        ' The label box is only 65 wide, leaving the rest of the line for the class name.
        rect = New RectangleF(xPos, yPos, 65, 40)
        e.Graphics.DrawString("Τμήμα:", FontLittleBold, myBrush, rect, stringFormat)
        xPos += rect.Width
        stringFormat.Alignment = StringAlignment.Near
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 40)
        e.Graphics.DrawString(SelectClass, FontSmall, myBrush, rect, stringFormat)
        xPos += rect.Width
        yPos += rect.Height

        xPos = e.MarginBounds.Left
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, 50, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Α/Α", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, 300, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Επιπρόσθετο Καθήκον", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        ' Center text
        stringFormat.Alignment = StringAlignment.Center
        ' Printing rectangle
        rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, 22)
        ' Print rectangle
        e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
        e.Graphics.DrawString("Καθηγητής", FontLittleBold, myBrush, rect, stringFormat)
        ' Advance X position (Column's Width)
        xPos += rect.Width
        yPos += rect.Height
        Dim α = 1
        For Each ptblRow As Object In ptblData.Rows
            rownum = 1
            ' Same row-height estimate as the teacher report, using the teacher column's width
            ' still held in rect.
            rownum = e.Graphics.MeasureString(ptblRow("Καθηγητής"), FontSmall).Width \ rect.Width + 1
            rownum = Math.Max(rownum, 1)
            xPos = e.MarginBounds.Left
            ' Center text
            stringFormat.Alignment = StringAlignment.Center
            ' Printing rectangle
            rect = New RectangleF(xPos, yPos, 50, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(α, FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            stringFormat.Alignment = StringAlignment.Near
            rect = New RectangleF(xPos, yPos, 300, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(ptblRow("Επιπρόσθετο Καθήκον"), FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            stringFormat.Alignment = StringAlignment.Near
            rect = New RectangleF(xPos, yPos, e.MarginBounds.Right - xPos, rownum * 22)
            ' Print rectangle
            e.Graphics.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height)
            e.Graphics.DrawString(ptblRow("Καθηγητής"), FontSmall, myBrush, rect, stringFormat)
            ' Advance X position (Column's Width)
            xPos += rect.Width
            ' Advance Y position
            yPos += rect.Height
            α += 1
        Next
        DisposeAll(FontSmall, FontTiny, FontLittleBold, FontLittleBoldBig, FontBig, stringFormat)

    End Sub

    ''' <summary>
    ''' The dialog gets the teacher named in cbTeacher. After it closes, the cache is reloaded. The
    ''' view of the current mode is then rebuilt.
    ''' </summary>
    Private Sub CmdAddSpecialDuties_Click(sender As Object, e As EventArgs) Handles cmdAddSpecialDuties.Click
        Cursor = Cursors.WaitCursor
        Dim FrmAddDuties = New frmAddSpecialDuties(cbTeacher.Text)
        FrmAddDuties.ShowDialog()
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here.
        FrmAddDuties.Dispose()
        FrmAddDuties = Nothing

        Dim SQL = "SELECT * FROM tblExtraDuties;"
        ' The cache is reloaded so the rebuild reflects the database after the dialog closes.
        tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
        ' Rebuilds whichever mode is active, which sends the selection back to row 0.
        If rbTeachers.Checked Then
            RbTeachers_CheckedChanged(rbTeachers, Nothing)
        Else
            RbClasses_CheckedChanged(rbClasses, Nothing)
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the approval dialog modally. Since both modes list only rows with dtApproved true, the
    ''' reload and rebuild afterwards are what make newly approved duties appear and unapproved ones
    ''' disappear.
    ''' </summary>
    Private Sub LlblApproveOrNot_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llblApproveOrNot.LinkClicked
        Dim FrmAppOrNot = New frmApproveOrNotSpecialDuties()
        FrmAppOrNot.ShowDialog()
        FrmAppOrNot.Dispose()
        FrmAppOrNot = Nothing

        Dim SQL = "SELECT * FROM tblExtraDuties;"
        ' Reloaded after the dialog closes, for the same reason as after adding duties.
        tblExtraDuties_ = RunSqlAccessR(SQL, -10, 0)
        If rbTeachers.Checked Then
            RbTeachers_CheckedChanged(rbTeachers, Nothing)
        Else
            RbClasses_CheckedChanged(rbClasses, Nothing)
        End If

    End Sub
End Class
