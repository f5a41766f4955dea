''' <summary>
''' Lets the user pick students through either a list of classes or a list of choice groups, and
''' gathers the checked students into txtOffenders as one ", "-separated string. The two
''' radio-button handlers fill dgvClassesSynd from the shared TimeTable_, Students_ and
''' StudentChoices_ tables, and chkOnlyMe can narrow them to TimeTable rows whose TeacherName
''' matches. The grid's selection handler then fills chklbStudents with the students of the current
''' row. Checking a student first runs a database lookup on the student's class. Handlers are
''' detached while lists are rebound, so each user action causes a single reload.
''' </summary>
Public Class frmSelectStudent

    ''' <summary>
    ''' Value of a class or choice that the Load handler tries to find and select in the grid.
    ''' </summary>
    Private _preSelectTmSynd As String
    Private _preSelectAM As String
    Public Sub New(Optional preSelectTmSynd As String = Nothing, Optional preSelectAM As String = Nothing)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _preSelectTmSynd = preSelectTmSynd
        _preSelectAM = preSelectAM


    End Sub

    ''' <summary>
    ''' Rebuilds whichever list is active. If neither radio is checked, checking rbClasses raises
    ''' its own CheckedChanged, which does the rebuild, so the method can return at once.
    ''' </summary>
    Private Sub chkOnlyMe_CheckedChanged(sender As Object, e As EventArgs) Handles chkOnlyMe.CheckedChanged
        If Not (rbClasses.Checked Or rbSynd.Checked) Then
            rbClasses.Checked = True
            Exit Sub
        End If

        ' The radio state did not change here, so its handler is called directly to apply the new
        ' filter.
        If rbClasses.Checked Then
            rbClasses_CheckedChanged(rbClasses, Nothing)
        Else
            rbSynd_CheckedChanged(rbSynd, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Lists each distinct class that has at least one student with a StudentChoices row and that
    ''' appears as a TmSynd in TimeTable_. Because the joins are inner joins, a class with no such
    ''' student is left out.
    ''' </summary>
    Private Sub rbClasses_CheckedChanged(sender As Object, e As EventArgs) Handles rbClasses.CheckedChanged
        Cursor = Cursors.WaitCursor
        If rbClasses.Checked Then
            ' Clearing both data sources here must not trigger the student-list reload.
            RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            dgvClassesSynd.DataSource = Nothing

            chklbStudents.DataSource = Nothing
            AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            Dim aresult = From TimeTable In TimeTable_ _
                          Join Students In Students_ _
                          Join StudentChoices In StudentChoices_ _
                          On Students("StudentID") Equals StudentChoices("StudentID") _
                          On TimeTable("TmSynd") Equals Students("Class") _
                          Where (If(chkOnlyMe.Checked, TimeTable("TeacherName") = TeacherName And Students("Class").ToString.Length > 0, Students("Class").ToString.Length > 0)) _
                          Order By Students("Class") _
                          Select aClass = Students("Class") _
                          Distinct

            Dim dtToView As New DataTable
            dtToView.Columns.Add("Τμήμα", Type.GetType("System.String"))
            ' With no matching classes, the grid stays unbound after the clear above, so the
            ' student list also stays empty.
            If aresult.Count > 0 Then
                For Each s In aresult
                    Dim nRow = dtToView.NewRow()
                    nRow("Τμήμα") = s
                    dtToView.Rows.Add(nRow)
                Next

                ' Binding and ClearSelection would each raise SelectionChanged. The handler is
                ' detached, and then selecting row 0 raises it once to load that row's students.
                RemoveHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
                dgvClassesSynd.DataSource = dtToView
                dgvClassesSynd.ClearSelection()
                AddHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
                If dgvClassesSynd.Rows.Count > 0 Then dgvClassesSynd.Rows(0).Selected = True
                dgvClassesSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                dgvClassesSynd.AutoResizeColumns()
            End If
        End If
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Lists the distinct StudentChoices Choice values that also appear as a TmSynd in TimeTable_,
    ''' sorted. Unlike the class view, the grid is rebound even when the result is empty.
    ''' </summary>
    Private Sub rbSynd_CheckedChanged(sender As Object, e As EventArgs) Handles rbSynd.CheckedChanged
        Cursor = Cursors.WaitCursor
        If rbSynd.Checked Then
            RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            dgvClassesSynd.DataSource = Nothing

            chklbStudents.DataSource = Nothing
            AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
            Dim result = From StudentChoices In StudentChoices_ Join TimeTable In TimeTable_
                         On StudentChoices("Choice") Equals TimeTable("TmSynd") _
            Where (If(chkOnlyMe.Checked, TimeTable("TeacherName") = TeacherName And StudentChoices("Choice").ToString.Length > 0, StudentChoices("Choice").ToString.Length > 0))

            ' Sorting comes before Distinct and a projection to the bare Choice value, so each
            ' group appears once.
            Dim aresult = result.OrderBy(Function(p) p.StudentChoices("Choice")).[Select](Function(p) p.StudentChoices("Choice")).Distinct

            Dim dtToView As New DataTable
            dtToView.Columns.Add("Συνδιδασκαλία", Type.GetType("System.String"))

            For Each s In aresult
                Dim nRow = dtToView.NewRow()
                nRow("Συνδιδασκαλία") = s
                dtToView.Rows.Add(nRow)
            Next

            RemoveHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
            dgvClassesSynd.DataSource = dtToView
            dgvClassesSynd.ClearSelection()
            AddHandler dgvClassesSynd.SelectionChanged, AddressOf dgvClassesSynd_SelectionChanged
            If dgvClassesSynd.Rows.Count > 0 Then dgvClassesSynd.Rows(0).Selected = True
            dgvClassesSynd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            dgvClassesSynd.AutoResizeColumns()

        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads into chklbStudents every student whose Class equals the value in the current row's
    ''' first cell, or who has a Choice equal to it.
    ''' </summary>
    Private Sub dgvClassesSynd_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClassesSynd.SelectionChanged

        RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
        chklbStudents.DataSource = Nothing
        AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged

        If Not IsNothing(dgvClassesSynd.CurrentRow) Then
            ' A detached row whose Choice is "" serves as the default for the group join. Students
            ' with no choices still get a row, so they can match on their class.
            Dim nChoiceRow = StudentChoices_.NewRow()
            nChoiceRow("Choice") = ""
            ' A student with several choices yields several joined rows, and Distinct merges them.
            ' Each item has the form "AM Class LastName FirstName", and ItemCheck depends on AM
            ' coming first.
            Dim aresult = From Students In Students_ Group Join StudentChoices In StudentChoices_ _
                On Students("StudentID") Equals StudentChoices("StudentID") _
                Into Group From StudentChoices In Group.DefaultIfEmpty(nChoiceRow) _
                Where StudentChoices("Choice") = dgvClassesSynd.CurrentRow.Cells(0).Value Or Students("Class") = dgvClassesSynd.CurrentRow.Cells(0).Value _
                Order By Students("Class"), Students("LastName"), Students("FirstName") _
                Select aStudent = Students("AM") & " " & Students("Class") & " " & Students("LastName") & " " & Students("FirstName") _
                Distinct

            ' Rebinding must not run the ItemCheck database check for every item.
            RemoveHandler chklbStudents.ItemCheck, AddressOf chklbStudents_ItemCheck

            chklbStudents.DataSource = aresult.ToList
            chklbStudents.CheckOnClick = True

            AddHandler chklbStudents.ItemCheck, AddressOf chklbStudents_ItemCheck
        End If
    End Sub

    ''' <summary>
    ''' Applies _preSelectTmSynd and then calls SetSelect.
    ''' </summary>
    Private Sub frmSelectStudent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim aok = False
        Dim classRow = -1
        If Not IsNothing(_preSelectTmSynd) Then
            rbClasses.Checked = True
            rbClasses_CheckedChanged(rbClasses, Nothing)
            ' The class view is searched first, and a matching row is remembered in classRow.
            For row = 0 To dgvClassesSynd.RowCount - 1
                If dgvClassesSynd.Rows(row).Cells(0).Value = _preSelectTmSynd Then
                    dgvClassesSynd.ClearSelection()
                    dgvClassesSynd.CurrentCell = dgvClassesSynd.Rows(row).Cells(0)
                    dgvClassesSynd_SelectionChanged(dgvClassesSynd, Nothing)
                    aok = True
                    classRow = row
                    Exit For
                End If
            Next
            ' The class match is reset so that the choice view gets its own try; a match there
            ' takes priority.
            aok = False
            rbSynd.Checked = True
            rbSynd_CheckedChanged(rbClasses, Nothing)
            For row = 0 To dgvClassesSynd.RowCount - 1
                If dgvClassesSynd.Rows(row).Cells(0).Value = _preSelectTmSynd Then
                    dgvClassesSynd.ClearSelection()
                    dgvClassesSynd.CurrentCell = dgvClassesSynd.Rows(row).Cells(0)
                    dgvClassesSynd_SelectionChanged(dgvClassesSynd, Nothing)
                    aok = True
                    Exit For
                End If
            Next
            ' A value found only as a class, with no choice match, makes the form return to the
            ' class view and reselect that row.
            If Not aok AndAlso classRow >= 0 Then
                rbClasses.Checked = True
                rbClasses_CheckedChanged(rbClasses, Nothing)
                dgvClassesSynd.ClearSelection()
                dgvClassesSynd.CurrentCell = dgvClassesSynd.Rows(classRow).Cells(0)
                dgvClassesSynd_SelectionChanged(dgvClassesSynd, Nothing)
                aok = True
            End If
        End If
        ' With nothing preselected and an empty grid, the form falls back to the choice view.
        If Not aok Then
            If dgvClassesSynd.RowCount = 0 Then
                rbSynd.Checked = True
            End If
        End If

        Call SetSelect(Me)


    End Sub

    ''' <summary>
    ''' Allows a check only if the student's class has at least one tblExtraDuties row with dtType=3
    ''' and dtApproved=1. If the AM is not found in Students, the check is allowed.
    ''' </summary>
    Private Sub chklbStudents_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chklbStudents.ItemCheck

        'Καταγγελία για τους μαθητές που έχει επιλεγεί
        Dim aok = True
        ' The AM is the text before the first space of the item, matching the format built in
        ' dgvClassesSynd_SelectionChanged.
        Dim aam As String = Microsoft.VisualBasic.Left(chklbStudents.Items(e.Index), InStr(chklbStudents.Items(e.Index), " ") - 1)
        Dim xSQL As String = "SELECT Class From Students Where AM ='" & Replace(aam, "'", "''") & "'"

        Dim xTable As DataTable = RunSqlAccessR(xSQL, -10, 0)
        Dim aClass = ""
        If xTable.Rows.Count > 0 Then
            aClass = xTable.Rows(0)("Class")
            xSQL = "SELECT count(*) AS cnt From tblExtraDuties Where dtClass ='" & Replace(aClass, "'", "''") & "' AND dtType=3 AND dtApproved=1"

            xTable = RunSqlAccessR(xSQL, -10, 0)

            ' A count of zero blocks the check. The message box below names the class, and the
            ' check state is reverted.
            If xTable.Rows(0)("cnt") = 0 Then
                aok = False
            End If
        End If


        If aok Then
            ' Splitting an empty text gives {""}, so an empty list is marked by aNames(0) = "".
            Dim aNames() As String = Split(txtOffenders.Text, ", ")
            txtOffenders.Text = ""
            Dim [aS] As String = chklbStudents.Items(e.Index)
            If e.NewValue = CheckState.Checked Then
                If Not aNames.Contains([aS]) Then
                    ' On an empty list the single "" slot is reused. Otherwise the array grows by
                    ' one. For example, "A" becomes {"A", new}.
                    If aNames(0) <> "" Then
                        ReDim Preserve aNames(aNames.Length)
                    End If
                    aNames(aNames.Length - 1) = [aS]
                End If
            Else
                If aNames.Contains([aS]) Then
                    ' The new array is one slot shorter, which assumes the name appears exactly
                    ' once in the list.
                    Dim tempAry() As String
                    ReDim tempAry(aNames.Length - 2)
                    Dim i = 0
                    For Each sName In aNames
                        If [aS] <> sName Then
                            tempAry(i) = sName
                            i += 1
                        End If
                    Next
                    ReDim aNames(tempAry.Length - 1)
                    aNames = tempAry
                End If
            End If

            ' The text is rebuilt from the array and split again so that lblCount is computed from
            ' the stored text. An empty text gives a count of 0.
            txtOffenders.Text = Join(aNames, ", ")
            aNames = Split(txtOffenders.Text, ", ")
            If aNames(0) = "" Then
                lblCount.Text = 0
            Else
                lblCount.Text = aNames.Length
            End If
        Else
            MsgBox("Δεν έχει οριστεί υπεύθυνος ΒΔ για το τμήμα " & aClass & ". Η καταγγελία δεν μπορεί να συνεχίσει." & Chr(13) & Chr(10) & "Για περισσότερες πληροφορίες παρακαλώ επικοινωνήστε με το διαχειριστή του προγράμματος.", MsgBoxStyle.Critical, "Υπεύθυνος ΒΔ τμήματος")
            ' Setting NewValue back to CurrentValue cancels the user's check.
            e.NewValue = e.CurrentValue
        End If
    End Sub

    ''' <summary>
    ''' After the list is rebound for another row, this marks as checked every item already named in
    ''' txtOffenders, and it refreshes lblCount.
    ''' </summary>
    Private Sub chklbStudents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chklbStudents.SelectedIndexChanged
        If chklbStudents.SelectedIndex = -1 Then Exit Sub
        Dim aNames() As String = Split(txtOffenders.Text, ", ")

        If aNames(0) = "" Then
            lblCount.Text = 0
        Else
            lblCount.Text = aNames.Length
        End If
        For Each aName In aNames
            If chklbStudents.Items.Contains(aName) Then
                For i As Integer = 0 To chklbStudents.Items.Count - 1
                    If chklbStudents.Items.Item(i) = aName Then
                        ' SetItemCheckState still raises ItemCheck. For a name already in the
                        ' list, that handler leaves the text unchanged, but it repeats the
                        ' database lookup.
                        RemoveHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
                        chklbStudents.SetItemCheckState(i, CheckState.Checked)
                        AddHandler chklbStudents.SelectedIndexChanged, AddressOf chklbStudents_SelectedIndexChanged
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The dialog can close with an empty selection.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        txtOffenders.Text = ""
    End Sub

    ''' <summary>
    ''' txtOffenders keeps the chosen students after the form closes with OK.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Cursor = Cursors.WaitCursor
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Cursor = Cursors.Default
    End Sub
End Class
