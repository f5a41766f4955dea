' Handles the events of the test-declaration form, keeping the rows of dgvStudents coloured by
' their cell BackColor. A class and date are picked either from the current rows of
' dgvClassesITeach and dgvAllOrAvailableDates, or, in custom-declaration mode, from the combo
' boxes and date picker. The colour rules are: students in an activity of that class and date turn
' DarkGoldenrod; students of the class turn a colour chosen by the selected dgvStudentTests row;
' most other coloured cells turn Red. A change to the checkbox, the combo boxes or the date reruns
' the colouring routines, and a timer starts a background copy on frmMain.
Imports System.Data
Imports System.Data.OleDb
Imports Melvirel.MyModule
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region

    ''' <summary>
    ''' Repaints dgvStudents, marking in goldenrod the students listed in an activity of the chosen
    ''' class on the chosen date.
    ''' </summary>
    Private Sub dgvStudentTests_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudentTests.DataSourceChanged
        ' First pass: any cell not coloured White, DarkGoldenrod, LightGreen or Orange becomes
        ' Red. For example, a Green cell left by dgvStudentTests_SelectionChanged turns Red, while
        ' a DarkGoldenrod cell keeps its colour.
        For Each row As DataGridViewRow In dgvStudents.Rows
            For i = 0 To row.Cells.Count - 1
                If row.Cells(i).Style.BackColor <> Color.White And row.Cells(i).Style.BackColor <> Color.DarkGoldenrod And row.Cells(i).Style.BackColor <> Color.LightGreen And row.Cells(i).Style.BackColor <> Color.Orange Then
                    row.Cells(i).Style.BackColor = Color.Red
                End If
            Next
        Next

        Dim TMSDate As Date
        Dim TMSDateString As String

        Dim ClassString As String
        ' In custom mode the class and date come from the combo box and the date picker. Otherwise
        ' they come from the current rows of the two grids, so both grids need a current row. In
        ' "yyyy/MM/dd" the "/" is written as the current culture's date separator.
        If chkCustomDeclaration.Checked Then
            TMSDate = dtAllOrAvailableDatesDate.Value
            TMSDateString = TMSDate.ToString("yyyy/MM/dd")
            ClassString = cbClassesITeachTmSynd.Text
        Else
            ' ActDate is matched as text, so this string must be written the same way the activity
            ' stores its dates.
            TMSDate = CDate(dgvAllOrAvailableDates.CurrentRow.Cells("Ημερομηνία").Value)
            TMSDateString = TMSDate.ToString("yyyy/MM/dd")
            ClassString = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value
        End If

        'Takes students that will be tested
        Dim Activity_StudentsWillBeTestedArray = From Activity In Activities_
                                                 Where Split(Activity("ActTmSynd").ToString, ",").Contains(ClassString) _
                                                       And Split(Activity("ActDate").ToString, ";").Contains(TMSDateString)
                                                 Select Split(Activity("ActAM"), ",")
        'Color Students who will be Tested
        Dim Presence = False
        ' The query is deferred and runs here. Split plus Contains matches whole list items, so
        ' class "A1" does not match an ActTmSynd of "A12,B2". An ActAM of "12,15" yields the
        ' elements "12" and "15", which the typed loop variable converts to Integer. A non-numeric
        ' element throws.
        For Each Array In Activity_StudentsWillBeTestedArray

            For Each Am As Integer In Array


                'Change Color of students that will be Tested
                For Each OneRow As DataGridViewRow In dgvStudents.Rows
                    If OneRow.Cells("AM").Value = Am Then
                        For i = 0 To OneRow.Cells.Count - 1
                            ' A non-white first cell keeps its colour, and every other cell
                            ' becomes DarkGoldenrod. For example, with cell 0 LightGreen, cells 1
                            ' onward turn DarkGoldenrod and cell 0 stays LightGreen.
                            If Not (OneRow.Cells(i).Style.BackColor <> Color.White And i = 0) Then
                                OneRow.Cells(i).Style.BackColor = Color.DarkGoldenrod
                            End If
                        Next i
                    End If

                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Records the pressed row in selectedrowindex. The MouseUp handler is also wired by its
    ''' Handles clause. The RemoveHandler before AddHandler keeps at most one extra subscription,
    ''' and that subscription is added only when the current row is selected.
    ''' </summary>
    Private Sub dgvStudentTests_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvStudentTests.MouseDown
        If dgvStudentTests.RowCount > 0 Then
            selectedrowindex = dgvStudentTests.CurrentRow.Index
            RemoveHandler dgvStudentTests.MouseUp, AddressOf dgvStudentTests_MouseUp
            If Not dgvStudentTests.CurrentRow.Selected Then
                RemoveHandler dgvStudentTests.MouseUp, AddressOf dgvStudentTests_MouseUp
                Exit Sub
            End If
            AddHandler dgvStudentTests.MouseUp, AddressOf dgvStudentTests_MouseUp
        End If
    End Sub
    Private Sub dgvStudentTests_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvStudentTests.MouseUp
        ' Reruns the date grid's selection logic with Nothing as the event args, so that handler
        ' must not read e.
        dgvAllOrAvailableDates_SelectionChanged(dgvAllOrAvailableDates, Nothing)
    End Sub
    Private Sub dgvStudentTests_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvStudentTests.SelectionChanged
        ' SelectionChanged can fire while the grid has no current row, for example during
        ' rebinding, so the method returns early then.
        If dgvStudentTests.CurrentRow Is Nothing Then Exit Sub
        Dim TestDate As Date = CType(dgvStudentTests.CurrentRow.Cells("Ημ. Διαγωνίσματος").Value, Date)
        Dim strTestDate As String = TestDate.ToString("yyyy/MM/dd")
        Dim Subject As String = dgvStudentTests.CurrentRow.Cells("Μάθημα").Value.ToString
        Dim ClassOrSyndi = dgvClassesITeach.CurrentRow.Cells("Τμήμα/Συνδιδασκαλία").Value

        'Takes students who was tested
        Dim StudentsWhoWasTested = (From tblDeclareTest In tblDeclareTest_
                                    Where tblDeclareTest.Field(Of Date)("tstTestDate") = strTestDate _
                                          And tblDeclareTest.Field(Of String)("tstSubject") = Subject _
                                          And tblDeclareTest.Field(Of String)("tstTmSynd") = ClassOrSyndi
                                    Select tblDeclareTest("tstTmSynd")).ToList
        Dim StudentsWhoChosedToBeTested = (From StudentChoices In StudentChoices_
                                           Where StudentChoices.Field(Of String)("Choice") Like "*" + ClassOrSyndi + "*"
                                           Select StudentChoices("StudentID")).ToList
        Dim StudentsArray = (From Students In Students_
                             Where Students.Field(Of String)("Class") = ClassOrSyndi _
                             Select Students("StudentID")).ToList
        Dim StudentAMsWithChoices = (From Students In Students_
                   Join StudentChoices In StudentChoices_
                   On Students("StudentID") Equals StudentChoices("StudentID")
                   Group By AM = Students("AM") _
                       , LastName = Students("LastName") _
                       , FirstName = Students("FirstName") _
                       , [Class] = Students("Class") Into Group
                   Order By LastName, FirstName
                   From g In Group
                   Select g.Students("AM") Distinct).ToList

        ' The students of the class; these are the students coloured below.
        Dim StudentsArray2 = From Students In Students_ _
                             Where Students.Field(Of String)("Class") = ClassOrSyndi
                             Select Students("AM")
        ' Holds the AM of every student whose Class equals the selected class or co-teaching
        ' group. These rows are the ones recoloured below.
        Dim dt As New DataTable

        'Set Table Columns
        dt.Columns.Add("AM", Type.GetType("System.Int32"))

        'Set Rows
        For Each am In StudentsArray2
            Dim newRow As DataRow = dt.NewRow
            newRow("AM") = am
            dt.Rows.Add(newRow)
        Next

        ' The colour index is the selected test row's index when it is 1 to 4, and 0 (Green)
        ' otherwise. For example, row 2 gives Purple, while rows 0 and 6 both give Green.
        Dim colours As Color() = {Color.Green, Color.Blue, Color.Purple, Color.Violet, Color.Plum, Color.SeaShell}

        'Color Students who were tested
        For Each OneRow As DataGridViewRow In dgvStudents.Rows
            For Each am As DataRow In dt.Rows
                ' This compares each grid row with each class student, so the work grows with rows
                ' × students.
                If OneRow.Cells("AM").Value = am("AM") Then
                    For i = 0 To OneRow.Cells.Count - 1
                        OneRow.Cells(i).Style.BackColor = If(sender.CurrentRow.Index > 0 And sender.CurrentRow.Index < 5, colours(sender.CurrentRow.Index), colours(0))
                    Next i
                End If
            Next
            ' Second pass: cells not White, not the chosen colour, not DarkGoldenrod and not
            ' LightGreen become Red. Unlike the first pass in dgvStudentTests_DataSourceChanged,
            ' Orange is not kept here.
            For i = 0 To OneRow.Cells.Count - 1
                If OneRow.Cells(i).Style.BackColor <> Color.White And OneRow.Cells(i).Style.BackColor <> If(sender.CurrentRow.Index > 0 And sender.CurrentRow.Index < 5, colours(sender.CurrentRow.Index), colours(0)) And OneRow.Cells(i).Style.BackColor <> Color.DarkGoldenrod And OneRow.Cells(i).Style.BackColor <> Color.LightGreen Then
                    OneRow.Cells(i).Style.BackColor = Color.Red
                End If
            Next
        Next

    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        SaveTest()
    End Sub
    Private Sub cmdEditTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditTests.Click
        Me.Cursor = Cursors.WaitCursor
        ' Opens the edit form modally and disposes it afterwards. Both colouring routines then run
        ' again so the grids reflect any tests changed in the dialog.
        Dim Preview As New FrmEditTests
        Preview.ShowDialog()
        Preview.Dispose()
        Preview = Nothing
        Me.Cursor = Cursors.WaitCursor
        SetColoursToStudentsWhoHaveTest()
        SetColoursToPossibleDates()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub chkCustomDeclaration_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCustomDeclaration.CheckedChanged
        ' Checking the box disables every top-level control except buttons; unchecking re-enables
        ' them. Nested controls follow their container. The lines below then re-enable the
        ' controls needed in both modes.
        For Each ctrl As Control In Me.Controls
            ctrl.Enabled = Not chkCustomDeclaration.Checked
            If TypeOf ctrl Is Button Then
                Dim btn As Button = ctrl
                btn.Enabled = True
            End If

        Next
        chkCustomDeclaration.Enabled = True
        dgvStudents.Enabled = True
        dgvStudentTests.Enabled = True
        cbTestType.Enabled = True
        gbCustomDeclaration.Enabled = chkCustomDeclaration.Checked
        dgvClassesITeach.Visible = Not chkCustomDeclaration.Checked
        dgvAllOrAvailableDates.Visible = Not chkCustomDeclaration.Checked

        If chkCustomDeclaration.Checked Then
            'combobox ClassSyndi
            Dim dt As New DataTable
            ' This reuses the grid's own DataTable. Sorting its DefaultView reorders the bound
            ' grid, so SelectionChanged is detached during the sort.
            dt = dgvClassesITeach.DataSource
            RemoveHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
            dt.DefaultView.Sort = "Τμήμα/Συνδιδασκαλία ASC"
            AddHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
            ' ToTable(True, …) keeps distinct class names in sorted order. Binding them to the
            ' combo box raises its SelectedIndexChanged, which fills the subject list.
            dt = dt.DefaultView.ToTable(True, "Τμήμα/Συνδιδασκαλία")
            cbClassesITeachTmSynd.DisplayMember = "Τμήμα/Συνδιδασκαλία"
            cbClassesITeachTmSynd.DataSource = dt

            'scatter periods
            cbAllOrAvailableDatesPeriod.SelectedIndex = -1
        End If

        SetColoursToStudentsWhoHaveTest()
    End Sub
    Private Sub cbClassesITeachTmSynd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbClassesITeachTmSynd.SelectedIndexChanged
        Dim dt As New DataTable
        dt = CType(dgvClassesITeach.DataSource, DataTable)

        ' The brackets are needed because the column name contains "/". Doubling single quotes
        ' keeps a name such as O'Neil inside the filter literal. If no row matches,
        ' CopyToDataTable throws InvalidOperationException.
        dt = dt.Select("[Τμήμα/Συνδιδασκαλία]='" & Replace(cbClassesITeachTmSynd.Text, "'", "''") & "'").CopyToDataTable
        dt.DefaultView.Sort = "Μάθημα ASC"
        ' Produces the distinct subjects of the chosen class in ascending order.
        dt = dt.DefaultView.ToTable(True, "Μάθημα")
        cbClassesITeachSubject.DisplayMember = "Μάθημα"
        cbClassesITeachSubject.DataSource = dt
    End Sub
    Private Sub cbClassesITeachSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbClassesITeachSubject.SelectedIndexChanged
        ' Selection is changed with the handler detached, and the handler is then called once per
        ' matching row. If several rows match, the last one decides the state.
        RemoveHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        dgvClassesITeach.ClearSelection()
        AddHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
        For Each row As DataGridViewRow In dgvClassesITeach.Rows
            If row.Cells("Τμήμα/Συνδιδασκαλία").Value = cbClassesITeachTmSynd.Text And row.Cells("Μάθημα").Value = cbClassesITeachSubject.Text Then
                RemoveHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
                dgvClassesITeach.CurrentCell = row.Cells("Τμήμα/Συνδιδασκαλία")
                AddHandler dgvClassesITeach.SelectionChanged, AddressOf dgvClassesITeach_SelectionChanged
                dgvClassesITeach_SelectionChanged(dgvClassesITeach, Nothing)
            End If
        Next
    End Sub
    Private Sub dtAllOrAvailableDatesDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtAllOrAvailableDatesDate.ValueChanged
        Dim AvailableDates = From Settings In Settings_
                             Select Settings("SchoolType")

        Dim AvailableDates2 = From Settings In Settings_
                              Select Settings("days8")
        ' Reads the days8 value of the first Settings_ row as a ';'-separated list. Period 8 is
        ' offered only when the picked date's day name appears in that list.
        Dim SchoolType = Split(AvailableDates2(0), ";")

        If SchoolType.Contains(GetDayNameByDate(dtAllOrAvailableDatesDate.Value)) Then
            If Not cbAllOrAvailableDatesPeriod.Items.Contains(8) Then cbAllOrAvailableDatesPeriod.Items.Add(8)
        Else
            ' Items.Remove does nothing when 8 is absent, so this can run on every date change.
            cbAllOrAvailableDatesPeriod.Items.Remove(8)
        End If
        ' The colours depend on the picked date, so both colouring routines run again.
        SetColoursToStudentsWhoHaveTest()
        dgvStudents_SelectionChanged(dgvStudents, Nothing)
    End Sub
    ''' <summary>
    ''' The copy itself runs in frmMain's BackgroundWorker on a thread-pool thread, so each tick
    ''' only starts it and returns at once.
    ''' </summary>
    Private Sub tmrCopytblDeclareTestTable__Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCopytblDeclareTestTable_.Tick
        ' RunWorkerAsync throws InvalidOperationException while the worker is still busy, so a
        ' tick that arrives before the previous copy ends is skipped.
        If Not frmMain.bwCopytblDeclareTestTable_.IsBusy Then frmMain.bwCopytblDeclareTestTable_.RunWorkerAsync()

    End Sub

#Region "Designer Section"

#End Region

End Class
