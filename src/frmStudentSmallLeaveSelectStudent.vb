' Lets the user build a comma-separated list of students in txtOffenders. One of two radio modes
' fills dgvClassesSynd with distinct Class values or distinct Choice values from the in-memory
' Students_, StudentChoices_ and TimeTable_ tables, and chkOnlyMe can narrow these to rows whose
' TimeTable TeacherName equals TeacherName. Selecting a grid row lists the matching students in
' chklbStudents as "AM Class LastName FirstName". A student is added to the list on check only
' after a database query finds an approved type-3 row in tblExtraDuties for that student's class,
' and lblCount shows the list length. Event handlers are detached while data sources are reset, so
' rebinding does not run the selection or check logic.
Imports System.Data.DataTableExtensions

Public Class frmStudentSmallLeaveSelectStudent

    Private Sub rbClasses_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClasses.CheckedChanged
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If rbClasses.Checked = True Then
            ' Clearing both data sources with the handler detached stops the cleared list from
            ' running the re-check logic against an empty list.
            RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            dgvClassesSynd.DataSource = Nothing
            chklbStudents.DataSource = Nothing
            AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged

            Dim qStudents = From Students In Students_ Join StudentChoices In StudentChoices_ On Students.Item("StudentID") Equals StudentChoices.Item("StudentID") Select Students, StudentChoices
            ' Students only take part if they have at least one StudentChoices row, and their
            ' Class must equal a TimeTable TmSynd. Empty class names are dropped. With chkOnlyMe
            ' checked, the TimeTable row must also belong to TeacherName. The result holds each
            ' class once, sorted.
            Dim qStudentsTimeTable = From TimeTable In TimeTable_ Join sc In qStudents On TimeTable.Item("TmSynd") Equals sc.Students.Item("Class") Where CBool(If(chkOnlyMe.Checked, (TimeTable.Item("TeacherName") = TeacherName) And (sc.Students.Item("Class").ToString.Length > 0), (sc.Students.Item("Class").ToString.Length > 0))) Order By sc.Students.Item("Class") Select sc.Students.Item("Class") Distinct
            Dim dtStudents As New DataTable
            dtStudents.Columns.Add("Τμήμα", Type.GetType("System.String"))
            ' If no classes match, the grid is left unbound (it was cleared above). The
            ' co-teaching mode below binds an empty table in the same case.
            If qStudentsTimeTable.Count > 0 Then
                For Each ts In qStudentsTimeTable
                    Dim drow As DataRow = dtStudents.NewRow
                    drow.Item("Τμήμα") = ts
                    dtStudents.Rows.Add(drow)
                Next
                ' SelectionChanged is detached while binding and clearing the selection, so the
                ' student list is built only once, when row 0 is selected explicitly below.
                RemoveHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
                dgvClassesSynd.DataSource = dtStudents
                dgvClassesSynd.ClearSelection()
                AddHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
                If dgvClassesSynd.Rows.Count > 0 Then dgvClassesSynd.Rows(0).Selected = True
                dgvClassesSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgvClassesSynd.AutoResizeColumns()
            End If

        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub rbSynd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSynd.CheckedChanged
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If rbSynd.Checked = True Then
            RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            dgvClassesSynd.DataSource = Nothing
            chklbStudents.DataSource = Nothing
            AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged

            ' Same filter as the class mode, but it keys on StudentChoices Choice joined to
            ' TimeTable TmSynd, so the grid lists each non-empty Choice once.
            Dim qTimSynd = From StudentChoices In StudentChoices_ Join TimeTable In TimeTable_ On StudentChoices.Item("Choice") Equals TimeTable.Item("TmSynd") Where CBool(If(chkOnlyMe.Checked, (TimeTable.Item("TeacherName") = TeacherName) And (StudentChoices.Item("Choice").ToString.Length > 0), (StudentChoices.Item("Choice").ToString.Length > 0))) Order By StudentChoices.Item("Choice") Select StudentChoices.Item("Choice") Distinct
            Dim dtStudents As New DataTable
            dtStudents.Columns.Add("Συνδιδασκαλία", Type.GetType("System.String"))
            For Each ts In qTimSynd
                Dim drow As DataRow = dtStudents.NewRow
                drow.Item("Συνδιδασκαλία") = ts
                dtStudents.Rows.Add(drow)
            Next
            RemoveHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
            dgvClassesSynd.DataSource = dtStudents
            dgvClassesSynd.ClearSelection()
            AddHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
            If dgvClassesSynd.Rows.Count > 0 Then dgvClassesSynd.Rows(0).Selected = True
            dgvClassesSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvClassesSynd.AutoResizeColumns()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub chkOnlyMe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnlyMe.CheckedChanged
        ' If neither mode is active, checking rbClasses fires its own handler. Otherwise the
        ' active mode's handler is called directly, so its list is rebuilt under the new teacher
        ' filter.
        If rbClasses.Checked = False And rbSynd.Checked = False Then
            rbClasses.Checked = True
        ElseIf rbClasses.Checked = True Then
            rbClasses_CheckedChanged(rbClasses, Nothing)
        Else
            rbSynd_CheckedChanged(rbSynd, Nothing)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Clears only the collected text. lblCount and the checkmarks are left as they are.
        txtOffenders.Text = ""
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Setting DialogResult to OK lets a caller that used ShowDialog know it should read
        ' txtOffenders.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub dgvClassesSynd_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvClassesSynd.SelectionChanged
        RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
        chklbStudents.DataSource = Nothing
        AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged

        If IsNothing(dgvClassesSynd.CurrentRow) Then
            Exit Sub
        End If

        ' This placeholder row is never added to StudentChoices_. It stands in for students with
        ' no choice rows, so the left join still yields them with an empty Choice and they can
        ' match on Class.
        Dim drStudentChoice1 As DataRow = StudentChoices_.NewRow
        drStudentChoice1.Item("Choice") = ""
        ' A student matches if any of their choices, or their class, equals the selected cell.
        ' Distinct folds the duplicates that come from several choice rows into one line, for
        ' example one student with two choices in the selected class.
        Dim qStudents = From Students In Students_ _
                        Group Join StudentChoices In StudentChoices_ On Students.Item("StudentID") Equals StudentChoices.Item("StudentID") Into Group _
                        From StudentChoices In Group.DefaultIfEmpty(drStudentChoice1) _
                        Where StudentChoices.Item("Choice") = dgvClassesSynd.CurrentRow.Cells.Item(0).Value Or Students.Item("Class") = dgvClassesSynd.CurrentRow.Cells.Item(0).Value _
                        Order By Students.Item("Class"), Students.Item("LastName"), Students.Item("FirstName") _
                        Select Students.Item("AM") & " " & Students.Item("Class") & " " & Students.Item("LastName") & " " & Students.Item("FirstName") _
                        Distinct

        ' ItemCheck is detached during the rebind so that no database validation runs.
        ' CheckOnClick makes a single click toggle an item.
        RemoveHandler chklbStudents.ItemCheck, AddressOf chklbStudents_ItemCheck
        chklbStudents.DataSource = qStudents.ToList
        chklbStudents.CheckOnClick = True
        AddHandler chklbStudents.ItemCheck, AddressOf chklbStudents_ItemCheck
    End Sub

    Private Sub chklbStudents_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chklbStudents.ItemCheck
        'Check if student's class has aνεύθυνος τμήματος
        Dim bTmD As Boolean = True
        ' Takes the text before the first space of the selected item, which is the AM. For "1234
        ' A1 Smith John" this gives "1234".
        Dim OffenderAM As String = Strings.Left(CStr(chklbStudents.SelectedItem), InStr(CStr(chklbStudents.SelectedItem), " ") - 1)

        Dim sqlStr As String = "SELECT Class From Students Where AM ='" & Replace(OffenderAM, "'", "''") & "'"
        Dim dtStudent As DataTable = CType(RunSqlAccessR(sqlStr, -10, 0), DataTable)
        Dim StudentClass As String = ""
        ' An AM with no Students row leaves bTmD True, so the check goes ahead without the duty
        ' test.
        If dtStudent.Rows.Count > 0 Then
            StudentClass = CStr(dtStudent.Rows(0)("Class"))
            sqlStr = "SELECT count(*) AS cnt From tblExtraDuties Where dtClass ='" & Replace(StudentClass, "'", "''") & "' AND dtType=3 AND dtApproved=1"
            dtStudent = CType(RunSqlAccessR(sqlStr, -10, 0), DataTable)
            ' A zero count means the class has no approved type-3 duty row. The check is then
            ' refused below.
            If dtStudent.Rows(0).Item("cnt") = 0 Then bTmD = False
        End If


        If bTmD = True Then
            ' Split of an empty text yields {""}. That single empty slot is reused for the first
            ' entry instead of growing the array.
            Dim StudentsArray() = Split(txtOffenders.Text, ", ")
            txtOffenders.Text = ""
            Dim sItem = CStr(chklbStudents.SelectedItem)
            If e.NewValue = CheckState.Checked Then
                If Not StudentsArray.Contains(sItem) Then
                    ' For example, {"a","b"} grows to three slots and sItem goes into slot 2. For
                    ' {""}, sItem goes into slot 0.
                    If StudentsArray(0) <> "" Then ReDim Preserve StudentsArray(StudentsArray.Length)
                    StudentsArray(StudentsArray.Length - 1) = sItem
                End If
            Else
                If StudentsArray.Contains(sItem) Then
                    ' The temporary array is one slot shorter, so sItem must appear exactly once.
                    ' For example, {"a","b","c"} with "b" removed gives {"a","c"}, and a single
                    ' entry gives an empty array that Join turns into "".
                    Dim tempStudentsArray(StudentsArray.Length - 2) As String
                    Dim tempCnt As Integer = 0
                    For Each it In StudentsArray
                        If sItem <> it Then
                            tempStudentsArray(tempCnt) = it
                            tempCnt += 1
                        End If
                    Next
                    ReDim StudentsArray(tempStudentsArray.Length - 1)
                    StudentsArray = tempStudentsArray

                End If
            End If
            Me.txtOffenders.Text = Join(StudentsArray, ", ")
            ' The count is taken from the rejoined text, so an empty list reads as 0 and not 1.
            StudentsArray = Split(txtOffenders.Text, ", ")
            If StudentsArray(0) = "" Then
                lblCount.Text = CStr(0)
            Else
                lblCount.Text = CStr(StudentsArray.Length)
            End If

        Else
            MsgBox("Δεν έχει οριστεί υπεύθυνος ΒΔ για το τμήμα " & StudentClass & ". Η καταγγελία δεν μπορεί να συνεχίσει." & vbCrLf & _
                   "Για περισσότερες πληροφορίες παρακαλώ επικοινωνήστε με το διαχειριστή του προγράμματος.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Υπεύθυνος ΒΔ τμήματος")
            ' Restoring the current value undoes the user's click, so the item stays unchecked.
            e.NewValue = e.CurrentValue
        End If


    End Sub

    Private Sub chklbStudents_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklbStudents.SelectedIndexChanged
        ' This handler also fires when the data source is cleared, and then nothing is selected.
        If chklbStudents.SelectedIndex = -1 Then Exit Sub

        Dim StudentsArray() = Split(txtOffenders.Text, ", ")
        If StudentsArray(0) = "" Then
            lblCount.Text = CStr(0)
        Else
            lblCount.Text = CStr(StudentsArray.Length)
        End If

        ' Rebinding loses the checkmarks, so each entry already in txtOffenders is checked again
        ' if it appears in the current list, matched by exact string.
        For Each st In StudentsArray
            If Me.chklbStudents.Items.Contains(st) Then

                For i As Integer = 0 To chklbStudents.Items.Count - 1
                    If chklbStudents.Items(i) = st Then

                        RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
                        chklbStudents.SetItemCheckState(i, CheckState.Checked)
                        AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub frmStudentSmallLeaveSelectStudent_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If the class grid is still empty when the form loads, the form switches to the Choice
        ' mode, whose handler fills the grid.
        If dgvClassesSynd.RowCount = 0 Then
            rbSynd.Checked = True
        End If
        SetSelect(Me)
    End Sub
End Class
