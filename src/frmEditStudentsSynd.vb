' Edits which students belong to each group listed in dgvSynd by recording pending additions and
' removals in tblAddStudentsToSynd, and later applies them to StudentChoices and Students. Each
' pending row holds a StudentID, a Choice, AddSynd (1 adds, 0 removes) and stCode. stCode is 0 for
' ordinary changes or a key from ReasonToBeInOtherClass for special-class changes. The member
' grids are rebuilt from queries that merge stored choices with these pending rows, so they are
' reloaded after every change, and most loaders read the current rows of dgvSynd and the student
' grids. Saving runs CommitChangesInSynds, where special-class additions create extra Students
' rows whose AM is longer than AM_Length, and other methods recognise such copies by that length.
' Two error grids list students whose timetable row count is too low, or who have two entries in
' one Day and Period.
Imports System.Data.OleDb

Public Class frmEditStudentsSynd
    ''' <summary>
    ''' Orphaned rows are purged first so no query below meets a StudentID missing from Students.
    ''' The group lists are filled before the member loaders because those loaders read
    ''' dgvSynd.CurrentRow and dgvTmSynd.CurrentRow.
    ''' </summary>
    Private Sub FrmEditStudentsSynd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DeleteStudentsNotIntblStudents()
        LoadSyndidaskalies()
        LoadMathitesSyndidaskalias()
        LoadTmSynd()
        LoadMathitesTmSynd()
        LoadSpecialClasses()

        LoadStudentsWithErrors()

    End Sub

    ''' <summary>
    ''' Builds a two-column table from ReasonToBeInOtherClass so the combo shows each value and
    ''' returns its key. That key is what AddStudentToSynd writes as stCode, and what
    ''' LoadMathitesSyndidaskalias selects from the first character of a long AM.
    ''' </summary>
    Private Sub LoadSpecialClasses()
        Dim dt As New DataTable

        dt.Columns.Add("SpecialClass", Type.GetType("System.String"))
        dt.Columns.Add("key", Type.GetType("System.Int32"))

        For Each SpecialClass In ReasonToBeInOtherClass
            Dim Dr As DataRow = dt.NewRow()

            Dim key As Integer
            Dim value As String

            key = SpecialClass.key
            value = SpecialClass.value
            Dr = dt.NewRow()

            Dr("SpecialClass") = value
            Dr("key") = key

            dt.Rows.Add(Dr)
        Next

        cbSpecialClasses.DataSource = dt
        cbSpecialClasses.DisplayMember = "SpecialClass"
        cbSpecialClasses.ValueMember = "key"
    End Sub

    ''' <summary>
    ''' Lists every distinct non-blank TmSynd in TimeTable that is not the Class of any student
    ''' whose AM is at most AM_Length long, so regular classes are left out. The column alias
    ''' Συνδιδασκαλία is the name every other method reads from dgvSynd.
    ''' </summary>
    Private Sub LoadSyndidaskalies()
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String
        sSql = "SELECT DISTINCT TmSynd AS Συνδιδασκαλία FROM TimeTable WHERE tmsynd<>'' AND tmsynd NOT IN (SELECT DISTINCT Class FROM Students WHERE class<>'' AND LEN(AM)<=" & AM_Length & ")" &
               " ORDER BY TmSynd"

        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)
        dgvSynd.DataSource = dt
        dgvSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills dgvSyndStudents with the current members of the group selected in dgvSynd. When
    ''' ChangeRb is True it also sets rbKanoniko or rbSpecialClasses to match the rows found.
    ''' Callers that have just written a change pass False, so the user's radio choice is kept.
    ''' </summary>
    Private Sub LoadMathitesSyndidaskalias(Optional ByVal ChangeRb = True)
        Me.Cursor = Cursors.WaitCursor
        ' The current row index is saved before the grid is cleared, so the same position can be
        ' reselected after the reload.
        Dim n As Integer = 0
        If Not IsNothing(dgvSyndStudents.CurrentRow) Then
            n = dgvSyndStudents.CurrentRow.Index
        End If
        dgvSyndStudents.DataSource = Nothing
        If Not IsNothing(dgvSynd.CurrentRow) Then
            Dim sSynd As String = dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value
            Dim sTm As String
            ' Membership is the UNION of four selects. Two cover students who chose the group and
            ' students whose Class is the group, each minus those with a pending removal
            ' (AddSynd=0). The other two, identical, cover students with a pending addition
            ' (AddSynd=1). UNION drops the duplicate rows, and ORDER BY sorts the whole union.
            sTm = "SELECT Students.StudentID, AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE StudentChoices.Choice='" & SqlText(sSynd) &
                "' AND Students.StudentID NOT IN " &
                "(SELECT [tblAddStudentsToSynd].StudentID FROM [tblAddStudentsToSynd] WHERE  Choice='" & SqlText(sSynd) & "' AND AddSynd=0)" &
                " UNION SELECT Students.StudentID, AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students JOIN tblAddStudentsToSynd ON Students.StudentID=tblAddStudentsToSynd.StudentID " &
                "WHERE tblAddStudentsToSynd.Choice='" & SqlText(sSynd) & "' AND AddSynd = 1" &
                " UNION SELECT Students.StudentID, AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students  WHERE Students.Class='" & SqlText(sSynd) & "' " &
                " AND Students.StudentID NOT IN " &
                "(SELECT [tblAddStudentsToSynd].StudentID FROM [tblAddStudentsToSynd] WHERE  Choice='" & SqlText(sSynd) & "' AND AddSynd=0)" &
                " UNION SELECT Students.StudentID, AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students JOIN tblAddStudentsToSynd ON Students.StudentID=tblAddStudentsToSynd.StudentID " &
                "WHERE tblAddStudentsToSynd.Choice='" & SqlText(sSynd) & "' AND AddSynd = 1" &
                " ORDER BY LastName, FirstName"

            Dim dt As DataTable = RunSqlAccessR(sTm, -10, 0)
            If dt.Rows.Count > 0 Then
                dgvSyndStudents.DataSource = dt
                ' StudentID stays in the table for later lookups but is hidden, which is why the
                ' code below targets column 1: a hidden cell cannot be made current.
                dgvSyndStudents.Columns("StudentID").Visible = False

                dgvSyndStudents.Columns("AM").Width = 50
                dgvSyndStudents.Columns("Επίθετο").Width = 120
                dgvSyndStudents.Columns("Όνομα").Width = 120
                dgvSyndStudents.Columns("Τμήμα").Width = 40

                ' Sorting is disabled so rows keep the query's ORDER BY, which the saved-index
                ' restore below relies on.
                For Each col As DataGridViewColumn In dgvSyndStudents.Columns
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                Next

                ' Chng lets only the first long-AM row drive the radio buttons. For example, with
                ' rows regular, long, regular, the first row checks rbKanoniko. The second checks
                ' rbSpecialClasses and selects the key from its first AM character, and the third
                ' changes nothing.
                Dim Chng As Boolean = False
                For i As Integer = 0 To dgvSyndStudents.RowCount - 1
                    ' Each row is made current in turn because the test below reads CurrentRow
                    ' rather than a row variable.
                    dgvSyndStudents.CurrentCell = dgvSyndStudents(1, i)
                    If dgvSyndStudents.CurrentRow.Cells("AM").Value.ToString.Length > AM_Length Then
                        For Each cell As DataGridViewCell In dgvSyndStudents.CurrentRow.Cells
                            cell.Style.BackColor = Color.BlueViolet
                            ' The first character of the long AM is converted to an integer and
                            ' used as the combo's SelectedValue key.
                            Dim tt As Integer = Strings.Left(dgvSyndStudents.CurrentRow.Cells("AM").Value.ToString, 1)
                            If ChangeRb And Chng = False Then
                                ' Checking rbSpecialClasses fires rbSpecialClasses_CheckedChanged,
                                ' and so ShowErrors, when it was not already checked.
                                rbSpecialClasses.Checked = True
                                cbSpecialClasses.SelectedValue = tt
                                Chng = True
                            End If
                        Next
                    Else
                        If ChangeRb And Chng = False Then
                            rbKanoniko.Checked = True
                        End If

                    End If
                Next


                ' Moves to row 0 first, then to the saved index, or to the last row when the
                ' reloaded grid is shorter. Example: a saved index of 7 with 5 rows selects row 4.
                dgvSyndStudents.CurrentCell = dgvSyndStudents(1, 0)
                If dgvSyndStudents.Rows.Count > n Then
                    dgvSyndStudents.CurrentCell = dgvSyndStudents(1, n)
                Else
                    dgvSyndStudents.CurrentCell = dgvSyndStudents(1, dgvSyndStudents.Rows.Count - 1)
                End If

                ' Collects the rows to hide. For each row with a long AM, it takes every row whose
                ' AM, read as a number, equals the last AM_Length characters of that long AM.
                ' Those are the ordinary rows of the same student, so the special-class copy is
                ' what stays visible.
                Dim tmp() As DataGridViewRow
                tmp = Nothing
                For Each rw As DataGridViewRow In dgvSyndStudents.Rows
                    If rw.Cells("AM").Value.ToString.Length > AM_Length Then
                        For Each rw1 As DataGridViewRow In dgvSyndStudents.Rows
                            If Int(Strings.Right(rw.Cells("AM").Value.ToString, AM_Length)) = Int(rw1.Cells("AM").Value.ToString) Then
                                If IsNothing(tmp) Then
                                    ReDim Preserve tmp(0)
                                Else
                                    ReDim Preserve tmp(tmp.Length)
                                End If
                                tmp(tmp.Length - 1) = rw1
                            End If
                        Next
                    End If
                Next

                ' Rows are removed only after the scan, since removing them inside the For Each
                ' over Rows would change the collection being enumerated.
                If Not IsNothing(tmp) Then
                    For Each r In tmp
                        dgvSyndStudents.Rows.Remove(r)
                    Next
                End If

                ' The count shown is taken after the matching ordinary rows were removed.
                lbldgvSyndStudentsCount.Text = dgvSyndStudents.Rows.Count
            Else
                dgvSyndStudents.DataSource = Nothing
                lbldgvSyndStudentsCount.Text = 0
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills dgvTmSynd with either the regular classes (rbTmhma) or every distinct non-blank
    ''' choice. The column is named Τμήμα in the first case and Συνδιδασκαλία in the second, which
    ''' is why readers of this grid try one name and fall back to the other.
    ''' </summary>
    Private Sub LoadTmSynd()
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String
        If rbTmhma.Checked Then
            sSql = "SELECT DISTINCT Class AS Τμήμα FROM Students WHERE Class<>'' AND LEN(AM)<=" & AM_Length & ""
        Else
            sSql = "SELECT DISTINCT Choice AS Συνδιδασκαλία FROM StudentChoices WHERE Choice<>'' ORDER BY Choice"
        End If

        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)

        If dt.Rows.Count > 0 Then
            dgvTmSynd.DataSource = dt
            dgvTmSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            For Each col As DataGridViewColumn In dgvTmSynd.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Else
            dgvTmSynd.DataSource = Nothing
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills dgvStudents with candidates for the group selected in dgvSynd: students whose choice
    ''' or Class equals the item selected in dgvTmSynd, minus those already counted in the group.
    ''' Each candidate is then checked with StudentCanChange and painted red when joining would
    ''' overlap their timetable.
    ''' </summary>
    Private Sub LoadMathitesTmSynd()
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvTmSynd.CurrentRow) Then
            If Not IsNothing(dgvSynd.CurrentRow) Then
                Dim n As Integer = 0
                If Not IsNothing(dgvStudents.CurrentRow) Then
                    n = dgvStudents.CurrentRow.Index
                End If
                Dim sTmSynd As String
                ' Reading the Τμήμα cell throws when the grid was loaded with the Συνδιδασκαλία
                ' column, and the Catch reads that column instead.
                Try
                    sTmSynd = dgvTmSynd.CurrentRow.Cells("Τμήμα").Value
                Catch ex As Exception
                    sTmSynd = dgvTmSynd.CurrentRow.Cells("Συνδιδασκαλία").Value
                End Try
                Dim sSql As String
                ' The NOT IN subquery repeats the membership rules of LoadMathitesSyndidaskalias
                ' for choices only: students who chose the group with no pending removal, plus
                ' students with a pending addition. Students in the group only through their Class
                ' are not part of that subquery.
                sSql = "SELECT DISTINCT(Students.StudentID), AM AS AM, LastName AS Επίθετο, FirstName AS Όνομα, Class AS Τμήμα FROM Students LEFT JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE (StudentChoices.Choice='" & SqlText(sTmSynd) & "' OR Students.Class='" & SqlText(sTmSynd) & "')" &
            " AND Students.StudentID NOT IN (SELECT Students.StudentID FROM Students LEFT JOIN StudentChoices ON Students.StudentID=StudentChoices.StudentID WHERE StudentChoices.Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "'" &
            " AND Students.StudentID NOT IN " &
                "(SELECT [tblAddStudentsToSynd].StudentID FROM [tblAddStudentsToSynd] WHERE  Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=0)" &
                " UNION SELECT Students.StudentID FROM Students JOIN tblAddStudentsToSynd ON Students.StudentID=tblAddStudentsToSynd.StudentID " &
                "WHERE tblAddStudentsToSynd.Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd = 1" &
                ") ORDER BY LastName, FirstName"

                Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)

                If dt.Rows.Count > 0 Then
                    dgvStudents.DataSource = dt
                    dgvStudents.Columns("StudentID").Visible = False

                    dgvStudents.Columns("AM").Width = 50
                    dgvStudents.Columns("Επίθετο").Width = 120
                    dgvStudents.Columns("Όνομα").Width = 120
                    dgvStudents.Columns("Τμήμα").Width = 40

                    ' Chng is passed ByRef and overwritten by each StudentCanChange call.
                    ' StudentChange gathers clash text across all rows, but this method does not
                    ' display it.
                    Dim Chng As Boolean = False
                    Dim StudentChange As String = ""

                    For i As Integer = 0 To dgvStudents.RowCount - 1
                        dgvStudents.CurrentCell = dgvStudents(1, i)
                        StudentCanChange(Chng, StudentChange)
                        If Not Chng Then
                            For Each cell As DataGridViewCell In dgvStudents.CurrentRow.Cells
                                cell.Style.BackColor = Color.Red
                            Next
                        End If

                    Next

                    dgvStudents.CurrentCell = dgvStudents(1, 0)
                    If dgvStudents.Rows.Count > n Then
                        dgvStudents.CurrentCell = dgvStudents(1, n)
                    Else
                        dgvStudents.CurrentCell = dgvStudents(1, dgvStudents.Rows.Count - 1)
                    End If

                    lbldgvStudentsCount.Text = dgvStudents.Rows.Count
                Else
                    dgvStudents.DataSource = Nothing
                    lbldgvStudentsCount.Text = 0
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Decides whether the student current in dgvStudents can join the group current in dgvSynd
    ''' without a timetable overlap. Both current rows must exist, since their cells are read
    ''' directly. On a clash CanChange is set False and up to six lines are appended to msg, which
    ''' is passed ByRef, so callers start it empty.
    ''' </summary>
    Private Sub StudentCanChange(ByRef CanChange As Boolean, ByRef msg As String)
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String
        sSql =
            "SELECT TimeTable.Day, TimeTable.Period FROM TimeTable JOIN " &
            "(SELECT Day, Period FROM TimeTable WHERE TmSynd='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "') AS B " &
            "ON TimeTable.Day=B.Day AND TimeTable.Period=b.Period WHERE TmSynd IN (SELECT DISTINCT(Choice) AS TmSynd " &
            "FROM StudentChoices WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " UNION SELECT DISTINCT(Class) " &
            "AS TmSynd FROM Students WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & ") "
        sSql = "SELECT TimeTable.Day, TimeTable.Period FROM TimeTable JOIN " &
            "(SELECT Day, Period FROM TimeTable WHERE TmSynd='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "') AS B " &
            "ON TimeTable.Day=B.Day AND TimeTable.Period=b.Period WHERE TmSynd IN (SELECT DISTINCT(Choice) AS TmSynd " &
            "FROM StudentChoices WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND Choice NOT IN (SELECT DISTINCT(Choice) AS TmSynd" &
            " FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND AddSynd=0 AND stCode=0) UNION SELECT DISTINCT(Choice) AS TmSynd FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND AddSynd=1  AND stCode=0 UNION SELECT DISTINCT(Class) " &
            "AS TmSynd FROM Students WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & ") "
        ' B holds the Day and Period slots used by the selected group. The join keeps TimeTable
        ' entries in those slots whose TmSynd is one of the student's groups. These are stored
        ' choices without a pending ordinary removal, choices with a pending ordinary addition
        ' (stCode=0), and the student's own Class. Any row means the student is already busy in a
        ' slot the group uses.
        sSql = "SELECT DISTINCT TimeTable.Day, TimeTable.Period, TimeTable.TmSynd FROM TimeTable JOIN " &
            "(SELECT Day, Period, TmSynd FROM TimeTable WHERE TmSynd='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "') AS B " &
            "ON TimeTable.Day=B.Day AND TimeTable.Period=b.Period WHERE TimeTable.TmSynd IN (SELECT DISTINCT(Choice) AS TmSynd " &
            "FROM StudentChoices WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND Choice NOT IN (SELECT DISTINCT(Choice) AS TmSynd" &
            " FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND AddSynd=0 AND stCode=0) UNION SELECT DISTINCT(Choice) AS TmSynd FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & " AND AddSynd=1  AND stCode=0 UNION SELECT DISTINCT(Class) " &
            "AS TmSynd FROM Students WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value & ") "

        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count > 0 Then
            CanChange = False
            ' Math.Min caps the last index at 5, so at most six rows (indices 0 to 5) are listed.
            ' With three clashes, indices 0 to 2 are used.
            For i As Integer = 0 To Math.Min(dt.Rows.Count - 1, 5)
                msg = msg & dt.Rows(i)("Day") & " " & dt.Rows(i)("Period") & " " & dt.Rows(i)("TmSynd") & vbCrLf
            Next
        Else
            CanChange = True
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Changing the group refreshes both member lists. The first call uses the default ChangeRb, so
    ''' the radio buttons follow the new group's contents.
    ''' </summary>
    Private Sub DgvSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSynd.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvSynd.CurrentRow) Then
            lblSelecteddgvSynd.Text = dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value
        End If
        LoadMathitesSyndidaskalias()
        LoadMathitesTmSynd()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same fallback as in LoadMathitesTmSynd, because the column name depends on which radio
    ''' button filled dgvTmSynd.
    ''' </summary>
    Private Sub DgvTmSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvTmSynd.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(dgvTmSynd.CurrentRow) Then
            Try
                lblSelecteddgvTmSynd.Text = dgvTmSynd.CurrentRow.Cells("Τμήμα").Value
            Catch ex As Exception
                lblSelecteddgvTmSynd.Text = dgvTmSynd.CurrentRow.Cells("Συνδιδασκαλία").Value
            End Try
        End If
        LoadMathitesTmSynd()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, and CheckedChanged also fires for the one being
    ''' cleared. The Checked test makes the list reload only once per switch.
    ''' </summary>
    Private Sub Rb_CheckedChanged(sender As Object, e As EventArgs) Handles rbTmhma.CheckedChanged, rbSyndidaskalia.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        If sender.Checked = True Then
            LoadTmSynd()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Queues the student current in dgvStudents for the group current in dgvSynd. With
    ''' rbSpecialClasses checked, the combo's key becomes stCode and the clash check is skipped.
    ''' Otherwise stCode is 0, and a clash shows the overlapping slots and leaves without writing
    ''' anything.
    ''' </summary>
    Private Sub AddStudentToSynd()
        If IsNothing(dgvStudents.CurrentRow) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim AddSynd As Integer = 0
        If rbSpecialClasses.Checked Then
            AddSynd = cbSpecialClasses.SelectedValue
        End If

        If AddSynd = 0 Then
            Dim Chng As Boolean = False
            Dim StudentChange As String = ""
            StudentCanChange(Chng, StudentChange)
            If Not Chng Then
                MsgBox("Ο Μαθητής/τρια δεν μπορεί να συμπεριληφθεί στη συγκεκριμένη συνδιδασκαλία γιατί θα δημιουργήσει σύγκρουση στο πρόγραμμα του/της" & vbCrLf &
                       StudentChange, vbCritical, "Σύγκρουση στο Πρόγραμμα")
                ' Leaving here keeps the wait cursor set; the calling click handler restores the
                ' default cursor.
                Exit Sub
            End If
        End If

        Dim sSql As String
        ' Any pending removal for the same student and group is deleted first, so a removal
        ' followed by an addition cancels out instead of leaving both rows.
        sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value &
            " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=0"
        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)

        If dt.Rows.Count > 0 Then
            For Each Dr As DataRow In dt.Rows
                sSql = "DELETE FROM tblAddStudentsToSynd WHERE AddStudentsToSyndID=" & Dr("AddStudentsToSyndID")
                RunSqlAccessR(sSql, -10, 0)
            Next
        End If

        sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & dgvStudents.CurrentRow.Cells("StudentID").Value &
            " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=1"
        dt = RunSqlAccessR(sSql, -10, 0)
        ' An addition is inserted only when none exists, so repeating the action adds no
        ' duplicate. The grids are reloaded only after an insert, with ChangeRb False so the
        ' special-class selection survives.
        If dt.Rows.Count = 0 Then
            sSql = "INSERT INTO tblAddStudentsToSynd (StudentID, Choice, AddSynd, stCode) VALUES (" & dgvStudents.CurrentRow.Cells("StudentID").Value & ", '" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "', " & 1 & ", " & AddSynd & ");"
            RunSqlAccessR(sSql, -10, 0)

            LoadMathitesSyndidaskalias(False)
            LoadMathitesTmSynd()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Queues a removal for the student current in dgvSyndStudents using only that StudentID and no
    ''' stCode column. Pending additions for the pair are deleted, and an AddSynd=0 row is inserted
    ''' if none exists.
    ''' </summary>
    Private Sub RemoveStudentsFromSynd_old()
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String
        sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & dgvSyndStudents.CurrentRow.Cells("StudentID").Value &
            " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=1"
        Dim dt As DataTable = RunSqlAccessR(sSql, -10, 0)

        If dt.Rows.Count > 0 Then
            For Each Dr As DataRow In dt.Rows
                sSql = "DELETE FROM tblAddStudentsToSynd WHERE AddStudentsToSyndID=" & Dr("AddStudentsToSyndID")
                RunSqlAccessR(sSql, -10, 0)
            Next
        End If

        sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & dgvSyndStudents.CurrentRow.Cells("StudentID").Value &
            " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=0"
        dt = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count = 0 Then
            sSql = "INSERT INTO tblAddStudentsToSynd (StudentID, Choice, AddSynd) VALUES (" & dgvSyndStudents.CurrentRow.Cells("StudentID").Value & ", '" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "', " & 0 & ");"
            RunSqlAccessR(sSql, -10, 0)

            LoadMathitesSyndidaskalias()
            LoadMathitesTmSynd()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Queues removal of the student current in dgvSyndStudents from the selected group. Pending
    ''' additions for the pair are deleted and a removal row is written once. For a special-class
    ''' copy, both the copy and the student it came from get the removal, tagged with the copy's
    ''' stCode.
    ''' </summary>
    Private Sub RemoveStudentsFromSynd()
        If IsNothing(dgvSyndStudents.CurrentRow) Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        Dim sSql As String
        Dim dt As DataTable

        Dim StudentIDs(0) As Integer
        Dim stCode As Integer = 0
        StudentIDs(0) = dgvSyndStudents.CurrentRow.Cells("StudentID").Value


        ' A long AM marks a copy: its first character is the stCode and its last AM_Length
        ' characters are the original student's AM. Example with AM_Length 4: AM 210037 gives
        ' stCode 2 and looks up AM 0037.
        If dgvSyndStudents.CurrentRow.Cells("AM").Value.ToString.Length > AM_Length Then
            stCode = Strings.Left(dgvSyndStudents.CurrentRow.Cells("AM").Value, 1)
            ReDim Preserve StudentIDs(1)
            Dim AM As String = Strings.Right(dgvSyndStudents.CurrentRow.Cells("AM").Value, AM_Length)
            sSql = "SELECT * FROM Students WHERE AM ='" & SqlText(AM) & "'"
            dt = RunSqlAccessR(sSql, -10, 0)
            ' Rows(0) requires a Students row whose AM equals that exact string.
            StudentIDs(1) = dt.Rows(0)("StudentID")
        End If


        For Each Stid As Integer In StudentIDs

            sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & Stid &
                " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=1"
            dt = RunSqlAccessR(sSql, -10, 0)

            If dt.Rows.Count > 0 Then
                For Each Dr As DataRow In dt.Rows
                    sSql = "DELETE FROM tblAddStudentsToSynd WHERE AddStudentsToSyndID=" & Dr("AddStudentsToSyndID")
                    RunSqlAccessR(sSql, -10, 0)
                Next
            End If

            sSql = "SELECT AddStudentsToSyndID FROM tblAddStudentsToSynd WHERE StudentID=" & Stid &
                " AND Choice='" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "' AND AddSynd=0"
            dt = RunSqlAccessR(sSql, -10, 0)
            If dt.Rows.Count = 0 Then
                sSql = "INSERT INTO tblAddStudentsToSynd (StudentID, Choice, AddSynd, stCode) VALUES (" & Stid & ", '" & SqlText(dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value) & "', " & 0 & ", " & stCode & ");"
                RunSqlAccessR(sSql, -10, 0)

                ' StudentIDs was filled before the loop, so reloading the grids here does not
                ' change which students are processed. ChangeRb is False, so the radio buttons
                ' stay as they are.
                LoadMathitesSyndidaskalias(False)
                LoadMathitesTmSynd()
            End If

        Next


        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Handles both the button and a double-click on any dgvStudents cell, so both gestures queue
    ''' the same addition.
    ''' </summary>
    Private Sub CmdAdd1_Click(sender As Object, e As EventArgs) Handles cmdAdd1.Click, dgvStudents.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        AddStudentToSynd()
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Handles both the button and a double-click on any dgvSyndStudents cell, so both gestures
    ''' queue the same removal.
    ''' </summary>
    Private Sub CmdRemove1_Click(sender As Object, e As EventArgs) Handles cmdRemove1.Click, dgvSyndStudents.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        RemoveStudentsFromSynd()
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' After confirmation, deletes every pending change for all groups. StudentChoices and Students
    ''' are not touched, so changes already saved remain.
    ''' </summary>
    Private Sub CmdClearAll_Click(sender As Object, e As EventArgs) Handles cmdClearAll.Click
        Dim r As DialogResult
        r = MsgBox("Διαγράφοντας όλες τις αλλαγές εννοείται ότι:" & vbCrLf &
                   "   -Οι αποθηκευμένες αλλαγές δεν διαγράφονται." & vbCrLf &
                   "   -Αν φορτώσετε ξανά τους μαθητές από το Excel αρχείο, θα ισχύουν οι συνδιδασκαλίες που είναι ορισμένες στο Excel αρχείο." & vbCrLf &
                   "Θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή Αλλαγών")
        If r = MsgBoxResult.No Then
            r = MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση Διαγραφής")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String
        sSql = "DELETE FROM tblAddStudentsToSynd"
        RunSqlAccessR(sSql, -10, 0)
        ' DBCC CHECKIDENT is SQL Server syntax. RESEED 0 resets the identity counter of the now
        ' empty table, so new AddStudentsToSyndID values count up again from 0.
        sSql = "DBCC CHECKIDENT(tblAddStudentsToSynd, RESEED, 0);"
        RunSqlAccessR(sSql, -10, 0)

        LoadMathitesSyndidaskalias()
        LoadMathitesTmSynd()


        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds every clash-free candidate. AddStudentToSynd reloads dgvStudents after each insert, so
    ''' the row at index i changes under the loop and some candidates are passed over. The outer
    ''' While therefore repeats full passes until a pass adds nobody.
    ''' </summary>
    Private Sub CmdAddAll_Click(sender As Object, e As EventArgs) Handles cmdAddAll.Click

        Me.Cursor = Cursors.WaitCursor
        Dim Chng As Boolean = False


        While Chng = False

            ' Chng starts each pass True and is cleared by any addition, so the loop ends after
            ' the first pass with no additions.
            Chng = True

            ' Rows are read by index, as Windows' row enumerator reads them; Mono's refuses to go
            ' on once the grid is reloaded.
            Dim i As Integer = 0
            While i < dgvStudents.Rows.Count
                Dim r As DataGridViewRow = dgvStudents.Rows(i)
                dgvStudents.CurrentCell = r.Cells(1)
                Dim Ch As Boolean = False
                Dim StCh As String = ""
                ' The clash check is made here even when rbSpecialClasses is checked, so only
                ' clash-free candidates are added in either mode.
                StudentCanChange(Ch, StCh)
                If Ch Then
                    AddStudentToSynd()
                    Chng = False
                End If
                i += 1
            End While

        End While

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Always removes row 0 and rereads RowCount, because each removal reloads the grid. A student
    ''' with a removal row no longer matches the membership query, so the grid empties and the loop
    ''' ends.
    ''' </summary>
    Private Sub CmdRemoveAll_Click(sender As Object, e As EventArgs) Handles cmdRemoveAll.Click
        Me.Cursor = Cursors.WaitCursor

        While dgvSyndStudents.RowCount > 0
            dgvSyndStudents.CurrentCell = dgvSyndStudents(1, 0)
            RemoveStudentsFromSynd()
        End While

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' After confirmation, writes the pending changes and reloads both member lists, keeping the
    ''' radio buttons. ShowErrors then runs before the success message, but it only reports and does
    ''' not undo the save.
    ''' </summary>
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim r As DialogResult
        r = MsgBox("Οταν αποθηκεύσετε τις αλλαγές δεν μπορείτε να τις διαγράψετε με το κουμπί 'Διαγραφή Όλων των Αλλαγών." & vbCrLf &
                   "Σίγουρα θέλετε να συνεχίσετε με την αποθήκευση;.", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Αποθήκευση")
        If r = MsgBoxResult.No Then
            r = MsgBox("Η αποθήκευση ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση Αποθήκευσης")
            Exit Sub
        End If
        CommitChangesInSynds()

        LoadMathitesSyndidaskalias(False)
        LoadMathitesTmSynd()

        ShowErrors()

        MsgBox("Οι αλλαγές στις συνδιδασκαλίες των μαθητών αποθηκεύτηκαν με επιτυχία", MsgBoxStyle.Information, "Επιτυχία Αποθήκευσης")

    End Sub

    ''' <summary>
    ''' Refreshes the two error grids first. It then counts, for each student, the TimeTable rows of
    ''' their choices and Class, and reports those below MustHaveHours in a message box. Returns
    ''' True when anyone was reported, which rbSpecialClasses_CheckedChanged uses to add a warning.
    ''' </summary>
    Private Function ShowErrors() As Boolean
        LoadStudentsWithErrors()

        Dim sSql As String
        Dim dt As DataTable
        ' The required count is 35 plus one per ';'-separated entry of Settings.days8. Example:
        ' 'a;b;c' splits into 3 entries, giving 38, and a trailing ';' adds an empty entry that
        ' also counts. A null or empty days8 leaves 35. Rows(0) requires Settings to hold a row.
        Dim MustHaveHours As Integer = 35
        sSql = "SELECT days8 FROM Settings"

        dt = RunSqlAccessR(sSql, -10, 0)
        If Not IsDBNull(dt.Rows(0).Item("days8")) Then

            If dt.Rows(0).Item("days8") <> "" Then
                Dim days8Entries() As String
                days8Entries = Split(dt.Rows(0).Item("days8"), ";")
                MustHaveHours += days8Entries.Count
            End If
        End If

        ' The inner join counts only TimeTable rows matching one of the student's groups, so a
        ' student with no match at all gets no count row and is not reported. Copies (AM longer
        ' than AM_Length) and rows whose AM equals AM_Kanenas add no Class group, though their
        ' choices still count.
        sSql = "SELECT StudentID FROM (
SELECT  StudentID, COUNT(*) AS cnt
  FROM [TimeTable] 
  Join
  (SELECT [StudentID]
      ,[Choice] AS TmSynd
  FROM [StudentChoices]
  UNION
  SELECT [StudentID]
      ,[Class] AS TmSynd
  FROM [Students]
  WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ") A ON A.TmSynd= [TimeTable].TmSynd 
  
  GROUP BY StudentID) B
  WHERE B.cnt<" & MustHaveHours & ""

        dt = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count > 0 Then
            Dim msg As String
            msg = "Υπάρχουν " & dt.Rows.Count & " μαθητές που δεν έχουν συμπληρωμένο το πρόγραμμα τους. Παρακαλώ διορθώστε."
            msg = msg & vbCrLf

            If dt.Rows.Count > 10 Then
                msg = msg & "Οι πρώτοι 10 εμφανίζονται παρακάτω."
                msg = msg & vbCrLf
            End If

            Dim sSql1 As String
            ' The ID query is embedded as a subquery, so names are read in one round trip and
            ' sorted by Class and name.
            sSql1 = "SELECT [AM]
      ,[LastName]
      ,[FirstName]
   
      ,[Class]

  FROM [Students]
  WHERE StudentID IN (" & sSql & ")
  ORDER BY Class, LastName, FirstName"
            Dim dt1 As DataTable = RunSqlAccessR(sSql1, -10, 0)
            ' i starts at 1 and is incremented after each line, so the loop stops after the tenth
            ' student. This matches the note added above when there are more than ten.
            Dim i As Integer = 1

            For Each dr As DataRow In dt1.Rows
                msg += "    " & dr("Class") & " " & dr("AM") & " " & dr("LastName") & " " & dr("FirstName")
                msg = msg & vbCrLf
                i += 1
                If i > 10 Then Exit For
            Next

            MessageBox.Show(msg, "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fills dgvLessHours with the same under-count query as ShowErrors. Fills dgvMoreHours with a
    ''' row per student and Day/Period where more than one of their groups has a TimeTable entry.
    ''' The aliases ΑΜ, Μέρα and Περίοδος are the names the selection handlers read back, so they
    ''' must stay identical.
    ''' </summary>
    Private Sub LoadStudentsWithErrors()
        Dim sSql As String
        Dim dt As DataTable
        Dim MustHaveHours As Integer = 35
        sSql = "SELECT days8 FROM Settings"

        dt = RunSqlAccessR(sSql, -10, 0)
        If Not IsDBNull(dt.Rows(0).Item("days8")) Then

            If dt.Rows(0).Item("days8") <> "" Then
                Dim days8Entries() As String
                days8Entries = Split(dt.Rows(0).Item("days8"), ";")
                MustHaveHours += days8Entries.Count
            End If
        End If

        sSql = "SELECT AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα FROM Students WHERE StudentID IN (
SELECT StudentID FROM (
SELECT  StudentID, COUNT(*) AS cnt
  FROM [TimeTable] 
  Join
  (SELECT [StudentID]
      ,[Choice] AS TmSynd
  FROM [StudentChoices]
  UNION
  SELECT [StudentID]
      ,[Class] AS TmSynd
  FROM [Students]
   WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & ") A ON A.TmSynd= [TimeTable].TmSynd 
  
  GROUP BY StudentID) B
  WHERE B.cnt<" & MustHaveHours & "
  ) ORDER BY Class, LastName, FirstName"

        dt = RunSqlAccessR(sSql, -10, 0)
        dgvLessHours.DataSource = dt

        ' Grouping by StudentID, Day and Period and keeping cnt > 1 finds double bookings. A
        ' student who clashes in two slots appears twice.
        sSql = "SELECT AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Day AS Μέρα, Period AS Περίοδος FROM (
SELECT  StudentID, Day, Period, Count(*) AS cnt FROM [TimeTable] 
Join (
SELECT [StudentID],[Choice] AS TmSynd FROM [StudentChoices]
  UNION
SELECT [StudentID],[Class] AS TmSynd FROM [Students] WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & "
) A ON A.TmSynd= [TimeTable].TmSynd 
  
Group By StudentID, Day, Period) B
JOIN Students ON B.StudentID=Students.StudentID
  WHERE cnt>1 ORDER BY Class, LastName, FirstName"

        dt = RunSqlAccessR(sSql, -10, 0)
        dgvMoreHours.DataSource = dt

    End Sub

    ''' <summary>
    ''' Tidies data after a commit in three steps. It deletes, for every student, any choice equal
    ''' to the Class of a copy student. It deletes choices whose StudentID is missing from Students.
    ''' It deletes copies whose last AM_Length characters match no existing AM.
    ''' </summary>
    Private Sub CorrectErrors()
        Dim sSql As String

        sSql = "DELETE FROM StudentChoices WHERE Choice IN (SELECT Class FROM Students WHERE LEN(AM)>" & AM_Length & ")"
        Dim dt As DataTable
        dt = RunSqlAccessR(sSql, -10, 0)

        sSql = "DELETE FROM StudentChoices WHERE StudentID NOT IN (SELECT StudentID FROM Students)"
        dt = RunSqlAccessR(sSql, -10, 0)

        sSql = "DELETE FROM Students WHERE LEN(AM)>" & AM_Length & " AND RIGHT(AM," & AM_Length & ") NOT IN(SELECT AM FROM Students WHERE  AM IN (SELECT RIGHT(AM," & AM_Length & ") FROM Students WHERE LEN(AM)>" & AM_Length & "))"
        dt = RunSqlAccessR(sSql, -10, 0)

    End Sub


    ''' <summary>
    ''' Applies tblAddStudentsToSynd to the stored data. Ordinary rows (stCode 0) change
    ''' StudentChoices: removals delete the choice, and additions insert it when missing. Special
    ''' rows are handled once per key of ReasonToBeInOtherClass and change Students instead.
    ''' Removals delete the row placed in the group, and additions create a copy student in that
    ''' Class. The pending rows themselves are not deleted here.
    ''' </summary>
    Sub CommitChangesInSynds()
        Me.Cursor = Cursors.WaitCursor
        ' Orphans are purged first so nothing below writes a StudentID missing from Students.
        DeleteStudentsNotIntblStudents()
        Dim sSql As String
        Dim dt As DataTable

        '<Hope this piece of code will never be used!>

        sSql = "SELECT AddStudentsToSyndID, StudentID, Choice, AddSynd FROM tblAddStudentsToSynd WHERE AddSynd=0 AND stCode=0"
        dt = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                sSql = "DELETE FROM StudentChoices WHERE StudentID=" & dr("StudentID") & " AND Choice= '" & SqlText(dr("Choice")) & "';"
                RunSqlAccessR(sSql, -10, 0)
            Next
        End If

        '</Hope this piece of code will never be used!>

        sSql = "SELECT AddStudentsToSyndID, StudentID, Choice, AddSynd FROM tblAddStudentsToSynd WHERE AddSynd=1 AND stCode=0"
        dt = RunSqlAccessR(sSql, -10, 0)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                sSql = "SELECT StudentChoiceID, StudentID, Choice FROM StudentChoices WHERE StudentID=" & dr("StudentID") & " And Choice='" & SqlText(dr("Choice")) & "'"
                Dim dt1 As DataTable = RunSqlAccessR(sSql, -10, 0)
                If dt1.Rows.Count = 0 Then
                    sSql = "INSERT INTO StudentChoices (StudentID, Choice) VALUES (" & dr("StudentID") & ", '" & SqlText(dr("Choice")) & "');"
                    RunSqlAccessR(sSql, -10, 0)
                End If
            Next
        End If

        For Each item In ReasonToBeInOtherClass
            Dim stCode As Integer = item.key

            sSql = "SELECT AddStudentsToSyndID, StudentID, Choice, AddSynd FROM tblAddStudentsToSynd WHERE AddSynd=0 AND stCode=" & stCode
            dt = RunSqlAccessR(sSql, -10, 0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' Deletes the Students row with this StudentID whose Class equals the group.
                    ' For a copy this is the copy itself, and a row whose Class differs is left
                    ' alone.
                    sSql = "DELETE FROM Students WHERE StudentID=" & dr("StudentID") & " AND Class= '" & SqlText(dr("Choice")) & "';"
                    RunSqlAccessR(sSql, -10, 0)
                Next
            End If

            ' Pending special additions are skipped when that StudentID already has a Class equal
            ' to the Choice, which is the case for a copy already placed in the group.
            sSql = "SELECT AddStudentsToSyndID, StudentID, Choice, AddSynd FROM tblAddStudentsToSynd WHERE AddSynd=1 AND stCode=" & stCode & " AND StudentID NOT IN (SELECT tblAddStudentsToSynd.StudentID FROM tblAddStudentsToSynd JOIN Students ON Students.StudentID=tblAddStudentsToSynd.StudentID AND [Students].Class=tblAddStudentsToSynd.Choice WHERE AddSynd=1 AND stCode=" & stCode & ")"
            dt = RunSqlAccessR(sSql, -10, 0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows

                    ' Looks for an existing copy of this student in the group. That means a
                    ' Students row with a different AM, whose last AM_Length characters equal this
                    ' student's AM and whose Class is the Choice. A new copy is made only when
                    ' none is found.
                    sSql = "SELECT StudentID FROM (SELECT * FROM Students WHERE AM NOT IN (SELECT AM FROM Students WHERE StudentID=" & dr("StudentID") & ") AND Right(AM," & AM_Length & ") IN (SELECT AM FROM Students WHERE StudentID=" & dr("StudentID") & ") ) A WHERE Class='" & SqlText(dr("Choice")) & "'"
                    Dim dt1 As DataTable = RunSqlAccessR(sSql, -10, 0)

                    If dt1.Rows.Count = 0 Then
                        sSql = "SELECT * FROM Students WHERE StudentID = " & dr("StudentID")
                        Dim dt2 As DataTable = RunSqlAccessR(sSql, -10, 0)
                        If dt2.Rows.Count > 0 Then
                            Dim AM As String = dt2.Rows(0)("AM")
                            ' The AM is left-padded with zeros to AM_Length, so the copy's last
                            ' AM_Length characters reproduce it. Example with AM_Length 4: 37
                            ' becomes 0037.
                            While AM.Length < AM_Length
                                AM = 0 & AM
                            End While
                            Dim AMs As String = ""
                            Dim ii As Integer = 0
                            ' The copy's AM is stCode, then a counter, then the padded AM, and the
                            ' counter rises until the AM is unused. Example: stCode 2 with 0037
                            ' tries 200037, then 210037. The loop ends with AMs holding the free
                            ' value that was last tested.
                            Do
                                AMs = stCode & CStr(ii) & AM
                                sSql = "SELECT StudentID FROM Students WHERE AM='" & SqlText(AMs) & "'"
                                ii += 1
                            Loop Until CType(RunSqlAccessR(sSql, -10, 0), DataTable).Rows.Count = 0
                            ' The copy takes the original row's names and Guardian, with the group
                            ' as its Class. It gets its own StudentID, so later queries reach it
                            ' through Class rather than StudentChoices.
                            sSql = "INSERT INTO Students (AM, LastName, FirstName, Guardian, Class) VALUES ('" & SqlText(AMs) & "', '" & SqlText(dt2.Rows(0)("LastName")) & "', '" & SqlText(dt2.Rows(0)("FirstName")) & "', '" & SqlText(dt2.Rows(0)("Guardian")) & "', '" & SqlText(dr("Choice")) & "');"
                            RunSqlAccessR(sSql, -10, 0)
                        End If
                    End If

                Next
            End If

        Next
        ' CorrectErrors runs last so it sees the copies created above.
        CorrectErrors()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs CopyTableStudentChoices_ and CopyTableStudents_ on every close, whether or not Save was
    ''' used.
    ''' </summary>
    Private Sub FrmEditStudentsSynd_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        CopyTableStudentChoices_()
        CopyTableStudents_()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every pending change for the group selected in dgvSynd, both
    ''' additions and removals of any stCode. Other groups and the stored data are kept.
    ''' </summary>
    Private Sub CmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        Dim r As DialogResult
        r = MsgBox("Σίγουρα θέλετε να προχωρήσετε με διαγραφή αλλαγών για τη συγκεκριμένη συνδιδασκαλία; Αυτό θα πρέπει να γίνει μόνο σε περίπτωση προβλήματος." & vbCrLf &
                   "Θέλετε να προχωρήσετε με τη διαγραφή;", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Διαγραφή Αλλαγών")
        If r = MsgBoxResult.No Then
            r = MsgBox("Η διαγραφή ακυρώθηκε.", MsgBoxStyle.Information, "Ακύρωση Διαγραφής")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim sSql As String

        Dim TSynd As String = dgvSynd.CurrentRow.Cells("Συνδιδασκαλία").Value

        sSql = "DELETE FROM tblAddStudentsToSynd WHERE Choice = '" & SqlText(TSynd) & "'"
        RunSqlAccessR(sSql, -10, 0)

        LoadMathitesSyndidaskalias()
        LoadMathitesTmSynd()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Removes StudentChoices rows and pending rows whose StudentID no longer exists in Students,
    ''' such as those left behind when CorrectErrors deletes copies.
    ''' </summary>
    Private Sub DeleteStudentsNotIntblStudents()
        Dim sSql As String
        sSql = "DELETE from StudentChoices where StudentID NOT in (select StudentID from Students)"
        RunSqlAccessR(sSql, -10, 0)
        sSql = "DELETE from tblAddStudentsToSynd where StudentID NOT in (select StudentID from Students)"
        RunSqlAccessR(sSql, -10, 0)
    End Sub

    ''' <summary>
    ''' The combo is enabled only while special classes are selected. On becoming checked, including
    ''' when LoadMathitesSyndidaskalias checks it, ShowErrors runs and may show its list. An advice
    ''' message follows when it reported anything.
    ''' </summary>
    Private Sub rbSpecialClasses_CheckedChanged(sender As Object, e As EventArgs) Handles rbSpecialClasses.CheckedChanged
        cbSpecialClasses.Enabled = rbSpecialClasses.Checked

        If sender.checked Then
            If ShowErrors() Then MessageBox.Show("Προτείνεται η επίλυση των προβλημάτων και μετά να προχωρήσετε στη δημιουργία των Ειδικών Τμημάτων.", "Προειδοποίηση", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' Shows the TimeTable entries behind one double booking. The student is found by the AM in the
    ''' selected row, and only entries in that Day and Period that belong to the student's choices
    ''' or regular Class are listed.
    ''' </summary>
    Private Sub dgvMoreHours_SelectionChanged(sender As Object, e As EventArgs) Handles dgvMoreHours.SelectionChanged
        If IsNothing(dgvMoreHours.CurrentRow) Then Exit Sub

        Dim sSql As String
        Dim dt As DataTable

        Dim AM As Object = dgvMoreHours.CurrentRow.Cells("ΑΜ").Value
        Dim Meres As Object = dgvMoreHours.CurrentRow.Cells("Μέρα").Value
        Dim Period As Object = dgvMoreHours.CurrentRow.Cells("Περίοδος").Value

        ' The first Students row with that AM is used. When none matches, the details grid keeps
        ' its previous contents.
        sSql = "SELECT StudentID FROM Students WHERE AM='" & SqlText(AM) & "'"
        dt = RunSqlAccessR(sSql, -10, 0)
        Dim StudentID As Integer = 0
        If dt.Rows.Count > 0 Then
            StudentID = dt.Rows(0)("StudentID")
            sSql = "SELECT [TeacherName] AS Καθηγητής, [Day] AS Μέρα, [Period] AS Περίοδος, [Subject] AS Μάθημα, [Room] AS Αίθουσα, [TmSynd] AS [Τμ/Συνδ] FROM TimeTable WHERE Day='" & SqlText(Meres) & "' AND Period='" & SqlText(Period) & "' AND TmSynd IN " &
                   "(SELECT [Choice] AS TmSynd FROM [StudentChoices] WHERE StudentID=" & StudentID &
                   vbCrLf &
                   "  UNION" &
                   vbCrLf &
                   "SELECT [Class] AS TmSynd FROM [Students] WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & " AND StudentID=" & StudentID & ")"
            dt = RunSqlAccessR(sSql, -10, 0)
            dgvMoreHours_Details.DataSource = dt
        End If

    End Sub

    ''' <summary>
    ''' Lists the slots where the selected student has nothing: each Day/Period holding some
    ''' non-blank TmSynd entry but none from the student's groups. The LEFT JOIN with IS NULL keeps
    ''' slots the student's entries do not reach, and GROUP BY merges the several entries a slot may
    ''' have.
    ''' </summary>
    Private Sub dgvLessHours_SelectionChanged(sender As Object, e As EventArgs) Handles dgvLessHours.SelectionChanged
        If IsNothing(dgvLessHours.CurrentRow) Then Exit Sub

        Dim sSql As String
        Dim dt As DataTable

        Dim AM As Object = dgvLessHours.CurrentRow.Cells("ΑΜ").Value

        sSql = "SELECT StudentID FROM Students WHERE AM='" & SqlText(AM) & "'"
        dt = RunSqlAccessR(sSql, -10, 0)
        Dim StudentID As Integer = 0
        If dt.Rows.Count > 0 Then
            StudentID = dt.Rows(0)("StudentID")
            ' The CASE gives the five named days positions 1 to 5 and any other Day value position
            ' 6, so rows follow that order and then Period.
            sSql = "SELECT [Day] AS Μέρα
      ,[Period] AS Περίοδος
  FROM [TimeTable] 
 LEFT JOIN (
SELECT [TeacherName] AS Καθηγητής, [Day] AS Μέρα, [Period] AS Περίοδος, [Subject] AS Μάθημα, [Room] AS Αίθουσα, [TmSynd] AS [Τμ/Συνδ] FROM TimeTable WHERE TmSynd IN 
(SELECT [Choice] AS TmSynd FROM [StudentChoices] WHERE StudentID=" & StudentID &
                   vbCrLf &
                   "  UNION" &
                   vbCrLf &
                   "SELECT [Class] AS TmSynd FROM [Students] WHERE AM<>" & AM_Kanenas & " AND LEN(AM)<=" & AM_Length & " AND StudentID=" & StudentID & ")) A ON TimeTable.Day=A.Μέρα AND TimeTable.Period=A.Περίοδος
WHERE TmSynd<>'' AND A.[Τμ/Συνδ] IS NULL
GROUP BY Day, Period
ORDER BY case when Day = 'Δευτέρα' then 1
              when Day = 'Τρίτη' then 2
              when Day = 'Τετάρτη' then 3
              when Day = 'Πέμπτη' then 4
			  when Day = 'Παρασκευή' then 5
              else 6
         end asc, Period"

            dt = RunSqlAccessR(sSql, -10, 0)
            dgvLessHours_Details.DataSource = dt
        End If
    End Sub

    'Prepares a value for use inside a quoted SQL text literal
    Private Function SqlText(ByVal value As Object) As String
        ' Nothing and DBNull both become an empty string, so a missing cell gives an empty literal
        ' instead of failing in CStr.
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        ' Each single quote is doubled so the text cannot end the literal early; a'b becomes a''b.
        Return CStr(value).Replace("'", "''")
    End Function
End Class
