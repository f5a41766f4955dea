' Lets the user pick a class (Τμήμα) or a co-taught group (Συνδιδασκαλία) and then a subject or an
' entry of lstOther, leaving the choice in lblSelection and lblSubject for whoever opened the
' form. CreateDatagrid fills the left grid by joining Students_ or StudentChoices_ with
' TimeTable_. It can first preselect the mode through PredictCurrentUser, which uses the machine's
' MAC address to look up a recent teacher or room and then that slot's TmSynd. Each selection
' change in that grid calls LoadDgvSubject, which lists the subjects TeacherName teaches there.
' dgvSubject and lstOther are kept mutually exclusive by detaching and reattaching handlers around
' programmatic changes. The period and date are read from frmSelectAbsentStudents, so that form's
' labels must already hold a numeric period and a date.
Imports System.Management
Public Class frmSelectTmhmaSyndidaskalia

    ''' <summary>
    ''' Works in four stages: an optional auto-prediction, rebuilding DataGridView1 for the
    ''' chkOnlyMe by radio-button combination, reselecting the predicted row, and then loading
    ''' subjects. sStudent stays "" unless auto-select runs, so the reselect stage only happens on
    ''' that path.
    ''' </summary>
    Private Sub CreateDatagrid()
        Dim sStudent As String = ""

        ' chkAutoSelect is unchecked at the end of this block, so prediction runs once, on the
        ' first build, unless something checks it again.
        If chkAutoSelect.Checked = True Then
            ' CInt throws if lblPeriod.Text is not a number, so this form cannot build its grid
            ' until the absent-students form has set a period.
            Dim iPeriod As Integer = CInt(frmSelectAbsentStudents.lblPeriod.Text)
            Dim dtSelectedDate As Date = frmSelectAbsentStudents.DateTimePicker1.Value

            ' PredictCurrentUser returns an Object (a TmSynd value or ""), so CStr is what lets
            ' the empty test below work.
            sStudent = CStr(PredictCurrentUser(GetDayNameByDate(dtSelectedDate), iPeriod))

            If sStudent = "" Then
                'Epilogi opws to label sto Select Absent Student
                sStudent = frmSelectAbsentStudents.lnk_lblTmhmaSyndidaskalia.Text
            End If

            'Normal Tmhmata
            Dim QUERY_result = From Students In Students_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On Students("Class") Equals TimeTable("TmSynd") Where
                          TimeTable("TeacherName") = TeacherName And
                          Students("Class").ToString.Length > 0 And
                          Students("Class") = sStudent
            ' Every joined row already has Class = sStudent, so after Distinct this count is 0 or
            ' 1. It only says whether the class is taught by TeacherName. The OrderBy does not
            ' change the count.
            Dim iTmhmata As Integer = QUERY_result.OrderBy(Function(a) a.Students("Class")).Select(Function(a) a.Students("Class")).Distinct.ToList.Count

            'Syndidaskalies
            Dim QUERY_resultSynd = From StudentChoices In StudentChoices_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On StudentChoices("Choice") Equals TimeTable("TmSynd") Where
                TimeTable("TeacherName") = TeacherName And
                StudentChoices("Choice").ToString.Length > 0 And
                StudentChoices("Choice") = sStudent
            Dim iSyndidaskalia As Integer = QUERY_resultSynd.OrderBy(Function(a) a.StudentChoices("Choice")).Select(Function(a) a.StudentChoices("Choice")).Distinct().ToList.Count

            'Normal Tmhmata - all teachers
            Dim QUERY_result_tmhmata_All = From Students In Students_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On Students("Class") Equals TimeTable("TmSynd") Where
                          Students("Class").ToString.Length > 0 And
                          Students("Class") = sStudent
            Dim iTmhmata_all As Integer = QUERY_result_tmhmata_All.OrderBy(Function(a) a.Students("Class")).Select(Function(a) a.Students("Class")).Distinct.ToList.Count

            'Syndidaskalies - all teachers
            Dim QUERY_resultSynd_all = From StudentChoices In StudentChoices_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On StudentChoices("Choice") Equals TimeTable("TmSynd") Where
                StudentChoices("Choice").ToString.Length > 0 And
                StudentChoices("Choice") = sStudent
            Dim iSyndidaskalia_all As Integer = QUERY_resultSynd_all.OrderBy(Function(a) a.StudentChoices("Choice")).Select(Function(a) a.StudentChoices("Choice")).Distinct().ToList.Count

            'Rules to maximize possibility of opening a screen
            'Rule #1
            'Tmhma Forced
            If iTmhmata > 0 Then
                ' The first non-zero count wins, in the order own classes, own co-teaching, all
                ' classes, all co-teaching. Example: TeacherName does not teach sStudent but
                ' another teacher teaches it as a class, giving counts 0, 0, 1, 0. The third
                ' branch is taken, chkOnlyMe is unchecked and rbTmhma is chosen. If all four
                ' counts are 0, the controls keep their previous state.
                chkOnlyMe.Checked = True
                rbTmhma.Checked = True
                rbSyndidaskalia.Checked = False
                'Rule #2
                'Syndidacalia Forced
            ElseIf iSyndidaskalia > 0 Then
                chkOnlyMe.Checked = True
                rbTmhma.Checked = False
                rbSyndidaskalia.Checked = True

            ElseIf iTmhmata_all > 0 Then
                ' Unchecking chkOnlyMe here widens the list below to every teacher's classes, so
                ' that the predicted class is present to be selected.
                chkOnlyMe.Checked = False
                rbTmhma.Checked = True
                rbSyndidaskalia.Checked = False

            ElseIf iSyndidaskalia_all > 0 Then
                chkOnlyMe.Checked = False
                rbTmhma.Checked = False
                rbSyndidaskalia.Checked = True
            End If
            '#Rest step will leave it uncheck
            chkAutoSelect.Checked = False
        End If

        ' Reset to Default only at the very end, so an exception in a query or in CInt would leave
        ' the wait cursor showing.
        Cursor = Cursors.WaitCursor

        ' All four branches build a one-column DataTable of distinct, sorted, non-empty values.
        ' They differ only in the source table (Students_ Class or StudentChoices_ Choice) and in
        ' whether TimeTable rows are limited to TeacherName.
        If chkOnlyMe.Checked = True Then
            If rbTmhma.Checked Then
                'New LINQ way for class or Syndidaskalia
                Dim QUERY_result = From Students In Students_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On Students("Class") Equals TimeTable("TmSynd") Where
                           TimeTable("TeacherName") = TeacherName And
                           Students("Class").ToString.Length > 0 Order By Students("Class") Select Students("Class")

                Dim dtNew = New DataTable

                dtNew.Columns.Add("Τμήμα", Type.GetType("System.String"))

                ' The join repeats a class once per matching timetable row, and Distinct collapses
                ' those repeats into one grid row per value.
                For Each i As Object In QUERY_result.Distinct
                    Dim newRow As DataRow = dtNew.NewRow()
                    newRow("Τμήμα") = i
                    dtNew.Rows.Add(newRow)
                Next

                ' Binding raises DataGridView1_DataSourceChanged, which switches columns to Fill
                ' and clears dgvSubject and lstOther when no rows came back.
                DataGridView1.DataSource = dtNew

                If dtNew.Rows.Count = 0 Then
                    lblSelection.Text = ""
                    ' Only this branch also clears lblSubject on an empty result. In the others
                    ' the DataSourceChanged handlers clear it instead.
                    lblSubject.Text = ""
                Else
                    ' Column 0 is the only column, so this copies the class name of the row the
                    ' grid made current after binding.
                    lblSelection.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString
                End If

                ' AllCells here overrides the Fill mode set by the DataSourceChanged handler, and
                ' only for this own-classes branch.
                DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            Else
                'New LINQ way for class or Syndidaskalia
                Dim QUERY_result = From StudentChoices In StudentChoices_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On StudentChoices("Choice") Equals TimeTable("TmSynd") Where
                          TimeTable("TeacherName") = TeacherName And
                          StudentChoices("Choice").ToString.Length > 0 Order By StudentChoices("Choice") Select StudentChoices("Choice")

                Dim dtNew = New DataTable

                dtNew.Columns.Add("Συνδιδασκαλία", Type.GetType("System.String"))

                For Each i As Object In QUERY_result.Distinct
                    Dim newRow As DataRow = dtNew.NewRow()
                    newRow("Συνδιδασκαλία") = i
                    dtNew.Rows.Add(newRow)
                Next

                DataGridView1.DataSource = dtNew

                If dtNew.Rows.Count = 0 Then
                    lblSelection.Text = ""
                Else
                    lblSelection.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString
                End If
            End If
        Else
            ' Without chkOnlyMe there is no teacher filter: any class that appears in at least one
            ' timetable row is listed.
            If rbTmhma.Checked Then
                'Add only those that students exists
                Dim QUERY_result = From Students In Students_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On Students("Class") Equals TimeTable("TmSynd") Where
                           Students("Class").ToString.Length > 0 Order By Students("Class") Select Students("Class")

                Dim dtNew = New DataTable

                dtNew.Columns.Add("Τμήμα", Type.GetType("System.String"))

                For Each i As Object In QUERY_result.Distinct
                    Dim newRow As DataRow = dtNew.NewRow()
                    newRow("Τμήμα") = i
                    dtNew.Rows.Add(newRow)
                Next

                DataGridView1.DataSource = dtNew

                If dtNew.Rows.Count = 0 Then
                    lblSelection.Text = ""
                Else
                    lblSelection.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString
                End If
            Else
                'Add only those that students exists
                Dim QUERY_result = From StudentChoices In StudentChoices_.AsEnumerable() Join TimeTable In TimeTable_.AsEnumerable() On StudentChoices("Choice") Equals TimeTable("TmSynd") Where
                          StudentChoices("Choice").ToString.Length > 0 Order By StudentChoices("Choice") Select StudentChoices("Choice")

                Dim dtNew = New DataTable

                dtNew.Columns.Add("Συνδιδασκαλία", Type.GetType("System.String"))

                For Each i As Object In QUERY_result.Distinct
                    Dim newRow As DataRow = dtNew.NewRow()
                    newRow("Συνδιδασκαλία") = i
                    dtNew.Rows.Add(newRow)
                Next

                DataGridView1.DataSource = dtNew

                If dtNew.Rows.Count = 0 Then
                    lblSelection.Text = ""
                Else
                    lblSelection.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString
                End If
            End If
        End If
        'Automatic selects the above Class/Syndidaskalia
        If sStudent <> "" Then
            ' Chosen from the radio button, because the grid's only column is named after the mode
            ' that built it.
            Dim sColumn As String = ""

            If rbTmhma.Checked = True Then
                sColumn = "Τμήμα"
            Else
                sColumn = "Συνδιδασκαλία"
            End If

            ' Values are distinct, so at most one row matches. Setting CurrentCell raises
            ' DataGridView1_SelectionChanged, which updates lblSelection and the subject list.
            For Each r As DataGridViewRow In DataGridView1.Rows
                If r.Cells(sColumn).Value = sStudent Then
                    DataGridView1.CurrentCell = r.Cells(sColumn)
                    r.Selected = True
                End If
            Next
        End If

        ' Called directly as well, because when the current row does not change no
        ' SelectionChanged fires and dgvSubject would keep the previous class's subjects.
        LoadDgvSubject()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lists the distinct non-empty subjects that TeacherName teaches in the current cell's TmSynd.
    ''' Since the grid has one column, the current cell's value is the class name.
    ''' </summary>
    Private Sub LoadDgvSubject()
        If Not IsNothing(DataGridView1.CurrentCell) Then
            Dim sub2show = Nothing
            Dim QueryResult = From TimeTable In TimeTable_.AsEnumerable Where
                TimeTable("Subject") <> "" And TimeTable("TmSynd") = DataGridView1.CurrentCell.Value And TimeTable("TeacherName") = TeacherName
                             Order By TimeTable.Item("Subject") Select TimeTable.Item("Subject")

            ' Distinct is deferred, and the query runs when the loop below enumerates it.
            sub2show = QueryResult.Distinct

            Dim dt2Show = New DataTable
            dt2Show.Columns.Add("Μάθημα", Type.GetType("System.String"))

            For Each i As Object In sub2show
                Dim newRow As DataRow = dt2Show.NewRow()
                newRow("Μάθημα") = i
                dt2Show.Rows.Add(newRow)
            Next

            'ACTIVATE EVENT TO KNOW IF SELECT OTHER/MATHIMA
            If lstOther.SelectedIndex <> -1 Then
                ' When an lstOther entry is chosen, rebinding would raise
                ' DgvSubject_SelectionChanged and overwrite lblSubject with a subject. So the
                ' handler is detached, the grid is bound, its selection is cleared and the handler
                ' is reattached, which keeps the lstOther choice.
                RemoveHandler dgvSubject.SelectionChanged, AddressOf DgvSubject_SelectionChanged
            End If
            dgvSubject.DataSource = dt2Show
            If lstOther.SelectedIndex <> -1 Then
                dgvSubject.ClearSelection()
                AddHandler dgvSubject.SelectionChanged, AddressOf DgvSubject_SelectionChanged
            End If
        End If
    End Sub

    Private Sub RbTmhma_Click(sender As Object, e As EventArgs) Handles rbTmhma.Click, rbSyndidaskalia.Click, chkOnlyMe.Click
        ' One handler serves both radio buttons and chkOnlyMe, so any mode change rebuilds the
        ' grid from scratch.
        CreateDatagrid()
    End Sub

    Private Sub FrmSelectTmhmaSyndidaskalia_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is blocked only when a class is chosen without a subject. Cancel clears
        ' lblSelection first, so it always gets through.
        If lblSelection.Text <> "" Then
            If lblSubject.Text = "" Then
                MsgBox("Δεν έχετε επιλέξει μάθημα." & vbCrLf & "Παρακαλώ επιλέξτε Μάθημα ή Δραστηριότητα και δοκιμάστε ξανά", MsgBoxStyle.Information, "Επιλέξτε Μάθημα ή Δραστηριότητα")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FrmSelectTmhmaSyndidaskalia_Load(sender As Object, e As EventArgs) Handles Me.Load
        'EDO PAREI TO WIDTH kai HEIGHT TOU PRIMARY MONITOR. 
        Dim pWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Dim pHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Example: on an 800x600 primary screen the width is below 1000, so the form becomes
        ' 600x450 and scrolls. Or is used, so either dimension alone triggers the resize.
        If pWidth < 1000 Or pHeight < 600 Then
            Me.AutoScroll = True
            Me.Size = New Size(pWidth * 0.75, pHeight * 0.75)
        End If
        'Μεχρι εδω
        CreateDatagrid()

        Call SetSelect(Me)
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' An empty lblSelection is what tells the caller nothing was chosen, and it also bypasses
        ' the subject check in FormClosing.
        lblSelection.Text = ""
        Me.Close()
    End Sub

    Private Sub CmdUse_Click(sender As Object, e As EventArgs) Handles cmdUse.Click
        ' Closing still passes through FormClosing, which can cancel it when no subject is chosen.
        Me.Close()
    End Sub

    Private Sub DataGridView1_DataSourceChanged(sender As Object, e As EventArgs) Handles DataGridView1.DataSourceChanged
        ' Overrides the AllCells mode that CreateDatagrid sets before this handler runs. In the
        ' own-classes branch, CreateDatagrid sets AllCells again after binding, so Fill stays for
        ' the other three.
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        If DataGridView1.RowCount = 0 Then
            ' With no class to choose, both subject sources are emptied so that no stale subject
            ' stays selected.
            dgvSubject.DataSource = Nothing
            lstOther.ClearSelected()
        End If
    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' A double-click behaves like cmdUse and is subject to the same FormClosing check.
        Me.Close()
    End Sub

    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        If Not IsNothing(DataGridView1.CurrentRow) Then
            lblSelection.Text = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString

            If lstOther.SelectedIndex = -1 Then
                ' With no lstOther entry, the subject is cleared here and then refilled by
                ' LoadDgvSubject's binding, whose SelectionChanged sets it from dgvSubject.
                lblSubject.Text = ""
            Else
                If Strings.Left(lblSubject.Text, 10) = "Αναπλήρωση" Then
                    ' The label starts with Αναπλήρωση, which is 10 characters, followed by the
                    ' previous class's suffix. Trimming to 10 characters keeps just the word, so
                    ' the suffix can be rebuilt for the newly selected class.
                    lblSubject.Text = Strings.Left(lblSubject.Text, 10)

                    ' Unlike CreateDatagrid, which passes a Date from DateTimePicker1, this passes
                    ' lblDate's text straight to GetDayNameByDate.
                    Dim dayname As String = GetDayNameByDate(frmSelectAbsentStudents.lblDate.Text)
                    Dim iPeriod As Integer = CInt(frmSelectAbsentStudents.lblPeriod.Text)

                    'SELECT TEACHER ABSENT
                    Dim QueryTeacherAbsentList = From TimeTable In TimeTable_.AsEnumerable()
                                                 Where TimeTable.Item("TmSynd") = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString And TimeTable.Item("Period") = iPeriod And TimeTable.Item("Day") = dayname
                                                 Select TeacherName = TimeTable.Item("TeacherName"), Subject = TimeTable.Item("Subject")
                    'END SELECT TEACHER ABSENT

                    If QueryTeacherAbsentList.Count > 0 Then
                        ' Only the first timetable row for this class, day and period is used,
                        ' from any teacher. Its subject and teacher name are each cut to 10
                        ' characters, for example " - Mathematic(…)" for an 11-letter subject.
                        lblSubject.Text &= " - " & Strings.Left(QueryTeacherAbsentList(0).Subject, 10) & "(" & Strings.Left(QueryTeacherAbsentList(0).TeacherName, 10) & ")"
                    End If
                End If
            End If

            LoadDgvSubject()
        End If
    End Sub

    Private Sub LstOther_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstOther.SelectedIndexChanged
        ' When the selection is cleared, SelectedItem is Nothing and CStr yields "", which empties
        ' lblSubject.
        lblSubject.Text = CStr(lstOther.SelectedItem)

        ' Exact match only. The suffix is appended only if a class row is current, and the lookup
        ' is the same as in DataGridView1_SelectionChanged.
        If lblSubject.Text = "Αναπλήρωση" Then
            If Not IsNothing(DataGridView1.CurrentRow) Then
                Dim dayname As String = GetDayNameByDate(frmSelectAbsentStudents.lblDate.Text)
                Dim iPeriod As Integer = CInt(frmSelectAbsentStudents.lblPeriod.Text)

                'SELECT TEACHER ABSENT
                Dim QueryTeacherAbsentList = From TimeTable In TimeTable_.AsEnumerable()
                             Where TimeTable.Item("TmSynd") = DataGridView1.Item(0, DataGridView1.CurrentRow.Index).Value.ToString And TimeTable.Item("Period") = iPeriod And TimeTable.Item("Day") = dayname
                             Select TeacherName = TimeTable.Item("TeacherName"), Subject = TimeTable.Item("Subject")
                'END SELECT TEACHER ABSENT

                If QueryTeacherAbsentList.Count > 0 Then
                    lblSubject.Text &= " - " & Strings.Left(QueryTeacherAbsentList(0).Subject, 10) & "(" & Strings.Left(QueryTeacherAbsentList(0).TeacherName, 10) & ")"
                End If


            End If
        End If

        ' Clears the subject selection without triggering DgvSubject_SelectionChanged, which would
        ' replace lblSubject and clear lstOther again.
        RemoveHandler dgvSubject.SelectionChanged, AddressOf DgvSubject_SelectionChanged
        dgvSubject.ClearSelection()
        AddHandler dgvSubject.SelectionChanged, AddressOf DgvSubject_SelectionChanged
        ' An entry cannot stand without a class. ClearSelected re-enters this handler with no
        ' item, and that sets lblSubject to "".
        If DataGridView1.RowCount = 0 Then
            lstOther.ClearSelected()
        End If
    End Sub


    Private Sub DgvSubject_DataSourceChanged(sender As Object, e As EventArgs) Handles dgvSubject.DataSourceChanged
        dgvSubject.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        If dgvSubject.RowCount = 0 Then
            ' With an lstOther entry selected, lblSubject keeps that entry even though no subjects
            ' are listed.
            If lstOther.SelectedIndex = -1 Then lblSubject.Text = ""
        End If
    End Sub

    Private Sub DgvSubject_SelectionChanged(sender As Object, e As EventArgs) Handles dgvSubject.SelectionChanged
        If Not IsNothing(dgvSubject.CurrentCell) Then
            ' The single column holds the subject, so the current cell's value is the subject
            ' name.
            lblSubject.Text = CStr(dgvSubject.CurrentCell.Value)
        Else
            If dgvSubject.RowCount > 0 Then
                ' With no current cell, the first listed subject is taken as the default.
                lblSubject.Text = dgvSubject.Rows(0).Cells("Μάθημα").Value
            End If
        End If

        If dgvSubject.RowCount > 0 Then
            ' Choosing a subject drops any lstOther choice. The handler is detached so that
            ' ClearSelected does not run LstOther_SelectedIndexChanged, which would blank
            ' lblSubject and clear this grid's selection.
            RemoveHandler lstOther.SelectedIndexChanged, AddressOf LstOther_SelectedIndexChanged
            lstOther.ClearSelected()
            AddHandler lstOther.SelectedIndexChanged, AddressOf LstOther_SelectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Returns a TmSynd value as an Object, or "" when neither the teacher route nor the room route
    ''' finds one.
    ''' </summary>
    Private Function PredictCurrentUser(stDay As String, iPeriod As Integer)
        Dim sMAC_Address As String = GetMACAddress()
        ' Single quotes in the MAC are doubled so that the value stays inside the N'…' literal.
        Dim sSQL As String = "EXEC SelectComputerUsers N'" & Replace(sMAC_Address, "'", "''") & "'"
        Dim dtMyCurrentUser As DataTable = RunSqlAccessR(sSQL, -10, 0)

        Dim CurrentRoom = ""
        Dim CurrentRoomCount = 0
        Dim CurrentTeacher = ""
        Dim CurrentTeacherCount As Integer = 0

        ' Only the first returned row is used. With no rows, the empty defaults make both checks
        ' below fail and the result is "".
        If dtMyCurrentUser.Rows.Count > 0 Then
            CurrentRoom = CStr(dtMyCurrentUser.Rows(0).Item("CurrentRoom"))
            CurrentRoomCount = CInt(dtMyCurrentUser.Rows(0).Item("CurrentRoomCount"))
            CurrentTeacher = CStr(dtMyCurrentUser.Rows(0).Item("CurrentTeacher"))
            CurrentTeacherCount = CInt(dtMyCurrentUser.Rows(0).Item("CurrentTeacherCount"))
        End If

        ' The teacher route is tried first and needs a count above 25, while the room route needs
        ' more than 10. Example: teacher count 20 and room count 12 skips the teacher route and
        ' looks up the room's class for that day and period.
        If CurrentTeacher <> "" And CurrentTeacherCount > 25 Then
            sSQL = "SELECT TmSynd FROM TimeTable WHERE Day='" & Replace(stDay, "'", "''") & "' AND Period=" & iPeriod & " AND TeacherName='" & Replace(CurrentTeacher, "'", "''") & "'"
            Dim dtTeacherComputer As DataTable = RunSqlAccessR(sSQL, -10, 0)

            If dtTeacherComputer.Rows.Count > 0 Then
                ' Only the first matching timetable row is returned, and it is returned as stored
                ' in the table.
                Return dtTeacherComputer.Rows(0).Item("TmSynd")
            End If
        End If

        If CurrentRoom <> "" And CurrentRoomCount > 10 Then
            Dim sRoomNo As String = CurrentRoom
            sSQL = "SELECT TmSynd FROM TimeTable WHERE Day='" & Replace(stDay, "'", "''") & "' AND Period=" & iPeriod & " AND Room='" & Replace(sRoomNo, "'", "''") & "'"
            Dim dtRoomComputer As DataTable = RunSqlAccessR(sSQL, -10, 0)

            If dtRoomComputer.Rows.Count > 0 Then
                Return dtRoomComputer.Rows(0).Item("TmSynd")
            End If
        End If

        ' An empty string makes CreateDatagrid fall back to
        ' frmSelectAbsentStudents.lnk_lblTmhmaSyndidaskalia.Text.
        Return ""
    End Function

    ''' <summary>
    ''' Returns the MAC of the first IP-enabled adapter with colons removed, for example
    ''' 00:1A:2B:3C:4D:5E becomes 001A2B3C4D5E. It returns "" if no adapter is IP-enabled or WMI is missing.
    ''' </summary>
    Friend Function GetMACAddress() As String
        Dim MACAddress As String = String.Empty
        Try
            Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
            Dim moc As ManagementObjectCollection = mc.GetInstances()
            For Each mo As ManagementObject In moc
                ' Once a MAC is found, later adapters are skipped, and they are not disposed here.
                If (MACAddress.Equals(String.Empty)) Then
                    If CBool(mo("IPEnabled")) Then MACAddress = mo("MacAddress").ToString()
                    mo.Dispose()
                End If
                ' Runs on every pass, but after the first strip the value no longer changes.
                MACAddress = MACAddress.Replace(":", String.Empty)
            Next
        Catch ex As Exception
            'do Nothing (no WMI, e.g. under Mono: no MAC address, no prediction)
        End Try
        Return MACAddress
    End Function

End Class
