''' <summary>
''' Shows, for the class named in lblClass, one grid row per student with an absence total over the
''' dtpFrom–dtpTo range, followed by one column per absence slot in date order. The form can also
''' print that grid, export it, or open a student's details. LoadDgv builds the grid from the
''' in-memory Students_ and Absence_ tables plus the Settings and Absence_Delay tables read through
''' RunSqlAccessR, then hands it to MakeDatesShowOnce, which merges same-day periods into one cell
''' and removes empty columns. The radio buttons and date pickers drive every reload: in week mode
''' dtpFrom is snapped to Monday and dtpTo follows it automatically, with the ValueChanged handlers
''' detached and reattached around programmatic changes so each change triggers only one reload.
''' Printing is paged through PrintDocument2_PrintPage, with PageNo and LastRec carrying the
''' position between calls; PrintYearTotals and DocMain_BeginPrint reset them.
''' </summary>
Public Class frmClassTotals
    ''' <summary>
    ''' Page number drawn at the foot of each printed page; it is advanced each time a page
    ''' overflows and reset to 1 before every print run.
    ''' </summary>
    Private PageNo As Integer = 1
    ''' <summary>
    ''' Count of grid rows already printed on earlier pages. PrintDocument2_PrintPage skips rows up
    ''' to this count and stores the last printed row here before asking for another page.
    ''' </summary>
    Private LastRec As Integer = 0
    ''' <summary>
    ''' The date-change handlers reload the grid only while Me.Visible is true, and Show is called
    ''' before the date is touched. The explicit LoadDgv below covers the case where no date change
    ''' fires.
    ''' </summary>
    Private Sub FrmClassTotals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Show()
        ' Only the day part is compared, in yyyy/MM/dd form, so dtpFrom is reset to the server
        ' date only when the day differs, never for a mere time difference.
        If dtpFrom.Value.ToString("yyyy/MM/dd") <> GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") Then dtpFrom.Value = GetDateTimeFromSQLServer()

        Dim PrimaryWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim PrimaryHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        ' On screens smaller than 1000x600 the form is shrunk to 75% of the screen and made
        ' scrollable. For example, an 800x600 screen gives a 600x450 form.
        If PrimaryWidth < 1000 Or PrimaryHeight < 600 Then
            AutoScroll = True
            Me.Size = New Size(CInt(PrimaryWidth * 0.75), CInt(PrimaryHeight * 0.75))
        End If

        LoadDgv()
        MyModule.SetSelect(Me)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch: the student list, then the total column, then the optional
    ''' delay breakdown appended to it, then one column per absence slot. The result passes through
    ''' MakeDatesShowOnce before it is bound, and the progress bar tracks the slot loop.
    ''' </summary>
    Private Sub LoadDgv()
        Me.Cursor = Cursors.WaitCursor

        ' Clears the grid and refreshes the form before the long queries run, so the emptied grid
        ' and the progress bar are painted first.
        pbClassTotals.Value = 0
        pbClassTotals.Visible = True
        DataGridView1.DataSource = Nothing
        Me.Refresh()
        Dim SelectedClass As String = lblClass.Text
        Dim sqlText As String

        ' Διαβάζω καθυστερήσεις
        Dim Delay2Count As Integer = 0
        lblDelay2Count.Visible = False
        Dim sqlSettings As String = "SELECT Delay2Count FROM Settings"
        Dim dtSettings As DataTable = RunSqlAccessR(sqlSettings)
        ' The Settings table must hold at least one row, or Rows(0) throws. A null or zero
        ' Delay2Count leaves the value at 0, which turns off the delay breakdown and the "ΣΑ:"
        ' prefix further down.
        If Not IsDBNull(dtSettings.Rows(0)("Delay2Count")) AndAlso dtSettings.Rows(0)("Delay2Count") <> 0 Then
            Delay2Count = dtSettings.Rows(0)("Delay2Count")
        End If
        If Delay2Count > 0 Then
            lblDelay2Count.Visible = True
        Else
            lblDelay2Count.Visible = False
        End If

        ' Students of the class ordered by last name. The property names become the column names,
        ' and so the grid headings.
        Dim dgvStudents = (From Students In Students_
                           Where Students("Class") = SelectedClass
                           Order By Students("LastName")
                           Select StudentID = Students("StudentID"), AM = Students("AM"), Επίθετο = Students("LastName"), Όνομα = Students("FirstName")).ToList

        ' The bare StudentIDs of the class, used only for the Contains filters in the queries
        ' below; their order does not matter there.
        Dim TotalAbsList As List(Of Object) = (From Students In Students_
                                               Where Students("Class") = SelectedClass
                                               Order By Students("LastName")
                                               Select Students("StudentID")).ToList

        Dim dtStudents As New DataTable
        dtStudents.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dtStudents.Columns.Add("AM", Type.GetType("System.String"))
        dtStudents.Columns.Add("Επίθετο", Type.GetType("System.String"))
        dtStudents.Columns.Add("Όνομα", Type.GetType("System.String"))

        For Each item In dgvStudents
            Dim newRow As DataRow = dtStudents.NewRow()
            newRow("StudentID") = item.StudentID
            newRow("AM") = item.AM
            newRow("Επίθετο") = item.Επίθετο
            newRow("Όνομα") = item.Όνομα
            dtStudents.Rows.Add(newRow)
        Next
        ' StudentID becomes the primary key so that each later Merge matches incoming rows to
        ' existing students by ID and adds the new columns, keeping one row per student.
        dtStudents.PrimaryKey = New DataColumn() {dtStudents.Columns("StudentID")}

        ' Counts, per student in range, absences with Delay = 0 and none of Uniform, Disturb
        ' or GoneToActivity set, plus rows with Delay above Delay2Count. Both
        ' date bounds are inclusive. From g In Group repeats each student's row once per absence
        ' and Distinct collapses them back to one: three absences give three (ID, 3) rows and one
        ' survives.
        Dim TotalGroupbyAbsences = (From Absence In Absence_
                                    Where TotalAbsList.Contains(Absence("StudentID")) And
                                    Absence("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd") And
                                    If(Absence("Delay") > Delay2Count, True, If(Absence("Delay") = 0, Not Absence("Uniform") And Not Absence("Disturb") And Not Absence("GoneToActivity"), False))
                                    Group By StudentID = Absence("StudentID") Into Group, Count()
                                    From g In Group
                                    Select StudentID, ΣύνολοΑπουσιών = Group.Count
                                    Distinct).ToList

        ' Διαβαζω τις καθυστερήσεις 
        sqlText = "SELECT * FROM Absence_Delay;"
        ' Every Absence_Delay row is loaded; the date range and class filters are applied in
        ' memory below.
        Dim dtAbsence_Delay As DataTable = RunSqlAccessR(sqlText)
        ' IDs of Absence_Delay rows in range that still have an Absence_ row with the same date,
        ' period and student. The oldAbsences query below excludes exactly these rows, so only
        ' delay rows without a matching absence add to the totals.
        Dim currentAbsences As List(Of Object) = (From Absence_Delay In dtAbsence_Delay
                                                  Join Absence In Absence_ On Absence_Delay("AbDate") Equals Absence("AbDate") And Absence_Delay("Period") Equals Absence("Period") And Absence_Delay("StudentID") Equals Absence("StudentID")
                                                  Where Absence_Delay("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And
                                                  Absence_Delay("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd")
                                                  Select Absence_Delay("Absence_DelayID")).ToList

        ' Διαβαζω τις απουσίες των μαθητών που εχουν καταχωρημένες καθυστερήσεις
        Dim oldAbsences As List(Of Object) = (From Absence_Delay In dtAbsence_Delay
                                              Where TotalAbsList.Contains(Absence_Delay("StudentID")) And Not currentAbsences.Contains(Absence_Delay("Absence_DelayID")) And
                                              Absence_Delay("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence_Delay("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd")
                                              Select Absence_Delay("StudentID")).ToList

        ' Left join of each student's counted absences with their unmatched delay rows: the total
        ' becomes the absence count plus the number of matching delay rows. For example, 3 counted
        ' absences plus 2 unmatched delay rows give 5. DefaultIfEmpty keeps students who have no
        ' delay rows, and Distinct collapses the repeated rows. A student with no counted absence
        ' is not in TotalGroupbyAbsences, so that student gets no total row at all.
        Dim TotalGroupbyAbsencesWithDelays = (From qa In TotalGroupbyAbsences
                                              Group Join qd In oldAbsences On qa.StudentID Equals qd Into Group, Count()
                                              From g In Group.DefaultIfEmpty
                                              Select qa.StudentID, ΣύνολοΑπουσιών = qa.ΣύνολοΑπουσιών + Group.Count
                                              Distinct).ToList

        Dim dtTotals As New DataTable
        dtTotals.Columns.Add("StudentID", Type.GetType("System.Int32"))
        ' The column name contains a line break so the heading shows on two lines. Every later
        ' reference, including the print code, spells it exactly the same way.
        dtTotals.Columns.Add("Σύνολο" & vbCrLf & "Απουσιών", Type.GetType("System.String"))

        ' Each item is one student's total, although the loop variable is named teacher.
        For Each teacher In TotalGroupbyAbsencesWithDelays
            Dim newRow As DataRow = dtTotals.NewRow()
            newRow("StudentID") = teacher.StudentID
            ' In delay mode the total is labelled "ΣΑ:" so the ΚΑΟ and ΚΚΟ lines appended later
            ' can be told apart from it. Otherwise the bare number is stored as text.
            If Delay2Count > 0 Then
                newRow("Σύνολο" & vbCrLf & "Απουσιών") = "ΣΑ: " & teacher.ΣύνολοΑπουσιών
            Else
                newRow("Σύνολο" & vbCrLf & "Απουσιών") = teacher.ΣύνολοΑπουσιών
            End If
            dtTotals.Rows.Add(newRow)
        Next

        ' Adds the total column to the matching student rows. Students without a total row keep
        ' DBNull in that cell.
        dtStudents.Merge(dtTotals)

        ' Οι καθυστερήσεις
        If Delay2Count > 0 Then
            Label4.Visible = True
            Label5.Visible = True
            Label6.Visible = True
            ' The If keeps rows with Delay above Delay2Count or with Delay 0. The added Delay > 0
            ' then drops the zero case, leaving only delays above the limit. For example, with
            ' Delay2Count 15, a delay of 20 is counted here and in ΣΑ, a delay of 10 is not
            ' counted here, and an absence with delay 0 is not counted here.
            Dim TotalGroupbyAbsencesWithDelays2 = (From Absence In Absence_
                                                   Where TotalAbsList.Contains(Absence("StudentID")) And
                                                      Absence("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd") And
                                                      If(Absence("Delay") > Delay2Count, True, If(Absence("Delay") = 0, Not Absence("Uniform") And Not Absence("Disturb") And Not Absence("GoneToActivity"), False)) And
                                                      Absence("Delay") > 0
                                                   Group By StudentID = Absence("StudentID") Into Group, Count()
                                                   From g In Group
                                                   Select StudentID, ΣύνολοΑπουσιών = Group.Count
                                                   Distinct).ToList
            For Each teacher In TotalGroupbyAbsencesWithDelays2
                For Each row1 As DataRow In dtStudents.Rows
                    ' The whole student table is scanned for each counted student to find the row
                    ' to append to.
                    If row1("StudentID") = teacher.StudentID Then
                        ' Appends the count on a new line under the existing total text, so the
                        ' cell grows to several lines.
                        row1("Σύνολο" & vbCrLf & "Απουσιών") = row1("Σύνολο" & vbCrLf & "Απουσιών") & vbCrLf & " ΚΑΟ: " & teacher.ΣύνολοΑπουσιών
                    End If
                Next
            Next

            ' The first branch keeps Delay up to Delay2Count, and Delay > 0 removes the zero case,
            ' giving delays from 1 to the limit. For example, with Delay2Count 15, a delay of 10
            ' counts as ΚΚΟ and a delay of 20 does not. These delays are not part of the ΣΑ total.
            Dim TotalGroupbyAbsencesWithDelays3 = (From Absence In Absence_
                                                   Where TotalAbsList.Contains(Absence("StudentID")) And
                                                      Absence("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd") And
                                                      If(Absence("Delay") <= Delay2Count, True, If(Absence("Delay") = 0, Not Absence("Uniform") And Not Absence("Disturb") And Not Absence("GoneToActivity"), False)) And
                                                      Absence("Delay") > 0
                                                   Group By StudentID = Absence("StudentID") Into Group, Count()
                                                   From g In Group
                                                   Select StudentID, ΣύνολοΑπουσιών = Group.Count
                                                   Distinct).ToList
            For Each teacher In TotalGroupbyAbsencesWithDelays3
                For Each row1 As DataRow In dtStudents.Rows
                    If row1("StudentID") = teacher.StudentID Then
                        row1("Σύνολο" & vbCrLf & "Απουσιών") = row1("Σύνολο" & vbCrLf & "Απουσιών") & vbCrLf & " ΚΚΟ: " & teacher.ΣύνολοΑπουσιών
                    End If
                Next
            Next
        End If

        ' The distinct (student, date, period) slots behind the counted absences, using the same
        ' filter as the totals. These slots become the date columns.
        Dim Dates2Display = (From Absence In Absence_
                             Where TotalAbsList.Contains(Absence("StudentID")) And
                               Absence("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd") And
                               If(Absence("Delay") > Delay2Count, True, If(Absence("Delay") = 0, Not Absence("Uniform") And Not Absence("Disturb") And Not Absence("GoneToActivity"), False))
                             Select StudentID = Absence("StudentID"), AbDate = Absence("AbDate"), Period = Absence("Period")).Distinct.ToList()

        ' Create a new DataTable 
        Dim dtAbsences As New DataTable
        ' AbDate is typed as DateTime here, so the values taken from Absence_ and Absence_Delay
        ' are converted on insert.
        dtAbsences.Columns.Add("StudentID", Type.GetType("System.Int32"))
        dtAbsences.Columns.Add("AbDate", Type.GetType("System.DateTime"))
        dtAbsences.Columns.Add("Period", Type.GetType("System.Int32"))

        ' Insert the values in the new Data Table.
        For Each qd In Dates2Display
            Dim newRow As DataRow = dtAbsences.NewRow()
            newRow("StudentID") = qd.StudentID
            newRow("AbDate") = qd.AbDate
            newRow("Period") = qd.Period
            dtAbsences.Rows.Add(newRow)
        Next

        ' Unlike oldAbsences, this query keeps delay rows that do have a matching absence. Such a
        ' slot can then appear twice in dtAbsences, but the removal step in the loop deletes every
        ' row for a slot, so each slot still fills only one cell.
        Dim oldAbsences2 = (From Absence_Delay In dtAbsence_Delay
                            Where TotalAbsList.Contains(Absence_Delay("StudentID")) And
                            Absence_Delay("AbDate") >= dtpFrom.Value.ToString("yyyy/MM/dd") And Absence_Delay("AbDate") <= dtpTo.Value.ToString("yyyy/MM/dd")
                            Select StudentID = Absence_Delay("StudentID"), AbDate = Absence_Delay("AbDate"), Period = Absence_Delay("Period")).Distinct.ToList

        ' Insert the values in the new Data Table.
        For Each qd In oldAbsences2
            Dim newRow As DataRow = dtAbsences.NewRow()
            newRow("StudentID") = qd.StudentID
            newRow("AbDate") = qd.AbDate
            newRow("Period") = qd.Period
            dtAbsences.Rows.Add(newRow)
        Next


        ' Sort them by date and period
        Dim SelectQuery As Boolean = False
        ' Placeholder heading; each pass of the loop overwrites it before use.
        Dim fromDate As String = "Ημ 1ης " & vbCrLf & "Απουσίας"
        Dim fromNo As Integer = 1
        ' The progress bar counts slots consumed: its maximum is the starting row count, and each
        ' pass sets it to that maximum minus the rows still left.
        pbClassTotals.Maximum = dtAbsences.Rows.Count
        pbClassTotals.Value = 0
        ' Each pass takes every student's earliest remaining slot (by date, then period), writes
        ' it into a new column "Ημ Nης Απουσίας", removes it, and merges the column in. The loop
        ' ends once no slots remain. For example, a student with Mon p2, Mon p5 and Tue p1 fills
        ' columns 1 to 3, while a student with one slot fills column 1 only and keeps DBNull in
        ' later columns.
        Do While SelectQuery = False
            fromDate = "Ημ " & fromNo & "ης " & vbCrLf & "Απουσίας"
            fromNo += 1
            pbClassTotals.Value = pbClassTotals.Maximum - dtAbsences.Rows.Count
            ' Sorting happens before grouping. Grouping preserves the order within each group, so
            ' Group.First() is the student's earliest remaining slot.
            Dim dtNewColumnDates = (From Absence In dtAbsences
                                    Where TotalAbsList.Contains(Absence("StudentID"))
                                    Order By Absence("AbDate"), Absence("Period")
                                    Group Absence By StudentID = Absence("StudentID") Into Group
                                    Select Group.First()).ToList

            ' Create a new DataTable first
            Dim dtNewColumnDates2 As New DataTable
            dtNewColumnDates2.Columns.Add("StudentID", Type.GetType("System.Int32"))
            dtNewColumnDates2.Columns.Add(fromDate, Type.GetType("System.String"))

            For Each dt In dtNewColumnDates

                ' Create a new DataRow to match the insert DataTable. 
                ' Create a new row based on the structure of the insert table.  
                Dim newRow As DataRow = dtNewColumnDates2.NewRow()

                ' Insert the values into the new DataRow 
                newRow("StudentID") = dt("StudentID")
                newRow(fromDate) = dt("AbDate") & vbCrLf &
                                   "περ.: " & dt("Period") & vbCrLf &
                                   CDate(dt("AbDate")).ToString("dddd")

                ' Add the row into the DataTable
                dtNewColumnDates2.Rows.Add(newRow)
                ' Builds a DataTable.Select filter for this exact student, date and period, so
                ' every matching row is removed, including repeats from Absence_Delay. This keeps
                ' the next pass from picking the same slot again.
                Dim NewColumn3 As String = "StudentID = " & newRow("StudentID") & " And AbDate = '" & dt("AbDate") & "' And Period = " & dt("Period") & ""
                Dim qfoundRows() As DataRow = dtAbsences.Select(NewColumn3)
                For Each drDel As DataRow In qfoundRows
                    dtAbsences.Rows.Remove(drDel)
                Next
            Next
            ' An empty pass means no slots remain, which stops the loop. Otherwise the new column
            ' is merged by StudentID.
            If dtNewColumnDates2.Rows.Count > 0 Then
                dtStudents.Merge(dtNewColumnDates2)
            Else
                SelectQuery = True
            End If

        Loop

        pbClassTotals.Visible = False

        If dtStudents.Rows.Count > 0 Then
            dtStudents = MakeDatesShowOnce(dtStudents)
            DataGridView1.DataSource = dtStudents
            ' Column 0 is StudentID, which stays hidden but is still needed as the merge key.
            DataGridView1.Columns(0).Visible = False

            ' Columns 0 to 4 (ID, AM, last name, first name, total) are fixed by the order they
            ' were created in. Freezing up to column 4 keeps them in view while the date columns
            ' scroll.
            DataGridView1.Columns(4).Frozen = True
            For Each col As DataGridViewColumn In DataGridView1.Columns
                ' Date columns size to their heading and wrap their three-line cell text.
                ' AutoResizeRows below then makes the rows tall enough to show it.
                If col.Index > 4 Then
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
                    col.DefaultCellStyle.WrapMode = DataGridViewTriState.True

                Else
                    Select Case col.Index
                        Case 1
                            col.Width = 50
                        Case 2
                            col.Width = 120
                        Case 3
                            col.Width = 120
                        Case 4
                            col.Width = 80
                            col.DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    End Select
                End If
            Next col
            DataGridView1.AutoResizeRows()
        Else
            DataGridView1.DataSource = Nothing
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Opens the absence details of the student in the current row, found through that row's AM
    ''' value.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor

        ' AM is stored as text but assigned to an Integer here, so it must be numeric.
        Dim AM As Integer = DataGridView1.CurrentRow.Cells("AM").Value
        Dim qStudentIDs = From Students In Students_ Where Students("AM") = AM Select Students("StudentID")
        Dim dtStudentsPerClass As New DataTable
        dtStudentsPerClass.Columns.Add("StudentID", Type.GetType("System.Int32"))
        For Each studentID In qStudentIDs
            Dim newRow As DataRow = dtStudentsPerClass.NewRow()
            newRow("StudentID") = studentID
            dtStudentsPerClass.Rows.Add(newRow)
        Next

        Dim Form2Show As New frmStudentAbsenceDetails()
        Form2Show.chkCurrentTeacherOnly.Checked = False
        Form2Show.chkShowTotalAbsents.Checked = True
        ' Uses the first StudentID that has this AM. If no Students_ row matches, Rows.Item(0)
        ' throws.
        Form2Show.lblID.Text = dtStudentsPerClass.Rows.Item(0)("StudentID")

        Form2Show.ShowDialog()
        Me.Cursor = Cursors.Default
        ' The dialog is modal, so it is disposed only after it closes.
        Form2Show.Dispose()
        Form2Show = Nothing
    End Sub

    Private Sub CmdTotals_Click(sender As Object, e As EventArgs) Handles cmdTotals.Click
        Me.Cursor = Cursors.WaitCursor
        ' Opens the totals form in class mode for the class shown here.
        Dim Form2Show As New frmTotals()
        Form2Show.chkClass.Checked = True
        Form2Show.lblTeacherOrClass.Text = lblClass.Text
        Form2Show.ShowDialog()
        Me.Cursor = Cursors.Default

        Form2Show = Nothing
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' In week mode dtpTo is derived from dtpFrom, so dtpTo is disabled and the week buttons are
    ''' enabled. Printing is enabled only in week mode.
    ''' </summary>
    Private Sub RbWeek_CheckedChanged(sender As Object, e As EventArgs) Handles rbWeek.CheckedChanged
        If sender.checked Then
            ' Either moves dtpFrom to Monday, which raises DtpFrom_ValueChanged, or calls that
            ' handler directly when dtpFrom is already on a Monday. Both paths set dtpTo and
            ' reload the grid.
            SetDtpToFirstDayOfWeek()
            dtpTo.Enabled = False
            cmdPrev.Enabled = True
            cmdCurr.Enabled = True
            cmdNext.Enabled = True
        Else
            cmdPrev.Enabled = False
            cmdCurr.Enabled = False
            cmdNext.Enabled = False
        End If
        cmdPrint.Enabled = rbWeek.Checked
    End Sub

    Private Sub DtpFrom_ValueChanged(sender As Object, e As EventArgs) Handles dtpFrom.ValueChanged
        If rbWeek.Checked Then
            If dtpFrom.Value.DayOfWeek <> DayOfWeek.Monday Then
                ' DayOfWeek runs from Sunday = 0, so day - 1 is the number of days back to Monday.
                ' For Sunday it is -1, and 7 + (-1) = 6 days back is used instead. For example,
                ' Wednesday (3) moves back 2 days. Setting Value raises this handler again, and
                ' the next call takes the Monday branch.
                dtpFrom.Value = dtpFrom.Value.AddDays(-If((dtpFrom.Value.DayOfWeek - 1) > 0, dtpFrom.Value.DayOfWeek - 1, 7 + (dtpFrom.Value.DayOfWeek - 1)))
                DataGridView1.Focus()
            ElseIf dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
                ' Detaching the dtpTo handler stops it from reloading the grid on its own when
                ' dtpTo is set, so LoadDgv runs once below.
                RemoveHandler dtpTo.ValueChanged, AddressOf DtpTo_ValueChanged
                ' Monday plus 4 days is Friday; the range is then capped at the current server
                ' time.
                dtpTo.Value = dtpFrom.Value.AddDays(4)
                If dtpTo.Value > GetDateTimeFromSQLServer() Then
                    dtpTo.Value = GetDateTimeFromSQLServer()
                End If
                AddHandler dtpTo.ValueChanged, AddressOf DtpTo_ValueChanged
                If Me.Visible Then
                    LoadDgv()
                End If

            Else
                SetDtpToFirstDayOfWeek()
            End If
        Else
            ' In date mode, any change of the start date reloads the grid, once the form is
            ' visible.
            If Me.Visible Then
                LoadDgv()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when it moved the date, leaving the rest to the ValueChanged event. Returns
    ''' True when the date was already a Monday and the handler was called directly. The callers
    ''' here ignore the result.
    ''' </summary>
    Private Function SetDtpToFirstDayOfWeek()
        If dtpFrom.Value.DayOfWeek <> DayOfWeek.Monday Then
            dtpFrom.Value = dtpFrom.Value.AddDays(-If((dtpFrom.Value.DayOfWeek - 1) > 0, dtpFrom.Value.DayOfWeek - 1, 7 + (dtpFrom.Value.DayOfWeek - 1)))
            Return False
        End If
        If dtpFrom.Value.DayOfWeek = DayOfWeek.Monday Then
            DtpFrom_ValueChanged(Nothing, Nothing)
            Return True
        End If

        Return True
    End Function

    Private Sub RbDates_CheckedChanged(sender As Object, e As EventArgs) Handles rbDates.CheckedChanged
        If sender.checked Then
            dtpTo.Enabled = True
            ' Both handlers are detached so that setting the two dates does not trigger two
            ' reloads. A single DtpFrom_ValueChanged call after reattaching reloads the grid once.
            RemoveHandler dtpFrom.ValueChanged, AddressOf DtpFrom_ValueChanged
            RemoveHandler dtpTo.ValueChanged, AddressOf DtpTo_ValueChanged

            Try
                ' The range starts at the earliest AbDate held. If Absence_ yields no date that
                ' can be assigned, the catch falls back to the server date.
                dtpFrom.Value = (From Absence In Absence_
                                 Select Absence("AbDate")).Min
            Catch ex As Exception
                dtpFrom.Value = GetDateTimeFromSQLServer()
            End Try

            dtpTo.Value = GetDateTimeFromSQLServer()
            AddHandler dtpFrom.ValueChanged, AddressOf DtpFrom_ValueChanged
            AddHandler dtpTo.ValueChanged, AddressOf DtpTo_ValueChanged
            DtpFrom_ValueChanged(Nothing, Nothing)
        Else
            dtpTo.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Future days are pulled back to the server time. That assignment raises this handler again,
    ''' which then takes the Else branch.
    ''' </summary>
    Private Sub DtpTo_ValueChanged(sender As Object, e As EventArgs) Handles dtpTo.ValueChanged
        If dtpTo.Value.ToString("yyyy/MM/dd") > GetDateTimeFromSQLServer().ToString("yyyy/MM/dd") Then
            dtpTo.Value = GetDateTimeFromSQLServer()
            DataGridView1.Focus()
        Else
            ' In week mode dtpTo is disabled, so changes made to it programmatically do not reload
            ' the grid; DtpFrom_ValueChanged does that instead.
            If sender.enabled Then
                If Me.Visible Then
                    LoadDgv()
                End If
            End If

        End If
    End Sub

    Private Sub CmdExport2Excel_Click(sender As Object, e As EventArgs) Handles cmdExport2Excel.Click

        ' Exports the grid as currently shown, including the merged and compacted date columns.
        ExportExcel.ExportDGVtoExcel(DataGridView1)
    End Sub

    Private Sub CmdPrint_Click(sender As Object, e As EventArgs) Handles cmdPrint.Click
        Me.Cursor = Cursors.WaitCursor

        ' Passes the title and grid to the shared print routine through the dgv2Print_Title and
        ' dgv2Print variables, then prints in landscape.
        dgv2Print_Title = "Απουσίες Τμήματος: " & lblClass.Text & " για την περίοδο: " & dtpFrom.Value.ToString("dddd, dd MMM yyyy") & " - " & dtpTo.Value.ToString("dddd, dd MMM yyyy")
        dgv2Print = DataGridView1
        dgvPrint("Landscape")
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Four passes over the date columns (ordinal above 4). Pass 1 accumulates the periods of the
    ''' same day across consecutive cells. Pass 2 blanks every cell except the last of each same-day
    ''' run. Pass 3 shifts non-empty cells left into gaps. Pass 4 drops columns empty in every row.
    ''' For example, Mon p2, Mon p5, Tue p1 becomes Mon "2, 5", Tue "1". The table is changed in
    ''' place and then returned.
    ''' </summary>
    Private Function MakeDatesShowOnce(sqlResult As DataTable)
        For Each r As DataRow In sqlResult.Rows
            Dim newPeriod As String = Nothing
            ' Nothing gives DateTime.MinValue, which no real absence date matches, so the first
            ' date column of each row always starts a new period list.
            Dim previousDate As DateTime = Nothing

            For Each c As DataColumn In sqlResult.Columns

                If c.Ordinal > 4 Then
                    Dim Dt As DateTime

                    Dim qDate = r.Item(c)
                    If Not IsDBNull(qDate) Then
                        Dim StrArr As String() = Split(qDate, vbCrLf)
                        ' The first line is converted to a date using the current culture, the
                        ' same culture that wrote it in LoadDgv.
                        Dt = StrArr(0)
                        ' Only the last character of the period line is read, so the period must
                        ' be a single digit to be read back whole.
                        Dim Prd As Integer = Microsoft.VisualBasic.Right(StrArr(1), 1)

                        ' Same day as the previous column, so this period is appended: "2" then
                        ' "2, 5". The cell is rewritten below with the whole list so far.
                        If Dt.ToString("yyyy/MM/dd") = previousDate.ToString("yyyy/MM/dd") Then
                            newPeriod = newPeriod & ", " & Prd
                        Else
                            newPeriod = Prd
                        End If
                        r.Item(c) = Dt.ToString("dd/MM/yyyy") & vbCrLf & "περ.: " & newPeriod & vbCrLf & Dt.ToString("dddd")
                    End If
                    ' For a DBNull cell Dt is not reassigned. VB keeps a loop-local variable's
                    ' value between iterations, so previousDate stays on the last real date.
                    previousDate = CDate(Dt.ToString("yyyy/MM/dd"))

                End If
            Next c
        Next r

        For Each r As DataRow In sqlResult.Rows
            Dim previousDate As DateTime = Nothing

            For Each c As DataColumn In sqlResult.Columns

                If c.Ordinal > 4 Then
                    Dim Dt As DateTime

                    Dim qDate = r.Item(c)
                    If Not IsDBNull(qDate) Then
                        Dim StrArr As String() = Split(qDate, vbCrLf)
                        Dt = StrArr(0)
                        Dim Prd As Integer = Microsoft.VisualBasic.Right(StrArr(1), 1)

                        If Dt.ToString("yyyy/MM/dd") = previousDate.ToString("yyyy/MM/dd") Then
                            ' Blanks the previous column because this cell already carries that
                            ' day's full period list. The first date column can never match, so
                            ' column 4, the total, is never blanked.
                            r.Item(c.Ordinal - 1) = ""
                        End If
                    End If
                    previousDate = CDate(Dt.ToString("yyyy/MM/dd"))

                End If
            Next c
        Next r

        For Each r As DataRow In sqlResult.Rows

            For Each c As DataColumn In sqlResult.Columns

                If c.Ordinal > 4 Then

                    Dim qDate = r.Item(c)

                    ' DBNull.ToString gives an empty string, so both DBNull and "" count as gaps
                    ' here.
                    If qDate.ToString.Length = 0 Then
                        Dim qRow As DataRow = r, qCol As DataColumn = c
                        ' Pulls the nearest non-empty cell to the right into this gap and clears
                        ' its old place. The later gap it leaves is filled in turn as the loop
                        ' moves right.
                        For columnNo As Integer = c.Ordinal + 1 To sqlResult.Columns.Count - 1
                            If r.Item(columnNo).ToString.Length > 0 Then
                                qRow(qCol) = r.Item(columnNo)
                                r.Item(columnNo) = ""
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next c

        Next r

        ' Indexed by column ordinal: each empty date column records its own ordinal, and every
        ' other entry stays 0. Date ordinals start at 5, so 0 means keep.
        Dim EmptyColumn(sqlResult.Columns.Count - 1) As Integer
        For Each col As DataColumn In sqlResult.Columns
            Dim isEmptyColumn As Boolean = True
            For Each row As DataRow In sqlResult.Rows
                If col.Ordinal > 4 Then
                    Dim qDate = row.Item(col)
                    If qDate.ToString.Length > 0 Then
                        isEmptyColumn = False
                    End If
                End If
            Next
            If col.Ordinal > 4 Then
                If isEmptyColumn Then
                    EmptyColumn(col.Ordinal) = col.Ordinal
                End If

            End If
        Next
        Dim Zero2Shift As Integer = 0
        For Each q As Integer In EmptyColumn
            If q Then
                ' Each removal shifts later ordinals left by one, so the number already removed is
                ' subtracted. For example, if columns 7 and 9 are empty, 7 is removed, then 9 - 1
                ' = 8.
                sqlResult.Columns.RemoveAt(q - Zero2Shift)
                Zero2Shift += 1
            End If
        Next

        Return sqlResult
    End Function

    Private Sub CmdPrev_Click(sender As Object, e As EventArgs) Handles cmdPrev.Click
        ' Moving dtpFrom by a week raises DtpFrom_ValueChanged, which in week mode sets dtpTo and
        ' reloads the grid.
        dtpFrom.Value = dtpFrom.Value.AddDays(-7)
    End Sub

    Private Sub CmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        dtpFrom.Value = dtpFrom.Value.AddDays(7)
    End Sub

    Private Sub CmdCurr_Click(sender As Object, e As EventArgs) Handles cmdCurr.Click
        ' The handler then snaps today's date back to its Monday.
        dtpFrom.Value = GetDateTimeFromSQLServer()
    End Sub

    Private Sub CmdYearTotals_Click(sender As Object, e As EventArgs) Handles cmdYearTotals.Click
        Me.Cursor = Cursors.WaitCursor

        ' If rbDates was not already checked, this raises RbDates_CheckedChanged, which sets the
        ' range from the earliest absence to now and reloads the grid before it is printed.
        rbDates.Checked = True

        PrintYearTotals()

        Me.Cursor = Cursors.Default()

    End Sub

    ''' <summary>
    ''' Draws one page per call: the school header, a title block on page 1 only, then column
    ''' headings and grid rows starting after LastRec. When the next row would cross the bottom
    ''' margin and rows remain, it draws the legend and page number, sets HasMorePages, stores
    ''' LastRec and returns. The next call resumes from there.
    ''' </summary>
    Public Sub PrintDocument2_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Margins
        Dim LeftM As Single = e.MarginBounds.Left

        ' Setup font and position
        Dim FontSize As Integer = 12

        Dim FontFamilyName As String = "Arial"
        Dim fsReg = FontStyle.Regular
        Dim fsBold = FontStyle.Bold
        Dim fsUnder = FontStyle.Bold Or FontStyle.Underline

        Dim BodyFontY As Single = e.MarginBounds.Top

        Dim PageRectangle1 As RectangleF
        Dim XCor As Single = 0

        Dim fontTitle As New Font(FontFamilyName, FontSize, fsBold)
        Dim fontBoldUnder As New Font(FontFamilyName, FontSize + 10, fsUnder)
        Dim fontUnderOnly As New Font(FontFamilyName, FontSize, fsUnder)
        Dim fontBodyNotBold As Font = New Font(FontFamilyName, FontSize, fsReg)
        Dim fontfooter As Font = New Font(FontFamilyName, FontSize - 3, fsReg)
        Dim fontfooterBold As Font = New Font(FontFamilyName, FontSize - 3, fsBold)
        Dim FontBrush As Brush = System.Drawing.Brushes.Black

        Dim NoOfCells As Integer = 1
        Dim StringFormat1 As StringFormat = New StringFormat(StringFormatFlags.LineLimit)
        StringFormat1.Trimming = StringTrimming.EllipsisCharacter
        StringFormat1.LineAlignment = StringAlignment.Center

        ' Print the header
        Dim qSchoolInfo = (From Settings In Settings_ Select New With {.SchoolName = Settings("SchoolName"), .SchoolYear = Settings("SchoolYear")})

        ' Without a Settings_ row nothing is printed and HasMorePages stays false, so the job ends
        ' after this page.
        If qSchoolInfo.Count = 0 Then
            MsgBox("Δεν έχετε καταχωρήσει όνομα σχολείου και σχολική χρονιά." & vbCrLf &
                   "Από τις ρυθμίσεις διαχειριστή ορίστε όνομα σχολείου και σχολική χρονιά και ξαναδοκιμάστε",
                   MsgBoxStyle.Information, "Όνομα Σχολείου και Σχολική χρονιά")
        Else
            StringFormat1.Alignment = StringAlignment.Near
            ' The header line sits 30 units above the top margin, split into two halves: the
            ' school name aligned left and the school year aligned right.
            PageRectangle1 = New RectangleF(LeftM, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString(qSchoolInfo(0).SchoolName, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
            LeftM += PageRectangle1.Width

            StringFormat1.Alignment = StringAlignment.Far
            PageRectangle1 = New RectangleF(LeftM, e.MarginBounds.Top - 30, e.MarginBounds.Width / 2, 22)
            e.Graphics.DrawString("ΣΧΟΛΙΚΗ ΧΡΟΝΙΑ: " & qSchoolInfo(0).SchoolYear, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)

            LeftM = e.MarginBounds.Left
            ' The title, class and period lines appear only on the first page; later pages start
            ' directly with the column headings.
            If PageNo = 1 Then
                StringFormat1.Alignment = StringAlignment.Center
                PageRectangle1 = New RectangleF(LeftM, BodyFontY, e.MarginBounds.Width, 44)
                e.Graphics.DrawString("ΣΥΝΟΛΟ ΑΠΟΥΣΙΩΝ ΠΕΡΙΟΔΟΥ", fontBoldUnder, Brushes.Black, PageRectangle1, StringFormat1)
                BodyFontY += PageRectangle1.Height
                StringFormat1.Alignment = StringAlignment.Near
                PageRectangle1 = New RectangleF(LeftM, BodyFontY, 65, NoOfCells * 22)
                e.Graphics.DrawString("Τμήμα: ", fontBodyNotBold, Brushes.Black, PageRectangle1, StringFormat1)
                LeftM += PageRectangle1.Width

                ' The width runs from the current position to the right margin: MarginBounds.Width
                ' minus the distance already used from the left margin.
                PageRectangle1 = New RectangleF(LeftM, BodyFontY, e.MarginBounds.Width - LeftM + e.MarginBounds.Left, NoOfCells * 22)
                e.Graphics.DrawString(Me.lblClass.Text, fontTitle, Brushes.Black, PageRectangle1, StringFormat1)
                LeftM = e.MarginBounds.Left
                BodyFontY += PageRectangle1.Height

                LeftM = e.MarginBounds.Left
                StringFormat1.Alignment = StringAlignment.Near
                PageRectangle1 = New RectangleF(LeftM, BodyFontY, 100, NoOfCells * 22)
                e.Graphics.DrawString("Περίοδος: ", fontBodyNotBold, Brushes.Black, PageRectangle1, StringFormat1)
                LeftM += PageRectangle1.Width

                PageRectangle1 = New RectangleF(LeftM, BodyFontY, e.MarginBounds.Width - LeftM + e.MarginBounds.Left, NoOfCells * 22)
                e.Graphics.DrawString(dtpFrom.Value.ToString("dddd, dd MMM yyyy") & " - " & dtpTo.Value.ToString("dddd, dd MMM yyyy"), fontTitle, Brushes.Black, PageRectangle1, StringFormat1)
                LeftM = e.MarginBounds.Left
                BodyFontY += PageRectangle1.Height
            End If

            ' Heading cells are grey with white text. Widths of 40, 50, 180, 180 and 200 give a
            ' table 650 units wide, and each data row below uses the same widths.
            StringFormat1.Alignment = StringAlignment.Center
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 40, NoOfCells * 44)
            e.Graphics.FillRectangle(Brushes.Gray, PageRectangle1)
            e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
            StringFormat1.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Α/Α", fontTitle, Brushes.White, PageRectangle1, StringFormat1)
            StringFormat1.Alignment = StringAlignment.Center

            ' Print AM
            LeftM += PageRectangle1.Width
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 50, NoOfCells * 44)
            e.Graphics.FillRectangle(Brushes.Gray, PageRectangle1)
            e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
            StringFormat1.Alignment = StringAlignment.Center
            e.Graphics.DrawString("ΑΜ", fontTitle, Brushes.White, PageRectangle1, StringFormat1)
            StringFormat1.Alignment = StringAlignment.Center

            ' Print επώνυμο
            LeftM += PageRectangle1.Width
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 180, NoOfCells * 44)
            e.Graphics.FillRectangle(Brushes.Gray, PageRectangle1)
            e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
            StringFormat1.Alignment = StringAlignment.Center
            e.Graphics.DrawString("Επώνυμο", fontTitle, Brushes.White, PageRectangle1, StringFormat1)
            StringFormat1.Alignment = StringAlignment.Center

            ' Print όνομα
            LeftM += PageRectangle1.Width
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 180, NoOfCells * 44)
            e.Graphics.FillRectangle(Brushes.Gray, PageRectangle1)
            e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
            e.Graphics.DrawString("Όνομα", fontTitle, Brushes.White, PageRectangle1, StringFormat1)

            ' Print σύνολο απουσιών
            LeftM += PageRectangle1.Width
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 200, NoOfCells * 44)
            e.Graphics.FillRectangle(Brushes.Gray, PageRectangle1)
            e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
            e.Graphics.DrawString("Σύνολο Απουσιών Περιόδου", fontTitle, Brushes.White, PageRectangle1, StringFormat1)
            LeftM = e.MarginBounds.Left

            ' This rectangle is used only for its 44-unit height, to move the first data row below
            ' the headings.
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 30, NoOfCells * 44)
            BodyFontY += PageRectangle1.Height

            Dim currRecord As Integer = 0
            For Each objRow As DataGridViewRow In DataGridView1.Rows
                currRecord += 1

                ' Rows up to LastRec were printed on earlier pages. currRecord still counts them
                ' so numbering continues: with LastRec 30, the next page starts at row 31,
                ' numbered 31.
                If LastRec < currRecord Then

                    ' Γραμμες πινακα
                    StringFormat1.Alignment = StringAlignment.Center
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 40, NoOfCells * 22)
                    e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)

                    ' Print αριθμός μαθητή
                    e.Graphics.DrawString(currRecord, fontBodyNotBold, Brushes.Black, PageRectangle1, StringFormat1)
                    StringFormat1.Alignment = StringAlignment.Center
                    LeftM += PageRectangle1.Width

                    ' Print ΑΜ
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 50, NoOfCells * 22)
                    e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
                    e.Graphics.DrawString(objRow.Cells("AM").Value, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    StringFormat1.Alignment = StringAlignment.Near
                    LeftM += PageRectangle1.Width

                    ' Print επώνυμου
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 180, NoOfCells * 22)
                    e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
                    e.Graphics.DrawString(objRow.Cells("Επίθετο").Value, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    StringFormat1.Alignment = StringAlignment.Near
                    LeftM += PageRectangle1.Width

                    ' Print Ονόματος
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 180, NoOfCells * 22)
                    e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)
                    e.Graphics.DrawString(objRow.Cells("Όνομα").Value, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    StringFormat1.Alignment = StringAlignment.Near
                    LeftM += PageRectangle1.Width

                    ' Print Σύνολο Απουσιών
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 200, NoOfCells * 22)
                    e.Graphics.DrawRectangle(Pens.Black, PageRectangle1.Left, PageRectangle1.Top, PageRectangle1.Width, PageRectangle1.Height)

                    ' The multi-line total cell is flattened by removing its line breaks, so "ΣΑ:
                    ' 5" and " ΚΑΟ: 2" print as "ΣΑ: 5 ΚΑΟ: 2" on one row.
                    e.Graphics.DrawString(If(Not IsDBNull(objRow.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value),
                                             Replace(objRow.Cells("Σύνολο" & vbCrLf & "Απουσιών").Value, vbCrLf, ""), ""),
                                                   fontfooter, Brushes.Black, PageRectangle1, StringFormat1)


                    StringFormat1.Alignment = StringAlignment.Center
                    LeftM = e.MarginBounds.Left
                    BodyFontY += PageRectangle1.Height
                End If

                ' Checked after every row. If another row of the same height would pass the bottom
                ' margin and this is not the last grid row, the page is closed here.
                If BodyFontY + PageRectangle1.Height > e.MarginBounds.Bottom And objRow.Index < (DataGridView1.RowCount - 1) Then
                    ' Print an explanation of letters
                    BodyFontY += PageRectangle1.Height
                    LeftM = e.MarginBounds.Left
                    StringFormat1.Alignment = StringAlignment.Near
                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 210, NoOfCells * 22)
                    e.Graphics.DrawString("* ΣΑ: Άθροισμα Απουσιών και ΚΑΟ.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    LeftM += PageRectangle1.Width

                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 220, NoOfCells * 22)
                    e.Graphics.DrawString("ΚΑΟ: Καθυστερήσεις Άνω του Ορίου.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    LeftM += PageRectangle1.Width

                    PageRectangle1 = New RectangleF(LeftM, BodyFontY, 230, NoOfCells * 22)
                    e.Graphics.DrawString("ΚΚΟ: Καθυστερήσεις Κάτω του Ορίου.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)

                    ' Print Page number at bottom
                    StringFormat1.Alignment = StringAlignment.Far
                    ' The page number goes at the bottom right, 40 units above the page edge,
                    ' outside the bottom margin.
                    PageRectangle1 = New RectangleF(e.MarginBounds.Right - 40, e.PageBounds.Bottom - 40, 40, NoOfCells * 22)
                    e.Graphics.DrawString(PageNo, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
                    e.HasMorePages = True
                    PageNo += 1
                    ' Saving the last printed row makes the next PrintPage call skip everything up
                    ' to and including it.
                    LastRec = currRecord
                    DisposeAll(fontTitle, fontBoldUnder, fontUnderOnly, fontBodyNotBold, fontfooter, fontfooterBold, StringFormat1)
                    Exit Sub
                End If
            Next

            ' The last page gets the legend one row below the table and its page number.
            ' HasMorePages is left false, so the job ends.
            BodyFontY += PageRectangle1.Height
            LeftM = e.MarginBounds.Left
            StringFormat1.Alignment = StringAlignment.Near
            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 210, NoOfCells * 22)
            e.Graphics.DrawString("* ΣΑ: Άθροισμα Απουσιών και ΚΑΟ.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
            LeftM += PageRectangle1.Width

            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 220, NoOfCells * 22)
            e.Graphics.DrawString("ΚΑΟ: Καθυστερήσεις Άνω του Ορίου.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
            LeftM += PageRectangle1.Width

            PageRectangle1 = New RectangleF(LeftM, BodyFontY, 230, NoOfCells * 22)
            e.Graphics.DrawString("ΚΚΟ: Καθυστερήσεις Κάτω του Ορίου.", fontfooter, Brushes.Black, PageRectangle1, StringFormat1)

            ' Print Page number at bottom
            StringFormat1.Alignment = StringAlignment.Far
            PageRectangle1 = New RectangleF(e.MarginBounds.Right - 40, e.PageBounds.Bottom - 40, 40, NoOfCells * 22)
            e.Graphics.DrawString(PageNo, fontfooter, Brushes.Black, PageRectangle1, StringFormat1)
        End If
        DisposeAll(fontTitle, fontBoldUnder, fontUnderOnly, fontBodyNotBold, fontfooter, fontfooterBold, StringFormat1)
    End Sub

    ''' <summary>
    ''' Prints the current grid. Paging state is reset, A4 is selected if the printer lists it, and
    ''' margins are set in hundredths of an inch. Confirming the print dialog prints directly; any
    ''' other result opens a preview instead.
    ''' </summary>
    Public Sub PrintYearTotals()
        PageNo = 1
        LastRec = 0
        Dim docMain As New Drawing.Printing.PrintDocument
        AddHandler docMain.PrintPage, AddressOf PrintDocument2_PrintPage
        ' BeginPrint resets the paging state at the start of every run, because a preview renders
        ' the pages and printing from it runs them again.
        AddHandler docMain.BeginPrint, AddressOf DocMain_BeginPrint

        Dim dlgMainPrint As New PrintDialog()
        Dim resultPrinter As DialogResult
        ' Stops at the first A4 entry; if none is listed, the printer's default paper size stays
        ' in use.
        For ididx As Integer = 0 To docMain.DefaultPageSettings.PrinterSettings.PaperSizes.Count - 1
            If docMain.DefaultPageSettings.PrinterSettings.PaperSizes(ididx).Kind = Drawing.Printing.PaperKind.A4 Then
                docMain.DefaultPageSettings.PaperSize = docMain.DefaultPageSettings.PrinterSettings.PaperSizes(ididx)
                Exit For
            End If
        Next
        docMain.DefaultPageSettings.Margins.Left = 45
        docMain.DefaultPageSettings.Margins.Right = 45
        docMain.DefaultPageSettings.Margins.Top = 50
        docMain.DefaultPageSettings.Margins.Bottom = 50

        dlgMainPrint.Document = docMain
        resultPrinter = dlgMainPrint.ShowDialog()
        If resultPrinter = System.Windows.Forms.DialogResult.OK Then
            docMain.Print()
        Else
            Dim dlgPre As New PrintPreviewDialog()
            dlgPre.Document = docMain
            dlgPre.ShowDialog()
            dlgPre.Dispose()
        End If
        dlgMainPrint.Dispose()
        docMain.Dispose()

    End Sub

    ''' <summary>
    ''' Without this reset, a second run would start from the PageNo and LastRec left by the
    ''' previous run and skip rows already printed.
    ''' </summary>
    Private Sub DocMain_BeginPrint(sender As Object, e As Drawing.Printing.PrintEventArgs)
        PageNo = 1
        LastRec = 0
    End Sub
End Class
