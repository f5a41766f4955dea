' Colours three linked grids green or red: classes, the students of the selected class, and that
' student's offence records. The colour depends on whether the offence records have Absence_Delay
' entries and on their punishment text. The lower grids are reloaded as the selection moves down
' the chain. Selecting a class fills dgvStudents and tries to restore the student held in the
' form's StudentID field; selecting a student fills dgvPunishments and refreshes the week view.
' Every query counts only records with ofPun_SavedTemp=0. Around each programmatic rebind, the
' SelectionChanged handlers of dgvStudents and dgvPunishments are detached so that the rebind does
' not fire them.
Partial Public Class frmOffence_Assign
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A class row turns green at its first offence record. It turns red at the first record that
    ''' meets two conditions: the record's student has no Absence_Delay row, and its punishment text
    ''' passes the phrase test. Turning red ends that class's scan. A class with no saved records
    ''' keeps its current colour. Each class costs two queries plus one per unmatched record.
    ''' </summary>
    Private Sub SetColorsToClasses()
        Dim results As DataTable
        Dim sql As String
        For Each dRow As DataGridViewRow In dgvClasses.Rows
            Dim cClass As String = dRow.Cells("Τμήμα").Value
            ' Doubling single quotes lets a name such as O'X sit inside the quoted literal of both
            ' queries below.
            cClass = Replace(cClass, "'", "''")
            sql = "SELECT [tblOffences_StudentsID]
,ofStudentID
   
  FROM [tblOffences_Students]
  WHERE ofStudentID IN (SELECT [StudentID]
      
  FROM [Students]
  WHERE Class='" & cClass & "') AND ofPun_SavedTemp=0"
            ' One row per saved offence record of any student in this class.
            Dim tblOffences As DataTable = RunSqlAccessR(sql, -10, 0)
            ' The same record set joined to Absence_Delay on both student and record ID, giving
            ' the records that already have absence entries.
            sql = "SELECT DISTINCT [StudentID]
     
      ,[Absence_Delay].[tblOffences_StudentsID]
  FROM [Absence_Delay]
  JOIN
  (SELECT [tblOffences_StudentsID]
,ofStudentID
   
  FROM [tblOffences_Students]
  WHERE ofStudentID IN (SELECT [StudentID]
      
  FROM [Students]
  WHERE Class='" & cClass & "') AND ofPun_SavedTemp=0) AS Set1
  on [Absence_Delay].StudentID=set1.ofStudentID and [Absence_Delay].[tblOffences_StudentsID]=set1.tblOffences_StudentsID"
            results = RunSqlAccessR(sql, -10, 0)
            For Each sRowStudents As DataRow In tblOffences.Rows
                ' Repainted green on every pass; this never undoes red because the loop exits
                ' right after painting red.
                For Each cell As DataGridViewCell In dRow.Cells
                    cell.Style.BackColor = Color.Green
                Next

                ' The match is by student only, so a record is skipped if its student has an
                ' Absence_Delay row for any of the class's saved records, not necessarily this
                ' one.
                If (From sRes In results Where sRes("StudentID") = sRowStudents("ofStudentID") Select sRes("StudentID")).Count = 0 Then
                    ' The record qualifies when its punishment text contains 'αποβολή' and does
                    ' not contain 'με αναστολή'.
                    Dim sql2 As String = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE tblOffences_StudentsID=" & sRowStudents("tblOffences_StudentsID") & " AND CHARINDEX('αποβολή',ofPun_Punishment) > 0  AND CHARINDEX('με αναστολή',ofPun_Punishment) = 0"
                    Dim q2 As DataTable = RunSqlAccessR(sql2, -10, 0)
                    If q2.Rows.Count > 0 Then
                        For Each cell As DataGridViewCell In dRow.Cells
                            cell.Style.BackColor = Color.Red
                        Next
                        ' Leaves only the record loop; the outer loop goes on to the next class
                        ' row.
                        Exit For
                    End If
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Reloads dgvStudents for the current class and keeps the chosen student if that student is in
    ''' the new list. The student handler runs once, through the direct call below, rather than
    ''' through the rebind.
    ''' </summary>
    Private Sub dgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        Dim results As DataTable
        Dim sql As String
        If Not IsNothing(dgvClasses.CurrentRow) Then
            Dim cClass As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
            cClass = Replace(cClass, "'", "''")
            sql = "SELECT StudentID, AM, LastName AS Επίθετο, FirstName AS Όνομα FROM Students WHERE Class='" & cClass & "' ORDER BY LastName, FirstName, AM"
            Dim sqlAman As DataTable = RunSqlAccessR(sql, -10, 0)
            If sqlAman.Rows.Count > 0 Then
                ' Detached so that binding and ClearSelection do not run
                ' dgvStudents_SelectionChanged against the new rows.
                RemoveHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                dgvStudents.DataSource = sqlAman
                dgvStudents.ClearSelection()
                AddHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                dgvStudents.Columns("StudentID").Visible = False
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' Zero in the form-level StudentID means no student is chosen yet. The first
                ' student in last-name order then becomes the target.
                If StudentID = 0 Then StudentID = dgvStudents.Rows(0).Cells("StudentID").Value

                ' Example: if StudentID is 57 and that student is the fourth row, the current cell
                ' moves to row 3's AM cell with the handler detached. The handler is then called
                ' directly, which loads that student's offences.
                For Each dRow As DataGridViewRow In dgvStudents.Rows
                    If dRow.Cells("StudentID").Value = StudentID Then
                        RemoveHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                        dgvStudents.CurrentCell = dgvStudents.Rows(dRow.Index.ToString).Cells("AM")
                        AddHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                        dgvStudents_SelectionChanged(dgvStudents, Nothing)
                        Exit For
                    End If
                Next
                ' Selects the current cell, since ClearSelection left nothing selected. StudentID
                ' is then resynced from the current row, so an ID not found in this class is
                ' replaced by the current row's ID.
                dgvStudents.Rows(dgvStudents.CurrentCell.RowIndex).Cells(dgvStudents.CurrentCell.ColumnIndex).Selected = True
                StudentID = dgvStudents.CurrentRow.Cells("StudentID").Value

                ' Students of the class with at least one saved record whose offence exists in
                ' tblOffences.
                sql = "SELECT DISTINCT StudentID FROM tblOffences_Students Join Students on ofStudentID=StudentID Join tblOffences ON of_st_OffenceID=OffenceID WHERE Class='" & cClass & "' AND ofPun_SavedTemp=0"
                results = RunSqlAccessR(sql, -10, 0)

                ' SetColorsToStudents, called at the end, repaints every student with a saved
                ' record green or red. The red painted here is therefore overwritten.
                For Each dr As DataGridViewRow In dgvStudents.Rows
                    For Each sres As DataRow In results.Rows
                        If sres("StudentID") = dr.Cells("StudentID").Value Then
                            For Each dc As DataGridViewCell In dr.Cells
                                dc.Style.BackColor = Color.Red
                            Next
                            Exit For
                        End If
                    Next
                Next

                For Each col As DataGridViewColumn In dgvStudents.Columns
                    col.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            Else
                ' A class with no students empties the grid; dgvPunishments is left as it was.
                RemoveHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
                dgvStudents.DataSource = Nothing
                AddHandler dgvStudents.SelectionChanged, AddressOf dgvStudents_SelectionChanged
            End If
        End If
        ' Runs even with no current class row; SetColorsToStudents returns at once in that case.
        SetColorsToStudents()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses the same two queries as SetColorsToClasses, applied per student. A student turns red
    ''' only in one case: the student has no Absence_Delay row for any saved record, and one of
    ''' their records passes the phrase test. Other students with saved records turn green. Students
    ''' without saved records keep their colour.
    ''' </summary>
    Private Sub SetColorsToStudents()
        Dim tblStudents As DataTable
        ' Holds row objects already painted red; Contains compares by reference.
        Dim redRows As New List(Of DataGridViewRow)
        Dim results As EnumerableRowCollection(Of Object)
        Dim sql As String
        If IsNothing(dgvClasses.CurrentRow) Then Exit Sub
        Dim cClass As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
        cClass = Replace(cClass, "'", "''")

        sql = "SELECT [tblOffences_StudentsID]
,ofStudentID
   
  FROM [tblOffences_Students]
  WHERE ofStudentID IN (SELECT [StudentID]
      
  FROM [Students]
  WHERE Class='" & cClass & "') AND ofPun_SavedTemp=0"
        Dim tblOffences As DataTable = RunSqlAccessR(sql, -10, 0)
        sql = "SELECT DISTINCT [StudentID]
     
      ,[Absence_Delay].[tblOffences_StudentsID]
  FROM [Absence_Delay]
  JOIN
  (SELECT [tblOffences_StudentsID]
,ofStudentID
   
  FROM [tblOffences_Students]
  WHERE ofStudentID IN (SELECT [StudentID]
      
  FROM [Students]
  WHERE Class='" & cClass & "') AND ofPun_SavedTemp=0) AS Set1
  on [Absence_Delay].StudentID=set1.ofStudentID and [Absence_Delay].[tblOffences_StudentsID]=set1.tblOffences_StudentsID"
        tblStudents = RunSqlAccessR(sql, -10, 0)
        ' Each offence repaints its student's row, but a row once painted red is not repainted
        ' green by a later offence.
        For Each sRow As DataRow In tblOffences.Rows
            ' A deferred query: Count and each Contains call below enumerate tblStudents again.
            results = (From sRes In tblStudents Where sRes("StudentID") = sRow("ofStudentID") Select sRes("StudentID"))
            ' True when the student has an Absence_Delay row for any of their saved records, so
            ' every record of that student takes this green branch.
            If results.Count > 0 Then
                For Each dr As DataGridViewRow In dgvStudents.Rows
                    If results.Contains(dr.Cells("StudentID").Value) AndAlso Not redRows.Contains(dr) Then
                        For Each dc As DataGridViewCell In dr.Cells
                            dc.Style.BackColor = Color.Green
                        Next
                    End If
                Next
            Else
                ' The same phrase test as in SetColorsToClasses.
                sql = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE tblOffences_StudentsID=" & sRow("tblOffences_StudentsID") & " AND CHARINDEX('αποβολή',ofPun_Punishment) > 0  AND CHARINDEX('με αναστολή',ofPun_Punishment) = 0"
                Dim q2 As DataTable = RunSqlAccessR(sql, -10, 0)
                If q2.Rows.Count > 0 Then
                    For Each dr As DataGridViewRow In dgvStudents.Rows
                        If sRow("ofStudentID") = dr.Cells("StudentID").Value Then
                            For Each dc As DataGridViewCell In dr.Cells
                                dc.Style.BackColor = Color.Red
                            Next
                            redRows.Add(dr)
                        End If
                    Next
                Else
                    For Each dr As DataGridViewRow In dgvStudents.Rows
                        If sRow("ofStudentID") = dr.Cells("StudentID").Value AndAlso Not redRows.Contains(dr) Then
                            For Each dc As DataGridViewCell In dr.Cells
                                dc.Style.BackColor = Color.Green
                            Next
                        End If
                    Next
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads the current student's saved records into dgvPunishments and colours them. It then
    ''' makes current a record whose offence type equals ofstID and refreshes the week view. Runs on
    ''' the event and from dgvClasses_SelectionChanged, with dgvStudents as sender both times.
    ''' </summary>
    Private Sub dgvStudents_SelectionChanged(sender As Object, e As EventArgs) Handles dgvStudents.SelectionChanged
        Me.Cursor = Cursors.WaitCursor
        ' Cleared first, so nothing from the previous student remains when no row is current.
        dgvPunishments.DataSource = Nothing
        chkNonConsecutiveDays.Checked = False

        If Not IsNothing(dgvStudents.CurrentRow) Then
            ' dgvClasses_SelectionChanged uses this form-level field to reselect the student after
            ' the class list reloads.
            StudentID = dgvStudents.CurrentRow.Cells("StudentID").Value
            Dim stmID As Integer = dgvStudents.CurrentRow.Cells("StudentID").Value
            lblStudentsName.Text = dgvStudents.CurrentRow.Cells("AM").Value & " " & dgvStudents.CurrentRow.Cells("Επίθετο").Value & " " & dgvStudents.CurrentRow.Cells("Όνομα").Value
            Dim results As DataTable

            ' Lines below address columns by these alias names, so renaming an alias means
            ' changing them too.
            Dim sql As String = "SELECT tblOffences_StudentsID, OffenceID, ofPun_ContactParents, ofTeacherName AS Καταγγέλλων, OffenceName AS Παράπτωμα, ofPun_Punishment AS [Παιδαγωγικό Μέτρο], ofDate AS [Ημ. Παραπτώματος], ofFiledDate AS [Ημ. Καταχώρησης], ofLocation AS Τοποθεσία, ofTime AS Ώρα, ofPun_TeacherBD AS [Καθηγητής που επέβαλε το Παιδαγωγικό Μέτρο], ofPun_ContactMeans [Μέσο επικοινωνίας], ofPun_ContactDate AS [Ημ. Επικοινωνίας], ofPun_ContactTime AS [Ώρα Επικοινωνίας], ofPunDate AS [Ημ. Τιμωρίας] FROM tblOffences_Students Join tblOffences ON OffenceID=of_st_OffenceID WHERE ofStudentID=" & stmID & " and ofPun_SavedTemp=0 ORDER BY ofDate"
            results = RunSqlAccessR(sql, -10, 0)
            RemoveHandler dgvPunishments.SelectionChanged, AddressOf dgvPunishments_SelectionChanged
            dgvPunishments.DataSource = results
            AddHandler dgvPunishments.SelectionChanged, AddressOf dgvPunishments_SelectionChanged
            ' The hidden IDs stay in the bound table: SetColorsToPunishments reads
            ' tblOffences_StudentsID and the reselect loop reads OffenceID.
            dgvPunishments.Columns("OffenceID").Visible = False
            dgvPunishments.Columns("ofPun_ContactParents").Visible = False
            dgvPunishments.Columns("tblOffences_StudentsID").Visible = False
            For Each dr As DataGridViewRow In dgvPunishments.Rows
                ' Shows separators readably, e.g. 'A;B' becomes 'A, B'.
                dr.Cells("Παιδαγωγικό Μέτρο").Value = Replace(dr.Cells("Παιδαγωγικό Μέτρο").Value, ";", ", ")
            Next
            ' Weekday name then dd/MM/yyyy, in the current culture.
            dgvPunishments.Columns("Ημ. Καταχώρησης").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Παραπτώματος").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Επικοινωνίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            dgvPunishments.Columns("Ημ. Τιμωρίας").DefaultCellStyle.Format = "dddd, dd/MM/yyyy"
            ' Setting AutoSizeMode None exempts these two fixed-width columns from the grid-wide
            ' AllCells sizing. With wrapping on, AutoResizeRows then grows the rows to fit long
            ' text.
            dgvPunishments.Columns("Παράπτωμα").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgvPunishments.Columns("Παράπτωμα").Width = 300
            dgvPunishments.Columns("Παιδαγωγικό Μέτρο").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            dgvPunishments.Columns("Παιδαγωγικό Μέτρο").Width = 200
            dgvPunishments.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgvPunishments.Columns("Παράπτωμα").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvPunishments.Columns("Παιδαγωγικό Μέτρο").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            dgvPunishments.AutoResizeColumnHeadersHeight()
            dgvPunishments.AutoResizeRows()
        End If

        ' With the handler detached, clearing selection and CurrentCell leaves no record chosen
        ' and does not run dgvPunishments_SelectionChanged.
        RemoveHandler dgvPunishments.SelectionChanged, AddressOf dgvPunishments_SelectionChanged
        dgvPunishments.ClearSelection()
        dgvPunishments.CurrentCell = Nothing
        AddHandler dgvPunishments.SelectionChanged, AddressOf dgvPunishments_SelectionChanged


        ' sender is late-bound; it is dgvStudents on both call paths.
        If Not IsNothing(sender.currentrow) Then
            ' Starts from the server's date, which SetDtpToFirstDayOfWeek then adjusts.
            dtpFrom.Value = GetDateTimeFromSQLServer()
            SetDtpToFirstDayOfWeek()
            Dim myaString As String = dgvStudents("AM", sender.currentrow.index).Value & " "
            myaString = myaString + dgvStudents("Επίθετο", sender.currentrow.index).Value & " "
            myaString = myaString + dgvStudents("Όνομα", sender.currentrow.index).Value & " "
            ' Example: if dtpFrom is 2 days before the server date, dateTemp becomes dtpFrom+2; at
            ' 6 days the offset is capped at 4. The week grid is enabled only if that date equals
            ' dtpTo's. Comparing the strings ignores time of day.
            Dim intDiff As Integer = DateDiff(DateInterval.Day, dtpFrom.Value, GetDateTimeFromSQLServer())
            Dim dateTemp As Date = dtpFrom.Value
            dateTemp = dateTemp.AddDays(If(intDiff < 4, intDiff, 4))
            If dateTemp.ToString("yyyy/MM/dd") = dtpTo.Value.ToString("yyyy/MM/dd") Then
                dgvWeek.Enabled = True
                ShowWeek()
            End If
        End If


        SetColorsToPunishments()

        cmdDelete.Enabled = False

        ' Compares the offence type (OffenceID), not the record ID, with ofstID. With no Exit For,
        ' the last matching row becomes current, with the handler attached.
        For Each dr As DataGridViewRow In dgvPunishments.Rows
            If dr.Cells("OffenceID").Value = ofstID Then
                dgvPunishments.CurrentCell = dr.Cells("Παράπτωμα")
            End If
        Next

        ' Runs every time, so ShowWeek runs twice when the check above passes.
        ShowWeek()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' A record row is green when it has Absence_Delay rows, or when TotalSuspensionPeriods gives 0
    ''' for its punishment text; otherwise it is red. Unlike the class and student colouring, this
    ''' judges each record alone and uses TotalSuspensionPeriods instead of the phrase test.
    ''' </summary>
    Private Sub SetColorsToPunishments()
        Dim sql As String
        Dim results As DataTable
        For Each dRow As DataGridViewRow In dgvPunishments.Rows
            Dim offenceID As Integer = dRow.Cells("tblOffences_StudentsID").Value
            sql = "SELECT * FROM Absence_Delay WHERE tblOffences_StudentsID =" & offenceID
            results = RunSqlAccessR(sql, -10, 0)
            Dim totalDays As Integer = 0
            ' The punishment lookup runs only for records without absence entries. If the record
            ' is not found, totalDays stays 0 and the row goes green.
            If results.Rows.Count = 0 Then
                sql = "SELECT ofPun_Punishment FROM tblOffences_Students WHERE tblOffences_StudentsID=" & offenceID
                Dim q2 As DataTable = RunSqlAccessR(sql, -10, 0)
                If q2.Rows.Count > 0 Then
                    Dim sPunishment As String = q2.Rows(0)("ofPun_Punishment")
                    totalDays = TotalSuspensionPeriods(sPunishment, "Δευτέρα")
                End If
            End If

            ' Example: no absence rows and TotalSuspensionPeriods returns 3 gives red; a return of
            ' 0 gives green.
            If results.Rows.Count > 0 Or totalDays = 0 Then
                For Each cell As DataGridViewCell In dRow.Cells
                    cell.Style.BackColor = Color.Green
                Next
            Else
                For Each cell As DataGridViewCell In dRow.Cells
                    cell.Style.BackColor = Color.Red
                Next
            End If
        Next
    End Sub

End Class
