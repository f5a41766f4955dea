''' <summary>
''' Shows a list of classes and choice groups and, for the selected one (or for every student), a
''' grid of students with their COVID_Test record, and saves edits to the Safe Pass expiry date and
''' the vaccination and illness fields. Picking a group row runs ShowHidebtnMore and LoadStudents,
''' which merges the student query with the whole COVID_Test table into an in-memory DataTable bound
''' to dgvStudents. Check and date cells are written at once by dgvStudents_CellValueChanged. Safe
''' Pass dates from the context menu or direct edits go through SaveChanges or ItemClicked into
''' SaveChangesMulSelection, which applies its confirmation rules, writes the rows, reloads the grid
''' and recolours it. The form-level state is the validity durations loaded from Settings in the
''' Load handler, the isbtnMoreClicked flag that shows the extra columns and relaxes the date
''' checks, and the hit-test result that the right-click handler keeps for the menu handler.
''' </summary>
Public Class frmCovid_Test

    ''' <summary>
    ''' Set by dgvStudents_MouseDown on each right-click and read by cmsSelectDate_ItemClicked to
    ''' find the row, so the menu handler depends on MouseDown having run for the same click.
    ''' </summary>
    Private ht As DataGridView.HitTestInfo '--For the context menu of the DataGrid
    ''' <summary>
    ''' Number of past days offered as rapid-test dates in the context menu. The loop runs from this
    ''' value down to 0, so 3 gives four entries, from three days ago to today. frmCovid_Test_Load
    ''' replaces it when Settings holds a value.
    ''' </summary>
    Dim DateRangeForCovidTest As Integer = 3 '--For dgvstudents context menu
    ''' <summary>
    ''' Days added to a chosen rapid-test date to get the expiry; a test two days ago with 3 gives
    ''' an expiry of tomorrow. SaveChangesMulSelection also uses it as the largest allowed gap
    ''' between a new date and the server date outside More mode.
    ''' </summary>
    Dim DurationOfRapidTest As Integer = 3 ' --Duration of validity for Rapid Test Result
    ''' <summary>
    ''' Days added to a typed vaccination date in the menu handlers, while calculatenewsfepassdate
    ''' uses the month value below. Both are overwritten together in frmCovid_Test_Load.
    ''' </summary>
    Dim DurationOfVaccination As Integer = 360 '--Duration of validity for Vaccination.
    Dim DurationOfIllness As Integer = 180 '--Duration of validity for Illness.
    ''' <summary>
    ''' Recomputed in frmCovid_Test_Load as CInt(days / 30), so 360 gives 12 and 200 gives 7. CInt
    ''' uses banker's rounding, so 195 (6.5) gives 6.
    ''' </summary>
    Dim DurationOfVaccination_months As Integer = 12 '--Duration of validity for Vaccination. Same as DurationOfVaccination but in months
    Dim DurationOfIllness_months As Integer = 6 '--Duration of validity for Illness. Same as DurationOfIllness but in months

    ''' <summary>
    ''' Lists the groups linked to the current TeacherName: classes of students whose class appears
    ''' in the teacher's TimeTable rows, choices in the teacher's TimeTable rows, and approved extra
    ''' duties of type 2 or 3. Sorting 1 or 2 puts classes before choices and orders each block
    ''' alphabetically.
    ''' </summary>
    Private Sub rbOnlyMe_CheckedChanged(sender As Object, e As EventArgs) Handles rbOnlyMe.CheckedChanged
        '--dgvTmSynd 
        If rbOnlyMe.Checked = True Then
            ' The teacher name goes into a T-SQL variable with single quotes doubled, so a name
            ' containing an apostrophe still produces a valid literal. UNION removes rows where
            ' both name and Sorting match.
            Dim SQL As String = "DECLARE @TeacherName VARCHAR(255)
SET @TeacherName='" & Replace(TeacherName, "'", "''") & "'
SELECT [Τμήμα/Συνδιδασκαλία] FROM (
SELECT DISTINCT Class AS [Τμήμα/Συνδιδασκαλία], 1 AS Sorting FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID JOIN TimeTable ON Students.Class=TimeTable.TmSynd WHERE LEN(AM)<=" & AM_Length & " AND TeacherName=@TeacherName 
UNION
SELECT DISTINCT Choice AS [Τμήμα/Συνδιδασκαλία], 2 AS Sorting FROM StudentChoices JOIN TimeTable ON TimeTable.TmSynd=StudentChoices.Choice WHERE TeacherName=@TeacherName
UNION
SELECT dtClass AS [Τμήμα/Συνδιδασκαλία], 1 AS Sorting FROM tblExtraDuties WHERE dtTeacherName=@TeacherName AND (dtType=2 or dtType=3) AND dtApproved=1
) AS Set1 ORDER BY Set1.Sorting, Set1.[Τμήμα/Συνδιδασκαλία]"

            ' Binding replaces the group list; dgvTmSynd_DataSourceChanged then makes every column
            ' read-only.
            Dim dtTmSynd As DataTable = RunSqlAccessR(SQL)
            dgvTmSynd.DataSource = dtTmSynd
            ' Fill stretches the single column across the grid width.
            dgvTmSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill


        End If
    End Sub

    ''' <summary>
    ''' Lists every class that has students with StudentChoices rows and every choice that appears
    ''' in TimeTable, with no teacher filter.
    ''' </summary>
    Private Sub rbAllTmSynd_CheckedChanged(sender As Object, e As EventArgs) Handles rbAllTmSynd.CheckedChanged
        '--dgvTmSynd 
        If rbAllTmSynd.Checked = True Then
            ' Assigning the property always raises isbtnMoreClickedChanged, whose handler reloads
            ' the students with the extra columns hidden, even when the flag was already off.
            isbtnMoreClicked = False

            Dim SQL As String = "SELECT [Τμήμα/Συνδιδασκαλία] FROM (
SELECT DISTINCT Class AS [Τμήμα/Συνδιδασκαλία], 1 AS Sorting FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE LEN(AM)<=" & AM_Length & " 
UNION
SELECT DISTINCT Choice AS [Τμήμα/Συνδιδασκαλία], 2 AS Sorting FROM StudentChoices JOIN TimeTable ON TimeTable.TmSynd=StudentChoices.Choice 
) AS Set1 ORDER BY Set1.Sorting, Set1.[Τμήμα/Συνδιδασκαλία]"

            Dim dtTmSynd As DataTable = RunSqlAccessR(SQL)
            dgvTmSynd.DataSource = dtTmSynd
            dgvTmSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
    End Sub

    ''' <summary>
    ''' Hides the group grid and loads every student. LoadStudents still returns an empty grid
    ''' unless dgvTmSynd has a current row.
    ''' </summary>
    Private Sub rbAllStudents_CheckedChanged(sender As Object, e As EventArgs) Handles rbAllStudents.CheckedChanged
        '--dgvTmSynd 
        If rbAllStudents.Checked = True Then
            dgvTmSynd.Visible = False
            ' False selects the all-students query in LoadStudents rather than the group query.
            Call LoadStudents(False)
        Else
            dgvTmSynd.Visible = True
        End If
        ' An empty group name means the button can only appear through the privilege or
        ' duty-type-15 rules in ShowHidebtnMore.
        Call ShowHidebtnMore("")
    End Sub

    ''' <summary>
    ''' Runs whenever the selected group changes. It refreshes the More button first, because hiding
    ''' it resets isbtnMoreClicked, and then loads the students of the new group.
    ''' </summary>
    Private Sub dgvTmSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTmSynd.SelectionChanged
        '--dgvTmSynd SelectionChanged
        If IsNothing(dgvTmSynd.CurrentRow) Then
            Call ShowHidebtnMore("")
            Call LoadStudents(True)
            Exit Sub
        End If
        ' The column name must match the alias used in both group queries.
        Dim TmSynd As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
        Dim TeacherClasses As List(Of String) = GetYTClasses()
        Dim Privilages As Integer = UserPrivilages()

        Call ShowHidebtnMore(TmSynd)
        Call LoadStudents(True)
    End Sub

    ''' <summary>
    ''' Decides whether btnMore is shown. It is visible when the group grid is visible and the group
    ''' is among GetYTClasses or the privilege value is 3 or less, or when the privilege value is 3
    ''' or less or the teacher has an approved duty of type 15.
    ''' </summary>
    Private Sub ShowHidebtnMore(TmSynd As String)
        Dim SQL As String = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';" 'Is this teacher a day counsellor?
        Dim dtDutiesForTecher As DataTable = RunSqlAccessR(SQL)
        Dim IsDayCounsel As Boolean = False
        If dtDutiesForTecher.Rows.Count > 0 Then
            ' Collects the distinct duty types of the teacher's approved extra duties;
            ' IsDayCounsel becomes True when 15 is among them.
            Dim q As IEnumerable(Of Object) = From dt As DataRow In dtDutiesForTecher Select dt("dtType") Distinct
            If q.Contains(15) Then IsDayCounsel = True
        End If


        ' With the group grid hidden (all-students mode) this part is always False, so only
        ' View_Visibility can show the button.
        Dim Create_Visibility As Boolean = dgvTmSynd.Visible And (GetYTClasses.Contains(TmSynd) Or (UserPrivilages() <= 3))
        Dim View_Visibility As Boolean = ((UserPrivilages() <= 3) Or IsDayCounsel)
        Dim btnMore_Visibility As Boolean = Create_Visibility Or View_Visibility
        If btnMore_Visibility Then
            btnMore.Visible = True
        Else
            ' Resetting the flag raises isbtnMoreClickedChanged, which reloads dgvStudents, so
            ' hiding the button also collapses the extra columns.
            isbtnMoreClicked = False
            btnMore.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds dgvStudents from scratch. It reads the student list (either for the selected group
    ''' or for all students), reads all of COVID_Test once, and joins them in memory on AM. It then
    ''' binds the result and hides every column except identity and Safe Pass unless More is on. The
    ''' column names created here are the keys that the other handlers use to find cells.
    ''' </summary>
    Private Sub LoadStudents(ForTmSynd As Boolean)
        '--Populate the dgvStudents
        Me.Cursor = Cursors.WaitCursor
        '--It is needed to reload the columns because if a student is unchecked from StudentChoices some columns
        '--are added to dgvStudents
        Try
            ' Unbinding raises dgvStudents_DataSourceChanged on an empty grid, so the read-only
            ' and colour passes run again after the new binding.
            dgvStudents.DataSource = Nothing
        Catch ex As Exception
        End Try

        ' The group grid's current row is required even in all-students mode. Without it the grid
        ' is simply cleared.
        If Not IsNothing(dgvTmSynd.CurrentRow) Then
            Dim TmSynd As String = dgvTmSynd.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value

            '--We get first a list of the students of this Τμήμα/Συνδιδασκαλία
            Dim sql As String
            ' Matches students whose Class is the group or who have a StudentChoices row with that
            ' Choice. Because of the inner join, only students with at least one StudentChoices
            ' row appear, and DISTINCT removes the repeats the join creates for students with
            ' several choices.
            If ForTmSynd Then
                sql = "SELECT DISTINCT Class, AM, LastName, FirstName FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE (Choice='" & Replace(TmSynd, "'", "''") &
                "' OR Class='" & Replace(TmSynd, "'", "''") & "')  AND LEN(AM)<=" & AM_Length & "  ORDER BY Class, LastName, FirstName, AM"
            Else
                ' Every student except the one whose AM equals AM_Kanenas, limited by AM length
                ' like the group query.
                sql = "SELECT DISTINCT Class, AM, LastName, FirstName FROM Students WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & "  ORDER BY Class, LastName, FirstName, AM"
            End If

            Dim dtClass As DataTable = RunSqlAccessR(sql)

            ' Loading the whole table once lets each student be matched in memory instead of
            ' querying once per student.
            sql = "SELECT * FROM COVID_Test "
            Dim dtCOVID_Test As DataTable = RunSqlAccessR(sql)

            '--End COVID_Test----
            Dim dt As DataTable = New DataTable()
            ' The order matters: ItemClicked reads the student's AM by column index 1, so "ΑΜ"
            ' must remain the second column. These keys use Greek letters, unlike the Latin AM in
            ' the SQL column names.
            dt.Columns.Add("Τμήμα", GetType(String))
            dt.Columns.Add("ΑΜ", GetType(Integer))
            dt.Columns.Add("Επώνυμο", GetType(String))
            dt.Columns.Add("Όνομα", GetType(String))
            ' The Boolean and Date columns stay DBNull for students with no COVID_Test row, and
            ' the handlers below test for DBNull before converting.
            dt.Columns.Add("Άδεια Διεξαγωγής TEST", GetType(Boolean))
            dt.Columns.Add("1η Δόση", GetType(Boolean))
            dt.Columns.Add("Ημερομηνία 1ης Δόσης", GetType(Date))
            dt.Columns.Add("2η Δόση", GetType(Boolean))
            dt.Columns.Add("Ημερομηνία 2ης Δόσης", GetType(Date))
            dt.Columns.Add("Επαναληπτική Δόση", GetType(Boolean))
            dt.Columns.Add("Ημ. τελευταίας Επαναληπτικής Δόσης", GetType(Date))
            dt.Columns.Add("Ημ. τελευταίας διάγνωσης", GetType(Date))
            dt.Columns.Add("Συμπληρωμένο Εμβολιαστικό Σχήμα", GetType(Boolean))
            dt.Columns.Add("Τελευταία ημερομηνία ισχύος του Safe Pass", GetType(Date))
            dt.Columns.Add("Ενημερώθηκε από", GetType(String))
            dt.Columns.Add("Ημερομηνία ενημέρωσης", GetType(Date))


            '--Populate dt with all the students and their COVID_Test data.
            Dim dr As DataRow
            ' Builds one output row per student, whether or not a COVID_Test record exists.
            For Each StudentRow As DataRow In dtClass.Rows
                dr = dt.NewRow
                dr("Τμήμα") = StudentRow("Class")
                dr("ΑΜ") = StudentRow("AM")
                dr("Επώνυμο") = StudentRow("LastName")
                dr("Όνομα") = StudentRow("FirstName")

                '--Get the expiry date for this AM
                Dim sql_StudentRows = From sql_StudentRow As DataRow In dtCOVID_Test Where sql_StudentRow("StudentAM") = StudentRow("AM")
                                      Select ExpiryDate = sql_StudentRow("ExpiryDate"), PermitToTestExist = sql_StudentRow("PermitToTestExist"),
                                          IsVaccinated1 = sql_StudentRow("IsVaccinated1"), IsVaccinated1_Date = sql_StudentRow("IsVaccinated1_Date"),
                                          IsVaccinated2 = sql_StudentRow("IsVaccinated2"), IsVaccinated2_Date = sql_StudentRow("IsVaccinated2_Date"),
                                          Vaccination_Completed = sql_StudentRow("Vaccination_Completed"), ct_TeacherName = sql_StudentRow("ct_TeacherName"),
                                          ct_RegDate = sql_StudentRow("ct_RegDate"), IsVaccinatedRepeat = sql_StudentRow("IsVaccinatedRepeat"),
                                          IsVaccinatedRepeat_Date = sql_StudentRow("IsVaccinatedRepeat_Date"), HasRecovered_Date = sql_StudentRow("HasRecovered_Date")
                ' Only the first matching record is used. When there is no match, the health
                ' columns keep their DBNull defaults.
                If sql_StudentRows.Count > 0 Then
                    dr("Τελευταία ημερομηνία ισχύος του Safe Pass") = sql_StudentRows(0).ExpiryDate
                    dr("Άδεια Διεξαγωγής TEST") = sql_StudentRows(0).PermitToTestExist
                    dr("1η Δόση") = sql_StudentRows(0).IsVaccinated1
                    dr("Ημερομηνία 1ης Δόσης") = sql_StudentRows(0).IsVaccinated1_Date
                    dr("2η Δόση") = sql_StudentRows(0).IsVaccinated2
                    dr("Ημερομηνία 2ης Δόσης") = sql_StudentRows(0).IsVaccinated2_Date
                    dr("Επαναληπτική Δόση") = sql_StudentRows(0).IsVaccinatedRepeat
                    dr("Ημ. τελευταίας Επαναληπτικής Δόσης") = sql_StudentRows(0).IsVaccinatedRepeat_Date
                    dr("Ημ. τελευταίας διάγνωσης") = sql_StudentRows(0).HasRecovered_Date
                    dr("Συμπληρωμένο Εμβολιαστικό Σχήμα") = sql_StudentRows(0).Vaccination_Completed
                    dr("Ενημερώθηκε από") = sql_StudentRows(0).ct_TeacherName
                    dr("Ημερομηνία ενημέρωσης") = sql_StudentRows(0).ct_RegDate
                Else
                End If
                dt.Rows.Add(dr)
            Next
            Try
                ' Binding raises dgvStudents_DataSourceChanged, which sets the read-only columns
                ' and colours the rows.
                dgvStudents.DataSource = dt
            Catch ex As Exception
            End Try

            '--Hide the extra columns
            If Not (isbtnMoreClicked) Then
                ' Outside More mode, only identity and Safe Pass columns are shown, so the check
                ' and date columns can be edited only after pressing More.
                Dim VisibleColumns As String() = {"Τμήμα", "ΑΜ", "Επώνυμο", "Όνομα", "Τελευταία ημερομηνία ισχύος του Safe Pass"}
                For Each col As DataGridViewColumn In dgvStudents.Columns
                    If Not VisibleColumns.Contains(col.Name) Then
                        col.Visible = False
                    End If
                Next
            End If

            ' The checkbox only switches sizing mode: Fill stretches the columns to the grid
            ' width, while AllCells sizes each column to its content.
            If chkShowAllColumns.Checked Then
                '--Stretch the DataGridview columns to fit the available space
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            Else
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            End If
        Else
            ' With no selected group the student grid is emptied.
            dgvStudents.DataSource = Nothing
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs after any direct cell edit, including edits to check and date columns, and always saves
    ''' the row's Safe Pass value.
    ''' </summary>
    Private Sub dgvStudents_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellEndEdit
        '--Add the AM of the student to the dtCovidTest and change the ExpiryDate
        Call SaveChanges(e.RowIndex, e.ColumnIndex)

    End Sub


    ''' <summary>
    ''' Turns one grid row into the single-element arrays that SaveChangesMulSelection expects. The
    ''' Safe Pass cell becomes a yyyy/MM/dd string, or an empty string when it is DBNull; the empty
    ''' string tells SaveChangesMulSelection to clear the stored expiry instead of writing a date.
    ''' </summary>
    Private Sub SaveChanges(RowIndex As Integer, ColumnIndex As Integer)
        Dim r As DataGridViewRow = dgvStudents.Rows(RowIndex)
        Dim txtDate As String = ""
        If Not (IsDBNull(r.Cells("Τελευταία ημερομηνία ισχύος του Safe Pass").Value)) Then
            ' The value may be a Date, or a dd/MM/yyyy string set by the menu handler, so it is
            ' parsed with CDate before reformatting.
            txtDate = CDate(r.Cells("Τελευταία ημερομηνία ισχύος του Safe Pass").Value).ToString("yyyy/MM/dd")
        End If

        Dim AMs(0) As Integer
        Dim Dts(0) As String
        ' Int truncates the cell value to the whole AM used as StudentAM in COVID_Test.
        AMs(0) = Int(r.Cells("ΑΜ").Value)
        Dts(0) = txtDate

        ' The -1 indexes are passed because the batch method works only from the AM and date
        ' arrays.
        Call SaveChangesMulSelection(-1, -1, AMs, Dts)
    End Sub


    ''' <summary>
    ''' Runs after every rebinding, because the regenerated columns lose their earlier ReadOnly
    ''' settings.
    ''' </summary>
    Private Sub dgvStudents_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvStudents.DataSourceChanged
        '--Set some columns to readonly
        Dim ReadOnlyColumns As String() = {"Τμήμα", "ΑΜ", "Επώνυμο", "Όνομα", "Ενημερώθηκε από", "Ημερομηνία ενημέρωσης"}
        For Each col As DataGridViewColumn In dgvStudents.Columns
            If ReadOnlyColumns.Contains(col.Name) Then
                col.ReadOnly = True
            End If
        Next

        ' New rows carry no cell styles, so colours are applied after each binding.
        Call AddColourTodgvStudents()
    End Sub

    ''' <summary>
    ''' Regenerated group columns are locked after each rebinding so the group list cannot be
    ''' edited.
    ''' </summary>
    Private Sub dgvTmSynd_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvTmSynd.DataSourceChanged
        '--Set all columns to readonly
        For Each col As DataGridViewColumn In dgvTmSynd.Columns
            col.ReadOnly = True
        Next
    End Sub

    ''' <summary>
    ''' Colours every row from its Safe Pass date against the server date. An expiry before today
    ''' gives BlueViolet, and today or later gives White, so a pass expiring today still counts as
    ''' valid. A missing date also gives White. Rows whose test-permit flag is True then get a Green
    ''' name cell on top.
    ''' </summary>
    Private Sub AddColourTodgvStudents()
        '--Add colour: BlueViolet if the Safe Pass has expired, White otherwise,
        '--and Green on the Όνομα cell if PermitToTestExist
        Dim sql_CurrentDateTime As DateTime = GetDateTimeFromSQLServer()
        For Each row As DataGridViewRow In dgvStudents.Rows
            Dim strExpiryDate As String = ""
            If Not (IsDBNull(row.Cells("Τελευταία ημερομηνία ισχύος του Safe Pass").Value)) Then
                strExpiryDate = CDate(row.Cells("Τελευταία ημερομηνία ισχύος του Safe Pass").Value).ToString("yyyy/MM/dd")
            End If
            If IsDate(strExpiryDate) Then
                ' Formatting both values as yyyy/MM/dd and parsing them back removes the time of
                ' day, so only calendar days are compared.
                If CDate(strExpiryDate) < CDate(sql_CurrentDateTime.ToString("yyyy/MM/dd")) Then
                    '--Safe Pass has expired. Color it as blue voilet (like the wristband :-) )
                    For Each c As DataGridViewCell In row.Cells
                        c.Style.BackColor = Color.BlueViolet
                    Next
                Else
                    '--Safe Pass is still valid
                    For Each c As DataGridViewCell In row.Cells
                        c.Style.BackColor = Color.White
                    Next
                End If
            Else
                '--Safe Pass is not known yet!
                For Each c As DataGridViewCell In row.Cells
                    c.Style.BackColor = Color.White
                Next
            End If

            Dim bPermitToTestExist As Boolean = False
            If Not (IsDBNull(row.Cells("Άδεια Διεξαγωγής TEST").Value)) Then
                ' The Boolean cell is read only after the DBNull test, because a null cell cannot
                ' be converted.
                bPermitToTestExist = row.Cells("Άδεια Διεξαγωγής TEST").Value
            End If
            If bPermitToTestExist Then
                For Each cell As DataGridViewCell In row.Cells
                    ' Only the Όνομα cell turns green, and it keeps that colour over the row
                    ' colour set above.
                    If cell.OwningColumn.Name = "Όνομα" Then
                        cell.Style.BackColor = Color.Green
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Colours are recomputed after every sort so they follow the rows in their new order.
    ''' </summary>
    Private Sub dgvStudents_Sorted(sender As Object, e As EventArgs) Handles dgvStudents.Sorted
        'dgvStudents DataSource Sorted
        Call AddColourTodgvStudents()
    End Sub

    ''' <summary>
    ''' Colours the rows once the form is visible and locks the group columns again.
    ''' </summary>
    Private Sub frmCovid_Test_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Call AddColourTodgvStudents()
        For Each col As DataGridViewColumn In dgvTmSynd.Columns
            col.ReadOnly = True
        Next
    End Sub

    ''' <summary>
    ''' On right-click over a real cell, makes that cell current and refills cmsSelectDate. Header
    ''' and empty-area clicks give index -1 and exit.
    ''' </summary>
    Private Sub dgvStudents_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvStudents.MouseDown
        '-- We create the context menu cmsSelectDate for the selected cell
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Me.Cursor = Cursors.WaitCursor
            ht = dgvStudents.HitTest(e.X, e.Y)
            If (ht.RowIndex = -1) Or (ht.ColumnIndex = -1) Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Making the clicked cell current lets the menu act on the row that was right-clicked,
            ' not on an earlier selection.
            dgvStudents.CurrentCell = dgvStudents(ht.ColumnIndex, ht.RowIndex)

            cmsSelectDate.Items.Clear()
            ht = dgvStudents.HitTest(e.X, e.Y)
            Dim txtMnuItem As String
            Dim [Class] As String = dgvStudents.Rows(ht.RowIndex).Cells("Τμήμα").Value
            ' The delete item is offered only for the user's own classes from GetYTClasses or for
            ' a privilege value of 3 or less; SaveChangesMulSelection checks the same rule again
            ' before clearing.
            If GetYTClasses.Contains([Class]) Or (UserPrivilages() <= 3) Then
                txtMnuItem = "Διαγραφή"
                cmsSelectDate.Items.Add(txtMnuItem)
            End If
            ' This item is a heading; both click handlers reject it with an error.
            txtMnuItem = "Ημερομηνία Διενέργειας Rapid Test"
            cmsSelectDate.Items.Add(txtMnuItem)
            ' Adds dates from DateRangeForCovidTest days ago down to today, oldest first, using
            ' the local clock. Each date is prefixed with four spaces, which the click handler
            ' trims off before parsing.
            For i = DateRangeForCovidTest To 0 Step -1
                Dim dtPlus As Date = Date.Now
                dtPlus = dtPlus.AddDays(-i)
                Dim dtStringDate As String = dtPlus.ToString("dd/MM/yyyy")
                Dim txtFiller As String = "    "
                cmsSelectDate.Items.Add(txtFiller & dtStringDate)
            Next
            ' Sets the expiry to the server's current date with no days added.
            txtMnuItem = "Παρουσίαση Test to Stay"
            cmsSelectDate.Items.Add(txtMnuItem)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Handles a menu choice. When more than one cell is selected the batch path ItemClicked takes
    ''' over. Otherwise the new Safe Pass value is written into the right-clicked row's cell and
    ''' saved through SaveChanges.
    ''' </summary>
    Private Sub cmsSelectDate_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmsSelectDate.ItemClicked
        Dim SelCellCount As Integer = dgvStudents.GetCellCount(DataGridViewElementStates.Selected)
        If SelCellCount > 1 Then
            ItemClicked(e.ClickedItem.Text)
            Exit Sub
        End If

        ' Trimming removes the four-space indent of the date items so IsDate can recognise them.
        Dim mnuItemText As String = Trim(e.ClickedItem.Text)

        cmsSelectDate.Hide()
        '-- The two available methods for clicking on a ToolStripMenuItem are the Click and ItemClicked events. 
        '-- You can put your code in either of these event handlers. However, you should avoid using them together, 
        '-- as the presence of a Click event handler disables the ItemClicked event.
        Dim ColumnIndex As Integer = dgvStudents.Columns("Τελευταία ημερομηνία ισχύος του Safe Pass").Index
        ' The row comes from the hit test stored at right-click time, not from the current
        ' selection.
        Dim RowIndex As Integer = ht.RowIndex
        '--Ημερομηνία διάγνωσης νόσου COVID19
        '--Ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος
        Dim txtDateForExtraYear As String = Nothing
        ' The illness and vaccination items ask for a date by InputBox before any change is made.
        If mnuItemText = "Ημερομηνία διάγνωσης νόσου COVID19" Then
            txtDateForExtraYear = InputBox("Πληκτρολογήστε την ημερομηνία διάγνωσης της νόσου COVID19", "Ημερομηνία διάγνωσης")
        End If
        If mnuItemText = "Ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος" Then
            txtDateForExtraYear = InputBox("Πληκτρολογήστε την ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος", "Ημερομηνία εμβολιασμού")
        End If

        ' Putting DBNull in the cell makes SaveChanges send an empty string, which clears
        ' ExpiryDate.
        If mnuItemText = "Διαγραφή" Then dgvStudents(ColumnIndex, RowIndex).Value = DBNull.Value

        If IsDate(mnuItemText) Then
            ' A date chosen two days ago with DurationOfRapidTest 3 writes tomorrow's date.
            dgvStudents(ColumnIndex, RowIndex).Value = CDate(mnuItemText).AddDays(DurationOfRapidTest).ToString("dd/MM/yyyy")
        End If

        If mnuItemText = "Ημερομηνία διάγνωσης νόσου COVID19" Then
            If IsDate(txtDateForExtraYear) Then
                ' The typed diagnosis date plus DurationOfIllness days; with 180, about six months
                ' later.
                dgvStudents(ColumnIndex, RowIndex).Value = CDate(txtDateForExtraYear).AddDays(DurationOfIllness).ToString("dd/MM/yyyy")
            Else
                ' On invalid input nothing is written and the save step is skipped.
                MsgBox("Μη έγκυρη ημερομηνία", MsgBoxStyle.OkOnly, "Σφάλμα")
                Exit Sub
            End If
        End If

        If mnuItemText = "Ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος" Then
            If IsDate(txtDateForExtraYear) Then
                dgvStudents(ColumnIndex, RowIndex).Value = CDate(txtDateForExtraYear).AddDays(DurationOfVaccination).ToString("dd/MM/yyyy")
            Else
                MsgBox("Μη έγκυρη ημερομηνία", MsgBoxStyle.OkOnly, "Σφάλμα")
                Exit Sub
            End If
        End If

        ' Every option except the heading ends by saving the row's current Safe Pass value.
        If mnuItemText = "Ημερομηνία Διενέργειας Rapid Test" Then
            MsgBox("Μη έγκυρη επιλογή", MsgBoxStyle.OkOnly, "Σφάλμα")
            Exit Sub
        Else
            If mnuItemText = "Παρουσίαση Test to Stay" Then
                ' Uses the server clock so the expiry agrees with the dates that
                ' AddColourTodgvStudents compares against.
                dgvStudents(ColumnIndex, RowIndex).Value = GetDateTimeFromSQLServer.ToString("dd/MM/yyyy")
            End If
            Call SaveChanges(RowIndex, ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Batch version of the menu handler for several selected cells. It builds parallel arrays of
    ''' AMs and yyyy/MM/dd dates, one entry per selected cell, so two selected cells in the same row
    ''' add that student twice. An invalid typed date or the heading item exits before the save,
    ''' leaving the database unchanged.
    ''' </summary>
    Private Sub ItemClicked(mnuItemText As String)
        cmsSelectDate.Hide()

        Dim AMs() As Integer = Nothing 'AM
        Dim Dts() As String = Nothing 'Τελευταία ημερομηνία ισχύος του Safe Pass

        Dim ColumnIndex As Integer = dgvStudents.Columns("Τελευταία ημερομηνία ισχύος του Safe Pass").Index
        ' Asked once before the loop, so all selected students get the same typed date.
        Dim txtDateForExtraYear As String = Nothing
        If mnuItemText = "Ημερομηνία διάγνωσης νόσου COVID19" Then
            txtDateForExtraYear = InputBox("Πληκτρολογήστε την ημερομηνία διάγνωσης της νόσου COVID19", "Ημερομηνία διάγνωσης")
        End If
        If mnuItemText = "Ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος" Then
            txtDateForExtraYear = InputBox("Πληκτρολογήστε την ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος", "Ημερομηνία εμβολιασμού")
        End If

        Dim SelCellCount As Integer = dgvStudents.GetCellCount(DataGridViewElementStates.Selected)
        If SelCellCount > 0 Then
            For i = 0 To SelCellCount - 1
                Dim RowIndex As Integer = dgvStudents.SelectedCells.Item(i).RowIndex

                ' Column index 1 is "ΑΜ" because of the column order set in LoadStudents.
                Dim AM As String = dgvStudents.Item(1, RowIndex).Value.ToString
                If IsNothing(AMs) Then
                    ' The arrays start empty and grow by one slot per selected cell, keeping AMs
                    ' and Dts the same length.
                    ReDim AMs(0) : ReDim Dts(0)
                Else
                    ReDim Preserve AMs(AMs.Length), Dts(Dts.Length)
                End If

                AMs(AMs.Length - 1) = Int(AM)
                Dim indexInDts As Integer = Dts.Length - 1

                If mnuItemText = "Διαγραφή" Then
                    ' An empty string means clear the stored expiry for this student.
                    Dts(indexInDts) = ""
                End If

                If mnuItemText = "Παρουσίαση Test to Stay" Then
                    Dts(indexInDts) = GetDateTimeFromSQLServer.ToString("yyyy/MM/dd")
                End If


                ' Date items carry their indent here; IsDate and CDate accept the leading spaces.
                If IsDate(mnuItemText) Then
                    Dts(indexInDts) = CDate(mnuItemText).AddDays(DurationOfRapidTest).ToString("yyyy/MM/dd")
                End If

                If mnuItemText = "Ημερομηνία διάγνωσης νόσου COVID19" Then
                    If IsDate(txtDateForExtraYear) Then
                        Dts(indexInDts) = CDate(txtDateForExtraYear).AddDays(DurationOfIllness).ToString("yyyy/MM/dd")
                    Else
                        MsgBox("Μη έγκυρη ημερομηνία", MsgBoxStyle.OkOnly, "Σφάλμα")
                        ' Leaving here abandons the whole batch before SaveChangesMulSelection is
                        ' called.
                        Exit Sub
                    End If
                End If

                If mnuItemText = "Ημερομηνία ολοκλήρωσης εμβολιαστικού σχήματος" Then
                    If IsDate(txtDateForExtraYear) Then
                        Dts(indexInDts) = CDate(txtDateForExtraYear).AddDays(DurationOfVaccination).ToString("yyyy/MM/dd")
                    Else
                        MsgBox("Μη έγκυρη ημερομηνία", MsgBoxStyle.OkOnly, "Σφάλμα")
                        Exit Sub
                    End If
                End If

                If mnuItemText = "Ημερομηνία Διενέργειας Rapid Test" Then
                    MsgBox("Μη έγκυρη επιλογή", MsgBoxStyle.OkOnly, "Σφάλμα")
                    Exit Sub
                End If

            Next
            ' All selected students are saved together so the confirmation rules can carry answers
            ' from one student to the next.
            Call SaveChangesMulSelection(-1, -1, AMs, Dts)
        End If
    End Sub

    ''' <summary>
    ''' Writes ExpiryDate for each AM and date pair. An empty date clears the field for permitted
    ''' users. A new student gets an INSERT. An existing one gets an UPDATE after these checks:
    ''' outside More mode, dates too far from the server date are blocked; earlier dates than the
    ''' stored one must be confirmed; dates earlier than the estimate from vaccination and illness
    ''' data are refused or offered for replacement. The grid is reloaded and recoloured afterwards,
    ''' even after Cancel.
    ''' </summary>
    Private Sub SaveChangesMulSelection(RowIndex As Integer, ColumnIndex As Integer, AMs() As Integer, Dts() As String)
        Dim sql As String
        Me.Cursor = Cursors.WaitCursor

        Dim dt As DataTable
        ' Count consecutive Yes (This) and No (Next) answers to the earlier-date prompt. A counter
        ' set to -1 makes that answer automatic for the remaining students.
        Dim varChangeAllThis As Integer = 0
        Dim varChangeAllNext As Integer = 0
        ' Cancel on the earlier-date prompt skips every remaining student, but the reload still
        ' runs.
        Dim CancelButton As Boolean = False
        ' Count consecutive Yes and No answers to the More-mode estimate prompt. After two
        ' identical answers the user is asked whether to repeat it, and a value above 2 then
        ' repeats it without asking.
        Dim safePassUpdateCounter As Integer = 0
        Dim safePassNoUpdateCounter As Integer = 0
        Dim Result As MsgBoxResult

        For i = 0 To AMs.Length - 1
            If Not CancelButton Then
                Dim bSkipNext As Boolean = False
                Dim varAM As Integer = AMs(i) 'AM
                Dim varDt As String = Dts(i)  'Τελευταία ημερομηνία ισχύος του Safe Pass
                Dim txtDate As String = ""
                If varDt <> "" Then
                    txtDate = varDt
                End If
                ' Read before the branch, so it reflects the dates stored before this save.
                Dim estimatedNewSafePassDate As DateTime = calculatenewsfepassdate(varAM)
                If IsDate(txtDate) Then '--Πρόκειται για ημερομηνία
                    sql = "SELECT StudentAM, ExpiryDate FROM COVID_Test WHERE StudentAM=" & varAM
                    dt = RunSqlAccessR(sql)
                    If dt.Rows.Count = 0 Then
                        ' The first record for a student stores the date with the teacher and the
                        ' server time from GETDATE().
                        sql = "INSERT INTO COVID_Test (StudentAM, ExpiryDate, ct_TeacherName, ct_RegDate) VALUES (" & varAM & ", '" & txtDate & "', '" & Replace(TeacherName, "'", "''") & "', GETDATE())"
                        RunSqlAccessR(sql)
                    Else
                        Dim bDoUpdate As Boolean = True
                        ' The prompts below run only while neither answer has been made automatic.
                        If varChangeAllThis <> -1 And varChangeAllNext <> -1 Then '--Και οι δύο μεταβλητές δεν ενεργοποήθηκαν
                            Dim dtExpiryDate As String = dt.Rows(0)("ExpiryDate").ToString
                            Dim IsSameDate As Boolean = False
                            '--We check if the new ExpiryDate differs more than DurationOfRapidTest days from the current date of the server
                            IsSameDate = Math.Abs((GetDateTimeFromSQLServer() - CDate(txtDate)).Days) > DurationOfRapidTest
                            If Not (isbtnMoreClicked) And IsSameDate Then
                                MsgBox("Η 'Τελευταία ημερομηνία ισχύος του Safe Pass' διαφέρει περισσότερες από " & DurationOfRapidTest & " μέρες από την ημερομηνία που ήδη υπάρχει." & vbNewLine &
                                       "Παρακαλώ επικοινωνσήστε με τον ΥΤ ή τον διοικητικό ΒΔ ή ΒΔΑ ή Διευθυντή." & vbNewLine &
                                       "Αν είστε ένας από τους ΥΤ ή τον διοικητικός ΒΔ ή ΒΔΑ ή Διευθυντής πατήστε στο κουμπί 'Περισσότερα' και δοκιμάστε ξανά",
                                                           MsgBoxStyle.OkOnly, "Δεν μπορείτε να αλλάξετε την ημερομηνία")
                                ' Blocks the update later in the non-More branch; bDoUpdate is
                                ' left True so the estimate check there still runs.
                                bSkipNext = True
                            Else
                                If IsDate(dtExpiryDate) Then
                                    ' Asks only when the stored date is later than the new one;
                                    ' equal or later new dates skip the prompt.
                                    If CDate(dtExpiryDate) > CDate(txtDate) Then '--Και αν έτσι είναι
                                        Dim Result1 As MsgBoxResult = MsgBox("Η ημερομηνία που καταχωρείτε (" & CDate(txtDate).ToString("dd/MM/yyyy") & ") είναι προγενέστερη αυτής που ήδη υπάρχει (" &
                                                       CDate(dtExpiryDate).ToString("dd/MM/yyyy") & ") για τον μαθητή με ΑΜ " & varAM & ". Σίγουρα θέλετε να προχωρήσετε;" & vbNewLine &
                                       "Yes: Θα τροποποιηθεί η Ημερομηνία και θα προχωρήσει στους επόμενους μαθητές." & vbNewLine &
                                       "Νο: ΔΕΝ θα τροποποιηθεί η Ημερομηνία και θα προχωρήσει στους επόμενους μαθητές." & vbNewLine &
                                       "Cancel: ΔΕΝ θα τροποποιηθεί η Ημερομηνία και ΔΕΝ θα προχωρήσει στους επόμενους μαθητές.", MsgBoxStyle.YesNoCancel, "Προσοχή")
                                        If Result1 = MsgBoxResult.Yes Then
                                            varChangeAllNext = 0
                                            bDoUpdate = True
                                            ' A second Yes in a row offers to make Yes automatic
                                            ' by setting the counter to -1. A No resets this
                                            ' counter.
                                            If varChangeAllThis >= 1 Then
                                                If MsgBox("Να γίνει το ίδιο και για τις επόμενες περιπτώσεις;", MsgBoxStyle.YesNo, "Προσοχή") = MsgBoxResult.Yes Then
                                                    varChangeAllThis = -1
                                                End If
                                            End If
                                            If varChangeAllThis <> -1 Then
                                                varChangeAllThis = varChangeAllThis + 1
                                            End If
                                        ElseIf Result1 = MsgBoxResult.Cancel Then
                                            CancelButton = True
                                            bDoUpdate = False
                                        Else
                                            varChangeAllThis = 0
                                            bDoUpdate = False
                                            ' A second No in a row offers to make No automatic.
                                            ' From then on, the check after this block decides
                                            ' each student by comparing dates.
                                            If varChangeAllNext >= 1 Then
                                                If MsgBox("Να γίνει το ίδιο και για τις επόμενες περιπτώσεις;", MsgBoxStyle.YesNo, "Προσοχή") = MsgBoxResult.Yes Then
                                                    varChangeAllNext = -1
                                                End If
                                            End If
                                            If varChangeAllNext <> -1 Then
                                                varChangeAllNext = varChangeAllNext + 1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' With automatic No, the new date is written only if it is not earlier
                        ' than the stored one, or if the stored value is not a date.
                        If varChangeAllNext = -1 Then
                            Dim dtExpiryDate As String = dt.Rows(0)("ExpiryDate").ToString
                            If IsDate(dtExpiryDate) Then
                                bDoUpdate = (CDate(dtExpiryDate) <= CDate(txtDate))
                            Else
                                bDoUpdate = True
                            End If
                        End If

                        If bDoUpdate Then
                            If isbtnMoreClicked Then
                                ' calculatenewsfepassdate returns a date far before 2019 when no
                                ' vaccination or illness dates exist, and the 2019/1/1 comparison
                                ' excludes that case. The prompt appears only when the estimate is
                                ' later than the new date.
                                If Not IsNothing(estimatedNewSafePassDate) And estimatedNewSafePassDate > CDate("2019/1/1") And estimatedNewSafePassDate > CDate(txtDate) Then
                                    '--The Safe Pass date is different than the estimated safe pass date
                                    If safePassNoUpdateCounter < 2 And safePassUpdateCounter < 2 Then
                                        Result = MsgBox("Η 'Τελευταία ημερομηνία ισχύος του Safe Pass' δεν είναι συμβατή με τις υπόλοιπες πληροφοριές που έχετε καταχωρήσει." & vbNewLine &
                        "Θέλετε να τροποποιηθεί η 'Τελευταία ημερομηνία ισχύος του Safe Pass' από " & CDate(txtDate).ToString("dd/MM/yyyy") & " σε " & estimatedNewSafePassDate & ";", MsgBoxStyle.YesNo, "Μη συμβατή ημερομηνία")

                                        If Result = MsgBoxResult.Yes Then
                                            safePassUpdateCounter += 1
                                            safePassNoUpdateCounter = 0
                                        Else
                                            safePassNoUpdateCounter += 1
                                            safePassUpdateCounter = 0
                                        End If
                                    End If

                                    ' These lines make the answer automatic. For example, Yes, Yes
                                    ' and then Yes to the repeat question leave the counters at 3
                                    ' and 1, so later students skip the prompt and get Result Yes.
                                    If safePassNoUpdateCounter > 1 Then
                                        Result = MsgBoxResult.No
                                    End If
                                    If safePassUpdateCounter > 1 Then
                                        Result = MsgBoxResult.Yes
                                    End If

                                    ' Answering No to the repeat question resets both counters, so
                                    ' the next mismatch is asked again.
                                    If safePassNoUpdateCounter = 2 Or safePassUpdateCounter = 2 Then
                                        If MsgBox("Να γίνει το ίδιο και για τις επόμενες περιπτώσεις;", MsgBoxStyle.YesNo, "Προσοχή") = MsgBoxResult.Yes Then
                                            safePassUpdateCounter += 1
                                            safePassNoUpdateCounter += 1
                                        Else
                                            safePassUpdateCounter = 0
                                            safePassNoUpdateCounter = 0
                                        End If
                                    End If

                                    If Result = MsgBoxResult.Yes Then
                                        ' Yes replaces the entered date with the estimate before
                                        ' the UPDATE.
                                        txtDate = estimatedNewSafePassDate.ToString("yyyy/MM/dd")
                                    End If
                                End If
                                ' In More mode the UPDATE runs whatever the estimate answer was.
                                sql = "UPDATE COVID_Test SET ExpiryDate ='" & txtDate & "', ct_TeacherName = '" & Replace(TeacherName, "'", "''") & "', ct_RegDate = GETDATE()  WHERE StudentAM=" & varAM
                                dt = RunSqlAccessR(sql)
                            Else
                                ' Outside More mode, a date earlier than the estimate is refused
                                ' with a message and not saved.
                                If Not IsNothing(estimatedNewSafePassDate) And estimatedNewSafePassDate > CDate("2019/1/1") And estimatedNewSafePassDate > CDate(txtDate) Then
                                    Dim Button = MsgBox("Η 'Τελευταία ημερομηνία ισχύος του Safe Pass' δεν είναι συμβατή με τις υπόλοιπες πληροφοριές που υπάρχουν καταχωρημένες και αφορούν στις ημερομηνίες εμβολιασμού και νόσησης." & vbNewLine &
                                       "Παρακαλώ επικοινωνσήστε με τον ΥΤ ή τον διοικητικό ΒΔ ή ΒΔΑ ή Διευθυντή." & vbNewLine &
                                       "Αν είστε ένας από τους ΥΤ ή τον διοικητικός ΒΔ ή ΒΔΑ ή Διευθυντής πατήστε στο κουμπί 'Περισσότερα' και δοκιμάστε ξανά",
                                                       MsgBoxStyle.OkOnly, "Δεν μπορείτε να αλλάξετε την ημερομηνία")
                                Else
                                    If Not bSkipNext Then
                                        sql = "UPDATE COVID_Test SET ExpiryDate ='" & txtDate & "', ct_TeacherName = '" & Replace(TeacherName, "'", "''") & "', ct_RegDate = GETDATE()  WHERE StudentAM=" & varAM
                                        dt = RunSqlAccessR(sql)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else '--Πρόκειται για κενή ημερομηνία και θέλουμε να κρατήσουμε τις Δόσεις (ΑΜ & Class)
                    ' Clearing needs the student's class; dt.Rows(0) assumes the AM exists in
                    ' Students.
                    sql = "SELECT Class FROM Students WHERE AM= " & varAM
                    dt = RunSqlAccessR(sql)
                    Dim varClass As String = dt.Rows(0)("Class")
                    Dim TeacherClasses As List(Of String) = GetYTClasses()
                    ' Only the user's classes from GetYTClasses, or a privilege value of 3 or
                    ' less, may clear a date. For anyone else the student is skipped with no
                    ' message.
                    If TeacherClasses.Contains(varClass) Or (UserPrivilages() <= 3) Then
                        ' Only ExpiryDate is nulled; the dose and illness fields in the same
                        ' record stay.
                        sql = "UPDATE COVID_Test SET ExpiryDate =null WHERE StudentAM=" & varAM
                        RunSqlAccessR(sql)
                    End If
                End If
            End If
        Next

        '--Reload dgvStudents
        Call LoadStudents(Not rbAllStudents.Checked)
        '--Add colour
        Call AddColourTodgvStudents()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Raised on every assignment of isbtnMoreClicked, including assignments that do not change the
    ''' value.
    ''' </summary>
    Public Event isbtnMoreClickedChanged(ByVal newValue As Boolean)
    Private _isbtnMoreClicked As Boolean
    ''' <summary>
    ''' Declared Integer over a Boolean field. True reads back as -1, and the bitwise Not in
    ''' btnMore_Click maps -1 to 0 and 0 to -1, so the toggle still alternates.
    ''' </summary>
    Property isbtnMoreClicked As Integer
        Get
            Return _isbtnMoreClicked
        End Get
        Set(value As Integer)
            _isbtnMoreClicked = value
            RaiseEvent isbtnMoreClickedChanged(value)
        End Set
    End Property

    ''' <summary>
    ''' Toggles More mode. The property setter raises the event that relabels the button and reloads
    ''' the grid.
    ''' </summary>
    Private Sub btnMore_Click(sender As Object, e As EventArgs) Handles btnMore.Click
        isbtnMoreClicked = Not isbtnMoreClicked 'isbtnMoreClicked raise the event isbtnMoreClickedChanged
    End Sub

    ''' <summary>
    ''' Both branches reload the students so LoadStudents can show or hide the extra columns for the
    ''' new flag. The reload keeps the current group or all-students mode.
    ''' </summary>
    Private Sub isbtnMoreClickedChanged_changed(newValue As Boolean) Handles Me.isbtnMoreClickedChanged
        If isbtnMoreClicked Then
            btnMore.Text = "<<Λιγότερα"
            Call LoadStudents(Not rbAllStudents.Checked)
        Else
            btnMore.Text = "Περισσότερα>>"
            Call LoadStudents(Not rbAllStudents.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Saves an edited check or date cell straight to COVID_Test, after checking that every date
    ''' cell in the row is empty or valid. It then stamps the editor and time, and offers to move
    ''' the Safe Pass date forward when the stored dates give a later estimate. The Safe Pass and
    ''' stamp columns are not dictionary keys, so the values this handler writes back to the grid
    ''' end at the key check.
    ''' </summary>
    Private Sub dgvStudents_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellValueChanged
        '--Save possible changes in checkbox cell values into COVID_Test
        Dim AllCheckColumns As String() = {"PermitToTestExist", "IsVaccinated1", "IsVaccinated2", "Vaccination_Completed", "IsVaccinatedRepeat"} '--Corresponding COVID_Test columns
        Dim AllDateColumns As String() = {"IsVaccinated1_Date", "IsVaccinated2_Date", "IsVaccinatedRepeat_Date", "HasRecovered_Date"} '--Corresponding COVID_Test columns
        Dim AllMatchingColumns As New Dictionary(Of String, String) From {
            {"Άδεια Διεξαγωγής TEST", "PermitToTestExist"},
            {"1η Δόση", "IsVaccinated1"},
            {"Ημερομηνία 1ης Δόσης", "IsVaccinated1_Date"},
            {"2η Δόση", "IsVaccinated2"},
            {"Ημερομηνία 2ης Δόσης", "IsVaccinated2_Date"},
            {"Συμπληρωμένο Εμβολιαστικό Σχήμα", "Vaccination_Completed"},
            {"Επαναληπτική Δόση", "IsVaccinatedRepeat"},
            {"Ημ. τελευταίας Επαναληπτικής Δόσης", "IsVaccinatedRepeat_Date"},
            {"Ημ. τελευταίας διάγνωσης", "HasRecovered_Date"}
        }

        Dim dtGrid As String = dgvStudents.Columns(e.ColumnIndex).Name 'dgvStudents Column Name
        ' Edits in any other column, including Safe Pass, leave this handler at once.
        If AllMatchingColumns.ContainsKey(dtGrid) Then
            Dim dtCovid As String = AllMatchingColumns.Item(dtGrid) 'DB column name

            '--Check if there is a Ημερομηνία 1ης Δόσης and is valid
            Dim varStringDate As String = dgvStudents.Item(dgvStudents.Columns("Ημερομηνία 1ης Δόσης").Index, e.RowIndex).Value.ToString
            ' DBNull.ToString is empty, so blank date cells pass this check; only non-blank text
            ' that is not a date stops the save.
            If varStringDate <> "" And Not (IsDate(varStringDate)) Then
                MsgBox("Η 'Ημερομηνία 1ης Δόσης' δεν είναι έγκυρη")
                Exit Sub
            End If

            '--Check if there is a Ημερομηνία 2ης Δόσης and is valid
            varStringDate = dgvStudents.Item(dgvStudents.Columns("Ημερομηνία 2ης Δόσης").Index, e.RowIndex).Value.ToString
            If varStringDate <> "" And Not (IsDate(varStringDate)) Then
                MsgBox("Η 'Ημερομηνία 2ης Δόσης' δεν είναι έγκυρη")
                Exit Sub
            End If

            '--Check if there is a Ημ. τελευταίας Επαναληπτικής Δόσης and is valid
            varStringDate = dgvStudents.Item(dgvStudents.Columns("Ημ. τελευταίας Επαναληπτικής Δόσης").Index, e.RowIndex).Value.ToString
            If varStringDate <> "" And Not (IsDate(varStringDate)) Then
                MsgBox("Η 'Ημ. τελευταίας Επαναληπτικής Δόσης' δεν είναι έγκυρη")
                Exit Sub
            End If

            '--Check if there is a Ημ. τελευταίας διάγνωσης and is valid
            varStringDate = dgvStudents.Item(dgvStudents.Columns("Ημ. τελευταίας διάγνωσης").Index, e.RowIndex).Value.ToString
            If varStringDate <> "" And Not (IsDate(varStringDate)) Then
                MsgBox("Η 'Ημ. τελευταίας διάγνωσης' δεν είναι έγκυρη")
                Exit Sub
            End If


            Dim txtAM As String = dgvStudents.Item(dgvStudents.Columns("ΑΜ").Index, e.RowIndex).Value.ToString

            Dim sql As String = "SELECT * FROM COVID_Test WHERE StudentAM=" & txtAM
            Dim dt As DataTable = RunSqlAccessR(sql)
            ' Creates an empty record first so the UPDATE statements below always have a row to
            ' change.
            If dt.Rows.Count = 0 Then
                sql = "INSERT INTO COVID_Test (StudentAM) VALUES (" & txtAM & ")"
                dt = RunSqlAccessR(sql)
            End If

            '--Save the relevant Δόση check (True or False) into COVID_Test
            If AllCheckColumns.Contains(dtCovid) Then 'dtCovid: DB column which concernes a student health
                ' Stores the Boolean cell as 1 or 0 in the column named by the dictionary.
                Dim intIsVaccinated1 As Integer = If(CBool(dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value), 1, 0)
                sql = "UPDATE COVID_Test SET " & dtCovid & " = " & intIsVaccinated1 & " WHERE StudentAM=" & txtAM
                RunSqlAccessR(sql)
            End If

            '--Save the relevant Date into COVID_Test. If this Date is blank remove it.
            If AllDateColumns.Contains(dtCovid) Then
                Dim strIsVaccinated1_Date As String = dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value.ToString
                If strIsVaccinated1_Date = "" Then
                    sql = "UPDATE COVID_Test SET " & dtCovid & " =null WHERE StudentAM=" & txtAM
                Else
                    ' Dates are written as yyyy/MM/dd whatever format the user typed, and a blank
                    ' cell stores null.
                    sql = "UPDATE COVID_Test SET " & dtCovid & " ='" & CDate(strIsVaccinated1_Date).ToString("yyyy/MM/dd") & "' WHERE StudentAM=" & txtAM
                End If
                RunSqlAccessR(sql)
            End If

            ' Records who made the change and when, using server time.
            sql = "UPDATE COVID_Test SET ct_TeacherName = '" & Replace(TeacherName, "'", "''") & "', ct_RegDate = GETDATE()  WHERE StudentAM=" & txtAM
            RunSqlAccessR(sql)

            ' The grid copy is updated in place so no reload is needed to show the new stamp.
            dgvStudents.Item(dgvStudents.Columns("Ενημερώθηκε από").Index, e.RowIndex).Value = TeacherName
            dgvStudents.Item(dgvStudents.Columns("Ημερομηνία ενημέρωσης").Index, e.RowIndex).Value = GetDateTimeFromSQLServer()

            '--Checking if the Safe pass expiry date need to be modified
            Dim r As DataGridViewRow = dgvStudents.Rows(e.RowIndex)
            Dim intAM As Integer = Int(r.Cells("ΑΜ").Value)
            ' The estimate is computed after the UPDATEs because calculatenewsfepassdate reads the
            ' dates from the database, not from the grid.
            Dim estimatedNewSafePassDate As Date = calculatenewsfepassdate(intAM)
            ' A missing Safe Pass date becomes the default Date, so any estimate after 2019 counts
            ' as later and triggers the prompt.
            Dim SafePassDateValue As Date = If(IsDBNull(dgvStudents.Item(dgvStudents.Columns("Τελευταία ημερομηνία ισχύος του Safe Pass").Index, e.RowIndex).Value),
                                                Nothing, dgvStudents.Item(dgvStudents.Columns("Τελευταία ημερομηνία ισχύος του Safe Pass").Index, e.RowIndex).Value)
            If Not IsNothing(estimatedNewSafePassDate) And estimatedNewSafePassDate > CDate("2019/1/1") And estimatedNewSafePassDate > SafePassDateValue Then
                '--The Safe Pass date is different than the estimated safe pass date
                Dim Result As MsgBoxResult = MsgBox("Η 'Τελευταία ημερομηνία ισχύος του Safe Pass' δεν είναι συμβατή με τις υπόλοιπες πληροφοριές που έχετε καταχωρήσει." & vbNewLine &
                        "Θέλετε να τροποποιηθεί η 'Τελευταία ημερομηνία ισχύος του Safe Pass' από " & SafePassDateValue & " σε " & estimatedNewSafePassDate & ";", MsgBoxStyle.YesNo, "Μη συμβατή ημερομηνία")

                If Result = MsgBoxResult.Yes Then
                    dgvStudents.Item(dgvStudents.Columns("Τελευταία ημερομηνία ισχύος του Safe Pass").Index, e.RowIndex).Value = estimatedNewSafePassDate
                    ' Saving through SaveChanges applies the batch rules to the new date and
                    ' reloads the grid.
                    Call SaveChanges(e.RowIndex, 0)
                End If
            End If

            '--Add colour
            Call AddColourTodgvStudents()
        End If
    End Sub

    ''' <summary>
    ''' Estimates a Safe Pass expiry from the stored dates: the second dose or repeat dose plus
    ''' DurationOfVaccination_months, and recovery plus DurationOfIllness_months, keeping the
    ''' latest. For example, a second dose 14 months ago shifted by 12 months lands 2 months ago,
    ''' while recovery 1 month ago shifted by 6 lands 5 months ahead, so the result is 5 months
    ''' ahead. With no recorded dates the result lies far before 2019.
    ''' </summary>
    Private Function calculatenewsfepassdate(AM As Integer) As Date
        Dim estimatedNewSafePassDate As Date = Nothing
        Dim sql As String = "SELECT StudentAM, IsVaccinated1_Date, IsVaccinated2_Date, IsVaccinatedRepeat_Date, HasRecovered_Date FROM COVID_Test WHERE StudentAM=" & AM
        Dim dt As DataTable = RunSqlAccessR(sql)

        '--Get estimation for the new safepass date
        Dim IsVaccinated1Date As Date = Nothing
        Dim IsVaccinated2Date As Date = Nothing
        Dim IsVaccinatedRepeatDate As Date = Nothing
        Dim HasRecovered_Date As Date = Nothing
        ' Columns that are null, or a missing record, leave the default Date value.
        If dt.Rows.Count > 0 Then
            IsVaccinated1Date = If(IsDBNull(dt.Rows(0)("IsVaccinated1_Date")),
                                                Nothing, dt.Rows(0)("IsVaccinated1_Date"))
            IsVaccinated2Date = If(IsDBNull(dt.Rows(0)("IsVaccinated2_Date")),
                                                Nothing, dt.Rows(0)("IsVaccinated2_Date"))
            IsVaccinatedRepeatDate = If(IsDBNull(dt.Rows(0)("IsVaccinatedRepeat_Date")),
                                                Nothing, dt.Rows(0)("IsVaccinatedRepeat_Date"))
            HasRecovered_Date = If(IsDBNull(dt.Rows(0)("HasRecovered_Date")),
                                                Nothing, dt.Rows(0)("HasRecovered_Date"))
        End If

        If Not IsNothing(IsVaccinated2Date) Then
            IsVaccinated2Date = IsVaccinated2Date.AddMonths(DurationOfVaccination_months)
            estimatedNewSafePassDate = IsVaccinated2Date
        End If

        If Not IsNothing(IsVaccinatedRepeatDate) Then
            IsVaccinatedRepeatDate = IsVaccinatedRepeatDate.AddMonths(DurationOfVaccination_months)
            ' Keeps the later of the running estimate and the shifted repeat-dose date.
            If IsNothing(estimatedNewSafePassDate) Or estimatedNewSafePassDate < IsVaccinatedRepeatDate Then
                estimatedNewSafePassDate = IsVaccinatedRepeatDate
            End If
        End If

        If Not IsNothing(HasRecovered_Date) Then
            HasRecovered_Date = HasRecovered_Date.AddMonths(DurationOfIllness_months)
            ' Keeps the later of the running estimate and the shifted recovery date.
            If IsNothing(estimatedNewSafePassDate) Or estimatedNewSafePassDate < HasRecovered_Date Then
                estimatedNewSafePassDate = HasRecovered_Date
            End If
        End If

        Return estimatedNewSafePassDate
    End Function


    ''' <summary>
    ''' Toggles the check columns on a single click: DBNull becomes True, and otherwise the value
    ''' flips. The change raises dgvStudents_CellValueChanged, which saves it.
    ''' </summary>
    Private Sub dgvStudents_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvStudents.CellClick
        '--If checkbox means the intersection between "Άδεια Διεξαγωγής TEST" and Student row in 
        '--dgvStudents, "1η Δόση", "2η Δόση", "Συμπληρωμένο Εμβολιαστικό Σχήμα", "Επαναληπτική Δόση"
        '--in case the DBNull => true
        '--in case True => False and vice versa
        Dim AllCheckColumns As String() = {"Άδεια Διεξαγωγής TEST", "1η Δόση", "2η Δόση", "Συμπληρωμένο Εμβολιαστικό Σχήμα", "Επαναληπτική Δόση"}
        ' Header clicks give index -1 and are ignored.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        Dim dtGrid As String = dgvStudents.Columns(e.ColumnIndex).Name 'dgvStudents Column Name
        If AllCheckColumns.Contains(dtGrid) Then
            If IsDBNull(dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value) Then
                dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value = True
            Else
                dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value = Not (dgvStudents.Item(e.ColumnIndex, e.RowIndex).Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form when it loads. It removes COVID_Test rows for AMs that are no longer in
    ''' Students, then overrides the default durations with any non-null Settings values and derives
    ''' their month counts. It shows the settings menu only to users with an approved type-15 duty
    ''' or a privilege value of exactly 0.
    ''' </summary>
    Private Sub frmCovid_Test_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sql As String
        ' Removing these rows means each COVID_Test record left belongs to a student the queries
        ' can list.
        sql = "DELETE FROM COVID_Test WHERE StudentAM NOT IN (SELECT AM FROM Students)"
        Dim dt As DataTable
        RunSqlAccessR(sql)

        '-- We read strings from the Settings Table of the Database:
        '-- string gia tis prosfates allages
        sql = "SELECT [DateRangeForCovidTest],[DurationOfRapidTest],[DurationOfVaccination],[DurationOfIllness]" &
          "FROM [Settings]"

        dt = RunSqlAccessR(sql)
        If dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)("DateRangeForCovidTest")) Then
                DateRangeForCovidTest = dt.Rows(0)("DateRangeForCovidTest") '--For dgvstudents context menu
            End If
            If Not IsDBNull(dt.Rows(0)("DurationOfRapidTest")) Then
                DurationOfRapidTest = dt.Rows(0)("DurationOfRapidTest") ' --Duration of validity for Rapid Test Result
            End If
            If Not IsDBNull(dt.Rows(0)("DurationOfVaccination")) Then
                DurationOfVaccination = dt.Rows(0)("DurationOfVaccination") '--Duration of validity for Vaccination.
                ' Recomputed only when the Settings value is present; otherwise the default of 12
                ' months stays.
                DurationOfVaccination_months = CInt(DurationOfVaccination / 30) '--Duration of validity for Vaccination. Same as DurationOfVaccination but in months
            End If
            If Not IsDBNull(dt.Rows(0)("DurationOfIllness")) Then
                DurationOfIllness = dt.Rows(0)("DurationOfIllness") '--Duration of validity for Illness.
                DurationOfIllness_months = CInt(DurationOfIllness / 30) '--Duration of validity for Illness. Same as DurationOfIllness but in months
            End If
        Else

        End If

        sql = "SELECT * FROM tblExtraDuties WHERE dtApproved = 1 And dtTeacherName='" & Replace(TeacherName, "'", "''") & "';" 'Is this teacher a day counsellor?
        dt = RunSqlAccessR(sql)
        Dim IsDayCounsel As Boolean = False
        If dt.Rows.Count > 0 Then
            Dim q As IEnumerable(Of Object) = From AllRows As DataRow In dt Select AllRows("dtType") Distinct
            If q.Contains(15) Then IsDayCounsel = True
        End If


        ' Stricter than the More button rule: only a privilege value of 0 qualifies here, not 3 or
        ' less.
        If IsDayCounsel Or (UserPrivilages() = 0) Then
            mnuCovidTestSettings.Visible = True
        Else
            mnuCovidTestSettings.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Applies the same sizing choice as LoadStudents without reloading the data.
    ''' </summary>
    Private Sub chkShowAllColumns_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllColumns.CheckedChanged
        '--chkShowAllColumns CheckedChanged
        If chkShowAllColumns.Checked Then
            '--Stretch the DataGridview columns to fit the available space
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Else
            dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End If
    End Sub

    ''' <summary>
    ''' Exports the grid as bound.
    ''' </summary>
    Private Sub btnExport2Excel_Click(sender As Object, e As EventArgs) Handles btnExport2Excel.Click
        Call ExportExcel.ExportDGVtoExcel(dgvStudents)
    End Sub

    ''' <summary>
    ''' Opens the general settings dialog showing only TabPage21. The other tabs are removed from
    ''' the shared My.Forms instance, which is disposed afterwards, so the next use of
    ''' My.Forms.FrmGeneralSettings creates a new instance with all its tabs.
    ''' </summary>
    Private Sub mnuCovidTestSettings_GeneralSettings_Click(sender As Object, e As EventArgs) Handles mnuCovidTestSettings_GeneralSettings.Click
        Me.Cursor = Cursors.WaitCursor
        Dim frmSettings As FrmGeneralSettings = My.Forms.FrmGeneralSettings
        frmSettings.TabControl1.SelectedTab = frmSettings.TabPage21
        ' ToList takes a copy, so tabs can be removed from the collection while looping.
        For Each tp As TabPage In frmSettings.TabControl1.TabPages.Cast(Of TabPage).ToList()
            If tp.Name <> "TabPage21" Then
                frmSettings.TabControl1.TabPages.Remove(tp)
            End If
        Next
        frmSettings.ShowDialog()
        frmSettings.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

End Class
