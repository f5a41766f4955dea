''' <summary>
''' A fault-report window that loads problem reports through a stored procedure and splits them into
''' three grids: reports by the current teacher, reports assigned to them, and reports assigned to
''' others. The last two appear only when the teacher holds an approved type-8 entry in
''' tblExtraDuties. LoadStartScreen also builds a per-teacher statistics table and calls
''' LoadManHours for time totals and a chronological listing. Every reload rebinds the grids.
''' Because of that, the double-click and delete handlers save the sort column, sort order and
''' current ID first, then restore them afterwards, and SetColours is re-run after reloads, sorts
''' and tab clicks.
''' </summary>
Public Class frmFaultReport_OpenPrint
    Private Sub frmFaultReport_OpenPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadStartScreen()
    End Sub

    ''' <summary>
    ''' Rebuilds every grid and label from the database. The chkShowOnlyPending checkbox chooses
    ''' between the two stored procedures, and both are passed the escaped GUID setting and -1.
    ''' </summary>
    Private Sub LoadStartScreen()
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String = "EXECUTE LoadPCProblem N'" & Replace(My.Settings.xGUID, "'", "''") & "', " & -1
        If chkShowOnlyPending.Checked = True Then
            sql = "EXECUTE LoadPCProblemPending N'" & Replace(My.Settings.xGUID, "'", "''") & "', " & -1
        End If
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        ' The sort is inside Try so that a missing "Ημ. Αναφοράς" column does not stop the load.
        Try
            dt.DefaultView.Sort = "Ημ. Αναφοράς DESC"
        Catch ex As Exception
        End Try
        Dim rowFilter As String = "Καθηγητής='" + Replace(TeacherName, "'", "''") + "'"
        Dim filtered As DataTable = Nothing
        ' CopyToDataTable throws InvalidOperationException when Select matches no rows. The empty
        ' Catch leaves filtered as Nothing, so the grid is cleared and the column hiding below is
        ' skipped.
        Try
            filtered = dt.[Select](rowFilter).CopyToDataTable()
        Catch ex As Exception
        End Try
        dgvFaultReports_My.DataSource = filtered
        If Not IsNothing(dgvFaultReports_My.DataSource) Then
            dgvFaultReports_My.Columns("ID").Visible = False
            dgvFaultReports_My.Columns("Τύπος Συσκευής").Visible = False
            dgvFaultReports_My.Columns("Πρόβλημα").Visible = False
        End If

        ' An approved tblExtraDuties row with dtType=8 for this teacher decides whether the second
        ' and third grids are filled or their tabs are removed.
        sql = "SELECT * FROM tblExtraDuties WHERE dtApproved=1 AND dtType=8 AND dtTeacherName='" & Replace(TeacherName, "'", "''") & "'"
        Dim dt2 As DataTable = RunSqlAccessR(sql, -10, 0)
        If dt2.Rows.Count > 0 Then
            rowFilter = "[Υπεύθυνος Καθηγητής]='" + Replace(TeacherName, "'", "''") + "'"
            Dim filtered2 As DataTable = Nothing
            Try
                filtered2 = dt.[Select](rowFilter).CopyToDataTable()
            Catch ex As Exception
            End Try
            dgvFaultReports_Me.DataSource = filtered2
            If Not IsNothing(dgvFaultReports_Me.DataSource) Then
                dgvFaultReports_Me.Columns("ID").Visible = False
                dgvFaultReports_Me.Columns("Τύπος Συσκευής").Visible = False
                dgvFaultReports_Me.Columns("Πρόβλημα").Visible = False
            End If
            ' Takes every row whose "Υπεύθυνος Καθηγητής" differs from the teacher, so the Me and
            ' Others grids split dt between them.
            rowFilter = "[Υπεύθυνος Καθηγητής]<>'" + Replace(TeacherName, "'", "''") + "'"
            Dim filtered3 As DataTable = Nothing
            Try
                filtered3 = dt.[Select](rowFilter).CopyToDataTable()
            Catch ex As Exception
            End Try
            dgvFaultReports_Others.DataSource = filtered3
            If Not IsNothing(dgvFaultReports_Others.DataSource) Then
                dgvFaultReports_Others.Columns("ID").Visible = False
                dgvFaultReports_Others.Columns("Τύπος Συσκευής").Visible = False
                dgvFaultReports_Others.Columns("Πρόβλημα").Visible = False
            End If
        Else
            ' Removes every tab after the first, leaving only the teacher's own reports. The
            ' delete button is hidden too, because btnDelete_Click reads TabPages.Item(1) and
            ' Item(2).
            Do While TabControl1.TabCount > 1
                TabControl1.TabPages.Remove(TabControl1.TabPages.Item(1))
            Loop
            btnDelete.Visible = False
        End If


        ' SetColours reads the "Παραλήφθηκε" and "Ολοκληρώθηκε" cells of each row. A grid bound to
        ' Nothing has no rows, so nothing is read from it.
        SetColours(dgvFaultReports_Me)
        SetColours(dgvFaultReports_My)
        SetColours(dgvFaultReports_Others)

        sql = "SELECT DISTINCT(dtTeacherName) FROM tblExtraDuties WHERE dtType=8 and dtApproved=1"
        dt = RunSqlAccessR(sql, -10, 0)
        ' One statistics row is produced for each distinct teacher in this list. A teacher with no
        ' solved problems still gets a row, showing zeros.
        Dim teacherlist As List(Of Object) = dt.AsEnumerable().[Select](Function(sqlres) sqlres.Item("dtTeacherName")).Distinct().ToList()

        sql = "SELECT [tblPCProblems].*, tblPCProblems_Solution.*, CAST([TimeSpent] AS time(0)) AS TimeSpentFormatted FROM tblPCProblems join tblPCProblems_Solution on tblPCProblems_ReportedProblemID=PCProblemsID"
        dt = RunSqlAccessR(sql, -10, 0)
        ' Counts distinct problem IDs among finished rows, so a problem with several solution rows
        ' is counted once. The label text it sets is reused below as the divisor for each
        ' teacher's percentage.
        Dim filTot = dt.AsEnumerable().Where(Function(sqlres) sqlres.Item("MarkedAsFinished")).[Select](Function(sqlres) sqlres.Item("PCProblemsID")).Distinct()
        lblTotProblemsSolved.Text = filTot.Count()


        Dim timefil = dt.AsEnumerable().Where(Function(sqlres) sqlres.Item("MarkedAsFinished")).[Select](Function(sqlres) sqlres.Item("TimeSpentFormatted"))
        Dim parts As String()
        Dim currentMin As Integer = 0
        ' Sums whole minutes over all finished solutions, with seconds truncated per entry. For
        ' example, "01:30:45" adds 60 + 30 + 45\60 = 90. The string parts are converted to numbers
        ' implicitly.
        For Each line As Object In timefil
            parts = Split(Convert.ToString(line), ":")
            If parts.Length = 3 Then
                currentMin += parts(0) * 60 + parts(1) + parts(2) \ 60
            End If
        Next
        Dim dtAnal As New DataTable
        dtAnal.Columns.Add("Όνομα Καθηγητή", Type.GetType("System.String"))
        dtAnal.Columns.Add("Προβλήματα που έλυσε", Type.GetType("System.String"))
        dtAnal.Columns.Add("Ποσοστό προβλημάτων που έλυσε", Type.GetType("System.String"))
        dtAnal.Columns.Add("Χρόνος που χρειάστηκε", Type.GetType("System.String"))
        dtAnal.Columns.Add("Ποσοστό συνολικού χρόνου", Type.GetType("System.String"))
        dtAnal.Columns.Add("Χρόνος σε περιόδους", Type.GetType("System.String"))
        dtAnal.Columns.Add("Χρόνος σε περιόδους ανά εβδομάδα", Type.GetType("System.String"))
        For Each teacher In teacherlist
            Dim dr As DataRow = dtAnal.NewRow()
            dr.Item("Όνομα Καθηγητή") = teacher

            ' The solved count is matched on MarkedAsFinishedTeacherName, while the time figures
            ' below are matched on RespondedTeacherName.
            Dim fil As System.Collections.Generic.IEnumerable(Of Object) = dt.AsEnumerable().Where(Function(sqlres) sqlres.Item("MarkedAsFinished") And sqlres.Item("MarkedAsFinishedTeacherName") = teacher).[Select](Function(sqlres) sqlres.Item("PCProblemsID")).Distinct()
            dr.Item("Προβλήματα που έλυσε") = fil.Count
            ' For example, 3 of 8 solved gives Int(3 / 8 * 100) = 37%. The If guards against
            ' division by zero when nothing is finished.
            dr.Item("Ποσοστό προβλημάτων που έλυσε") = If(filTot.Count() = 0, 0, Int((fil.Count / lblTotProblemsSolved.Text) * 100)) & "%"

            Dim timefilTeach = dt.AsEnumerable().Where(Function(sqlres) sqlres.Item("MarkedAsFinished") And sqlres.Item("RespondedTeacherName") = teacher).[Select](Function(sqlres) sqlres.Item("TimeSpentFormatted"))
            Dim currentMinHr As Integer = 0
            Dim reshr As String = ""
            Dim currentMinMin As Integer = 0
            Dim resmin As String = ""
            Dim currentMinMax As Integer = 0
            Dim resmax As String = ""
            Dim teacherMin As Integer = 0
            ' Two running totals are kept here. teacherMin truncates each entry's seconds, exactly
            ' like currentMin, so the two can be compared as a percentage. The hour, minute and
            ' second totals carry the overflow of seconds into minutes and minutes into hours.
            ' Example for "00:40:50" then "00:30:20": seconds 70 become 1 minute 10 seconds,
            ' minutes 71 become 1 hour 11 minutes, so the display is "01:11:10" while teacherMin =
            ' 70.
            For Each line As Object In timefilTeach
                parts = Split(Convert.ToString(line), ":")
                If parts.Length = 3 Then
                    teacherMin += parts(0) * 60 + parts(1) + parts(2) \ 60
                    currentMinHr += parts(0)
                    currentMinMin += parts(1)
                    currentMinMax += parts(2)
                    currentMinMin = currentMinMin + currentMinMax \ 60
                    currentMinMax = currentMinMax Mod 60

                    currentMinHr = currentMinHr + currentMinMin \ 60
                    currentMinMin = currentMinMin Mod 60
                End If
            Next
            ' Each part is padded to two digits. Hours of 100 or more simply print with more
            ' digits.
            If currentMinHr < 10 Then
                reshr = 0 & currentMinHr
            Else
                reshr = currentMinHr
            End If

            If currentMinMin < 10 Then
                resmin &= ":0" & currentMinMin
            Else
                resmin &= ":" & currentMinMin
            End If
            If currentMinMax < 10 Then
                resmax &= ":0" & currentMinMax
            Else
                resmax &= ":" & currentMinMax
            End If
            dr.Item("Χρόνος που χρειάστηκε") = reshr & resmin & resmax

            dr.Item("Ποσοστό συνολικού χρόνου") = If(currentMin = 0, 0, Int((teacherMin / currentMin) * 100)) & "%"
            ' A period is 45 minutes, and integer division drops the remainder. For example, 70
            ' minutes gives 1 period.
            dr.Item("Χρόνος σε περιόδους") = teacherMin \ 45

            ' Only the first four characters of the first SchoolYear value are used, as the start
            ' year. The week count runs from 11 September of that year to the server's current
            ' time, with weeks starting on Sunday.
            Dim schoolYears = Settings_.AsEnumerable().[Select](Function(Settings) Settings.Item("SchoolYear"))
            Dim schoolStartYear As String = Strings.Left(schoolYears.ElementAtOrDefault(0), 4)
            Dim totweeks As Integer = DateDiff(DateInterval.WeekOfYear, CDate(schoolStartYear & "/9/11"), GetDateTimeFromSQLServer(), vbSunday, vbFirstJan1)
            ' A zero week count means the date is still in the first week, so the per-week figure
            ' is set to 0 instead of dividing by zero.
            If totweeks = 0 Then
                dr.Item("Χρόνος σε περιόδους ανά εβδομάδα") = 0
            Else
                ' For example, 900 minutes gives 20 periods, and over 10 weeks that is 2 periods
                ' per week.
                dr.Item("Χρόνος σε περιόδους ανά εβδομάδα") = teacherMin \ 45 \ totweeks
            End If

            dtAnal.Rows.Add(dr)
        Next
        dgvAnalysis.DataSource = dtAnal

        LoadManHours()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills lblTotHours, lblTotPer and dgvManHours from all solved problems, whether finished or
    ''' not. The totals are computed in SQL as seconds. The inner query builds the converted
    ''' TimeSpent that the outer SUM reads.
    ''' </summary>
    Private Sub LoadManHours()
        Dim sql As String = "SELECT
	   SUM(DATEDIFF(SECOND, '00:00:00', CONVERT(datetime2, TimeSpent, 1))) AS TotSec
	   FROM(
SELECT
     [ReportedProblem]
      ,[ReportedProblemDescription]
	  ,[ReportingTeacherName]
	  ,[ReportingTeacherSpecialty]
	  ,convert(varchar, [ReportDate], 111) AS ReportDate
	  ,convert(varchar, [SolvedDate], 111) AS SolvedDate
	   ,[RespondedTeacherName]
	   ,convert(varchar, CONVERT(datetime2, [TimeSpent], 1), 8) AS TimeSpent


  FROM [tblPCProblems_Solution]
  JOIN [tblPCProblems] ON [tblPCProblems_ReportedProblemID]=[PCProblemsID]) AS Set1"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)

        Dim totSec As Integer = 0
        ' SUM returns NULL when there are no rows, so totSec stays 0 and both labels show zero.
        If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("TotSec")) Then
            totSec = dt.Rows(0)("TotSec")
        End If
        ' For example, totSec 5430 gives 1 hour and 1830 \ 60 = 30 minutes, so "01:30". The
        ' leftover seconds are dropped.
        Dim totHr As Integer = totSec \ 3600
        Dim totmodMin As Integer = totSec Mod 3600
        Dim totMin As Integer = totmodMin \ 60
        lblTotHours.Text = If(totHr < 10, "0", "") & totHr & ":" & If(totMin < 10, "0", "") & totMin

        ' Periods are computed from the full minute count, not from the hour:minute split. 90
        ' minutes gives 2 periods.
        totMin = totSec \ 60
        Dim totper As Integer = totMin \ 45
        lblTotPer.Text = totper

        ' Lists each solution in ReportDate order with a running number. The problem's description
        ' is used when it is present. When the description is an empty string, the name from
        ' tblPCProblems_ReportedProblem is used instead.
        sql = "SELECT
ROW_NUMBER() OVER(ORDER BY ReportDate ASC) AS [A/A],
CASE
    WHEN ReportedProblemDescription='' THEN [tblPCProblems_ReportedProblem].ReportedProblem
    
    ELSE [ReportedProblemDescription]
END AS [ΠΕΡΙΓΡΑΦΗ ΠΡΟΒΛΗΜΑΤΟΣ]
	  ,[ReportingTeacherName] AS [ΟΝΟΜΑ ΚΑΘΗΓΗΤΗ]
	  ,[ReportingTeacherSpecialty] AS ΕΙΔΙΚΟΤΗΤΑ
	  ,convert(varchar, [ReportDate], 111) AS [ΗΜΕΡΟΜΗΝΙΑ ΑΝΑΦΟΡΑΣ] 
	  ,convert(varchar, [SolvedDate], 111) AS [ΗΜΕΡΟΜΗΝΙΑ ΕΠΙΛΥΣΗΣ]
	   ,[RespondedTeacherName] AS ΑΠΟ
	   ,LTRIM(DATEDIFF(MINUTE, 0, TimeSpent)) AS ΛΕΠΤΑ

  FROM [tblPCProblems_Solution]
  JOIN [tblPCProblems] ON [tblPCProblems_ReportedProblemID]=[PCProblemsID]
JOIN tblPCProblems_ReportedProblem ON tblPCProblems_ReportedProblem.tblPCProblems_ReportedProblemID=[tblPCProblems].ReportedProblem
  ORDER BY ReportDate"
        dt = RunSqlAccessR(sql, -10, 0)
        dgvManHours.DataSource = dt
    End Sub


    ''' <summary>
    ''' Shared by all three report grids, with sender as the grid that was clicked. The ID, sort
    ''' column and sort order are captured before the form opens, because LoadStartScreen rebinds
    ''' the grid and its columns afterwards.
    ''' </summary>
    Private Sub dgvFaultReports_My_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFaultReports_My.CellDoubleClick, dgvFaultReports_Others.CellDoubleClick, dgvFaultReports_Me.CellDoubleClick
        Me.Cursor = Cursors.WaitCursor
        Dim faulty As New FrmFaultReport
        Dim cur As Object = sender.CurrentRow.Cells("ID").Value
        Dim sortedcol As Object = sender.SortedColumn
        Dim so As Object = sender.SortOrder
        faulty._PCProblemsID = sender.CurrentRow.Cells("ID").Value
        faulty.ShowDialog()
        faulty.Dispose()
        ' Opening a report from the Me or Others grid marks it as seen when "Παραλήφθηκε" is
        ' false. CurrentRow still belongs to the old binding here, since the reload happens later.
        If sender.Name <> "dgvFaultReports_My" And Not sender.CurrentRow.Cells("Παραλήφθηκε").Value Then
            Dim sql As String
            sql = "UPDATE tblPCProblems SET SeenDate='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', SeenByTeacher=1, SeenByTeacherTeacherName='" & Replace(TeacherName, "'", "''") & "' WHERE PCProblemsID=" & sender.CurrentRow.Cells("ID").Value
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        End If
        ' A teacher opening their own report marks it as seen only if they also hold the approved
        ' type-8 duty.
        If sender.Name = "dgvFaultReports_My" And Not sender.CurrentRow.Cells("Παραλήφθηκε").Value Then
            Dim sql As String = "SELECT COUNT(*) AS cnt FROM tblExtraDuties WHERE dtTeacherName='" & Replace(TeacherName, "'", "''") & "' and dtType=8 and dtApproved=1"
            Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
            If dt.Rows(0).Item("cnt") > 0 Then
                sql = "UPDATE tblPCProblems SET SeenDate='" & GetDateTimeFromSQLServer.ToString("yyyy/MM/dd HH:mm:ss") & "', SeenByTeacher=1, SeenByTeacherTeacherName='" & Replace(TeacherName, "'", "''") & "' WHERE PCProblemsID=" & sender.CurrentRow.Cells("ID").Value
                dt = RunSqlAccessR(sql, -10, 0)
            End If
        End If
        LoadStartScreen()
        If Not IsNothing(sortedcol) Then
            ' The saved column belongs to the previous binding. A column with the same name is
            ' looked up in the rebound grid. If none is found, Contains fails and no sort is
            ' applied.
            For Each column As DataGridViewColumn In sender.Columns
                If column.Name = sortedcol.Name Then
                    sortedcol = column
                    Exit For
                End If
            Next

            Dim sortord As System.ComponentModel.ListSortDirection
            If so = SortOrder.Ascending Then
                sortord = System.ComponentModel.ListSortDirection.Ascending
            Else
                sortord = System.ComponentModel.ListSortDirection.Descending
            End If
            If sender.Columns.Contains(sortedcol) Then sender.Sort(sortedcol, sortord)
        End If

        With CType(sender, DataGridView)
            ' Reselects the row with the previously opened ID. If that row is gone, for example
            ' after filtering to pending, the selection stays where the rebind left it.
            For Each row As DataGridViewRow In .Rows
                If row.Cells("ID").Value = cur Then
                    .CurrentCell = row.Cells("Καθηγητής")
                    Exit For
                End If
            Next
        End With
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Colours a whole row: red by default, orange when "Παραλήφθηκε" is true, green when
    ''' "Ολοκληρώθηκε" is true. The later checks overwrite the earlier ones, so green wins when both
    ''' are set.
    ''' </summary>
    Private Sub SetColours(dgv As DataGridView)
        For Each row As DataGridViewRow In dgv.Rows
            For Each cell As DataGridViewCell In row.Cells
                cell.Style.BackColor = Color.Red
            Next

            If row.Cells("Παραλήφθηκε").Value Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Orange
                Next
            End If

            If row.Cells("Ολοκληρώθηκε").Value Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.BackColor = Color.Green
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Colours are re-applied to all three grids after any one of them is sorted.
    ''' </summary>
    Private Sub dgvFaultReports_Sorted(ByVal sender As Object, e As EventArgs) Handles dgvFaultReports_My.Sorted, dgvFaultReports_Others.Sorted, dgvFaultReports_Me.Sorted
        SetColours(dgvFaultReports_Me)
        SetColours(dgvFaultReports_My)
        SetColours(dgvFaultReports_Others)
    End Sub

    Private Sub chkShowOnlyPending_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowOnlyPending.CheckedChanged
        LoadStartScreen()
    End Sub

    Private Sub TabControl1_Click(sender As Object, e As EventArgs) Handles TabControl1.Click
        SetColours(dgvFaultReports_Me)
        SetColours(dgvFaultReports_My)
        SetColours(dgvFaultReports_Others)
    End Sub

    ''' <summary>
    ''' Uses the selected tab's position to pick the grid and the ID to delete. With no current row,
    ''' a message is shown and nothing is deleted. The Case expressions are evaluated in order, so
    ''' Item(1) and Item(2) are only read when the first tab is not selected.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Dim cur As Integer = 0
        Dim tosort As DataGridView = Nothing
        Select Case TabControl1.SelectedTab.Name
            Case TabControl1.TabPages.Item(0).Name
                If Not IsNothing(dgvFaultReports_My.CurrentRow) Then
                    cur = dgvFaultReports_My.CurrentRow.Cells("ID").Value
                    tosort = dgvFaultReports_My
                Else
                    MsgBox("Δεν έχετε επιλέξει αναφορά για διαγραφή." & vbNewLine &
                                            "Η Διαγραφή δεν μπορεί να προχωρήσει.",
                                             MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Αδύνατι διαγραφή")
                    Exit Sub
                End If
            Case TabControl1.TabPages.Item(1).Name
                If Not IsNothing(dgvFaultReports_Me.CurrentRow) Then
                    cur = dgvFaultReports_Me.CurrentRow.Cells("ID").Value
                    tosort = dgvFaultReports_Me
                Else
                    MsgBox("Δεν έχετε επιλέξει αναφορά για διαγραφή." & vbNewLine &
                                            "Η Διαγραφή δεν μπορεί να προχωρήσει.",
                                             MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Αδύνατι διαγραφή")
                    Exit Sub
                End If
            Case TabControl1.TabPages.Item(2).Name
                If Not IsNothing(dgvFaultReports_Others.CurrentRow) Then
                    cur = dgvFaultReports_Others.CurrentRow.Cells("ID").Value
                    tosort = dgvFaultReports_Others
                Else
                    MsgBox("Δεν έχετε επιλέξει αναφορά για διαγραφή." & vbNewLine &
                                            "Η Διαγραφή δεν μπορεί να προχωρήσει.",
                                             MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Αδύνατι διαγραφή")
                    Exit Sub
                End If
        End Select

        Dim answer = MsgBox("Σίγουρα θέλετε να διαγράψετε την επιλεγμένη αναφορά;" & vbNewLine &
                         "Αν διαγραφεί η αναφορά δεν μποροεί να ανακτηθεί.",
                         MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Διαγραφή αναφοράς")

        If answer = MsgBoxResult.Yes Then
            Dim sortedcol As DataGridViewColumn = tosort.SortedColumn
            Dim so As SortOrder = tosort.SortOrder
            ' Deletes the report and then its solution rows by the same ID. The grids are then
            ' reloaded and the saved sort is restored by column name, as in the double-click
            ' handler.
            Dim deleteReportSql As String = "DELETE FROM tblPCProblems WHERE PCProblemsID = " & cur
            RunSqlAccessR(deleteReportSql, -10, 0)
            Dim deleteSolutionsSql As String = "DELETE FROM tblPCProblems_Solution WHERE tblPCProblems_ReportedProblemID = " & cur
            RunSqlAccessR(deleteSolutionsSql, -10, 0)
            LoadStartScreen()
            MsgBox("Οι αναφορά έχει διαγραφεί με επιτυχία.",
                                             MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Διαγραφή αναφοράς")
            If Not IsNothing(sortedcol) Then
                For Each column As DataGridViewColumn In tosort.Columns
                    If column.Name = sortedcol.Name Then
                        sortedcol = column
                        Exit For
                    End If
                Next

                Dim sortord As System.ComponentModel.ListSortDirection
                If so = SortOrder.Ascending Then
                    sortord = System.ComponentModel.ListSortDirection.Ascending
                Else
                    sortord = System.ComponentModel.ListSortDirection.Descending
                End If
                If tosort.Columns.Contains(sortedcol) Then tosort.Sort(sortedcol, sortord)
            End If

        Else
            MsgBox("Η διαγραφή ακυρώθηκε.",
                                             MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Διαγραφή αναφοράς")
        End If

    End Sub

    ''' <summary>
    ''' Hides the pending filter and the delete button while TabPage4 or TabPage5 is visible, and
    ''' shows them again otherwise.
    ''' </summary>
    Private Sub TabPage45_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage5.VisibleChanged, TabPage4.VisibleChanged
        chkShowOnlyPending.Visible = Not (TabPage4.Visible Or TabPage5.Visible)
        btnDelete.Visible = Not (TabPage4.Visible Or TabPage5.Visible)
    End Sub
End Class
