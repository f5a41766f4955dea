' Fills the students grid for the class selected in dgvClasses, in one of two modes chosen by
' PunishDependingOnMinutesCount. In the punishment mode, GetStudentsOptB builds one row per
' student: a delay summary, then one column per delay in date and period order, with a punishment
' cell after each run of delays that a single offence covers. While building it, GetStudentsOptB
' deletes offences whose delays don't match such a run and rebuilds itself, so loading the grid
' can change the database. In the other mode only ID, AM and names from the Students_ rows are
' shown. Both modes detach DgvStudents_SelectionChanged while rebinding and end with
' AddColoursToStudents.
Partial Public Class FrmAbsence_Delay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The punishment branch exits early, so the plain branch runs only when
    ''' PunishDependingOnMinutesCount is false. With no current class row, the punishment branch
    ''' leaves the grid as it was but still calls AddColoursToStudents.
    ''' </summary>
    Private Sub LoaddgvStudents()
        If PunishDependingOnMinutesCount Then
            If Not IsNothing(dgvClasses.CurrentRow) Then
                ' Frozen state is cleared before rebinding, since Καθυστερήσεις is frozen again
                ' below and a frozen column also fixes the columns to its left.
                For Each Column As DataGridViewColumn In dgvStudents.Columns
                    Column.Frozen = False
                Next
                Dim stClass As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
                Dim ShowOnlyUnPunished As Boolean = chkShowOnlyUnPunished.Checked
                Dim dtStudents As DataTable = GetStudentsOptB(stClass, ShowOnlyUnPunished)

                ' The handler is detached while the data source changes, so binding and hiding ID
                ' don't run DgvStudents_SelectionChanged on a half-built grid; it is attached
                ' again right after.
                RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
                dgvStudents.DataSource = dtStudents
                If dgvStudents.Columns("ID").Visible Then
                    dgvStudents.Columns("ID").Visible = False
                    dgvStudents.DataSource = dtStudents
                End If
                AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged

                'Ελαχιστοποίηση πλάτους του Πίνακα Επιλογής Μαθητές
                dgvStudents.Width = Me.Size.Width - dgvStudents.Left - 20
                ' With the width set just above, leaving a 20 pixel margin at the form's right
                ' edge, anchoring left and right keeps that fit when the form resizes.
                dgvStudents.Anchor = AnchorStyles.Left Or AnchorStyles.Right
                ' Each delay cell holds several lines (date, subject, period and delay, teacher,
                ' ID), hence wrapping and rows at least 100 pixels tall. The four fixed columns
                ' get set widths while the per-delay columns size to their content.
                dgvStudents.DefaultCellStyle.WrapMode = DataGridViewTriState.True
                dgvStudents.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                dgvStudents.RowTemplate.MinimumHeight = 100
                dgvStudents.Columns("ΑΜ").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgvStudents.Columns("ΑΜ").Width = 50
                dgvStudents.Columns("Επίθετο").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgvStudents.Columns("Επίθετο").Width = 120
                dgvStudents.Columns("Όνομα").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgvStudents.Columns("Όνομα").Width = 120
                dgvStudents.Columns("Καθυστερήσεις").AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                dgvStudents.Columns("Καθυστερήσεις").Width = 260
                dgvStudents.SelectionMode = DataGridViewSelectionMode.CellSelect

                ' GetStudentsOptB names both delay cells and punishment cells 'Ημ. N ης
                ' Καθυστέρησης', so all of them get one shared header here.
                For Each col As DataGridViewColumn In dgvStudents.Columns
                    If col.HeaderText.Contains("ης Καθυστέρησης") Then
                        col.HeaderText = "Καθυστέρηση/Π.Μ."
                    End If
                Next

                ' Freezing the summary column keeps it and the name columns to its left in view
                ' while the delay columns scroll horizontally.
                dgvStudents.Columns("Καθυστερήσεις").Frozen = True
                ' This mode hides the controls for recording absences and shows the punishment
                ' controls; the plain branch below does not toggle them back.
                dgvSubjects.Visible = False
                dgvDatesPeriods.Visible = False
                Label1.Visible = False
                Label2.Visible = False
                Label3.Visible = False
                Label4.Visible = False
                Label5.Visible = False
                Label6.Visible = False
                Label7.Visible = False
                Label8.Visible = False
                Label9.Visible = False
                Label10.Visible = False
                btnAddAbsence.Visible = False
                dgvAddedAbsence.Visible = False
                cmdDelete.Visible = False

                cmdAddPunishment.Visible = True
                cmbPunishmentChoices.Visible = True
                cmdDeletePun.Visible = True
                chkShowOnlyUnPunished.Visible = True
                llblOffence_Assign.Visible = True
                mnuPrint.Visible = True

            End If
            AddColoursToStudents()
            Exit Sub
        End If

        If Not IsNothing(dgvClasses.CurrentRow) Then
            Dim selectedClass As String = dgvClasses.CurrentRow.Cells("Τμήμα").Value
            ' Filters the in-memory Students_ rows by class and sorts by last name, first name and
            ' AM, the same order the SQL in GetStudentsOptB uses.
            Dim classStudents = From st As DataRow In Students_
      Order By st("LastName"),
          st("FirstName"), st("AM")
      Where st("Class") = selectedClass

            Dim studentDetails = From st In classStudents
      Select StudentID = st("StudentID"), AM = st("AM"), LastName = st("LastName"), FirstName = st("FirstName")

            ' Uses the same first four column names as GetStudentsOptB, so ID is hidden the same
            ' way in either mode.
            Dim dtStudents As New DataTable
            dtStudents.Columns.Add("ID", Type.GetType("System.Int32"))
            dtStudents.Columns.Add("ΑΜ", Type.GetType("System.String"))
            dtStudents.Columns.Add("Επίθετο", Type.GetType("System.String"))
            dtStudents.Columns.Add("Όνομα", Type.GetType("System.String"))
            For Each st In studentDetails
                Dim RowNew = dtStudents.NewRow
                RowNew("ID") = st.StudentID
                RowNew("ΑΜ") = st.AM
                RowNew("Επίθετο") = st.LastName
                RowNew("Όνομα") = st.FirstName
                dtStudents.Rows.Add(RowNew)
            Next
            RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            dgvStudents.DataSource = dtStudents
            If dgvStudents.Columns("ID").Visible Then
                dgvStudents.Columns("ID").Visible = False
                dgvStudents.DataSource = dtStudents
            End If
            AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        Else
            ' With no class selected the grid is emptied, again without firing the selection
            ' handler.
            RemoveHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
            dgvStudents.DataSource = Nothing
            AddHandler dgvStudents.SelectionChanged, AddressOf DgvStudents_SelectionChanged
        End If

        AddColoursToStudents()
    End Sub
    ''' <summary>
    ''' Returns one row per student of stClass. RawData keeps CountDelay and SumDelay, writes delay
    ''' cells as plain values one per line with yyyy/MM/dd dates, and reloads
    ''' Absence_Delay_Punishments_ on every delay. ShowOnlyUnPunished leaves delays already linked
    ''' in Absence_Delay_Punishments out of the per-delay columns.
    ''' </summary>
    Function GetStudentsOptB(stClass As String, ShowOnlyUnPunished As Boolean, Optional RawData As Boolean = False) As DataTable
        Dim sql As String
        ' Delays (Delay>0) are aggregated per student and LEFT JOINed, so students with no delays
        ' still appear, with '' in the three aggregate columns. Three delays totalling 25 minutes
        ' give 'Σύνολα: Καθ.: 3 - Λεπτά: 25'. Single quotes in the class name are doubled before
        ' it is embedded.
        sql = "SELECT Students.StudentID AS ID, AM AS ΑΜ, LastName AS Επίθετο, FirstName AS Όνομα, CASE WHEN [Καθυστερήσεις] IS NULL THEN '' ELSE [Καθυστερήσεις] END AS [Καθυστερήσεις], " & _
            "CASE WHEN CountDelay IS NULL THEN '' ELSE CountDelay END AS CountDelay, " & _
        " CASE WHEN SumDelay IS NULL THEN '' ELSE SumDelay END AS SumDelay" & vbCrLf & _
        "    FROM Students LEFT JOIN" & vbCrLf & _
        "      (SELECT StudentID, 'Σύνολα: Καθ.: ' + CONVERT(varchar(4),COUNT(Delay)) + ' - ' +  'Λεπτά: ' + CONVERT(varchar(4),SUM(Delay)) AS [Καθυστερήσεις], COUNT(Delay) AS CountDelay, SUM(Delay) AS SumDelay FROM Absence" & vbCrLf & _
                "    WHERE Delay>0 " & vbCrLf & _
        "    GROUP BY StudentID) Set1 ON Students.StudentID=Set1.StudentID " & vbCrLf & _
        "    WHERE Class='" & Replace(stClass, "'", "''") & "' ORDER BY LastName, FirstName, AM"

        Dim dtStudents As DataTable = MyModule.RunSqlAccessR(sql)

        If Not RawData Then
            ' CountDelay and SumDelay are kept only for RawData callers.
            If dtStudents.Columns.Contains("CountDelay") Then dtStudents.Columns.Remove("CountDelay")
            If dtStudents.Columns.Contains("SumDelay") Then dtStudents.Columns.Remove("SumDelay")
        End If

        Dim ShowOnlyUnPunishedWhere As String = ""
        If ShowOnlyUnPunished Then
            ShowOnlyUnPunishedWhere = " AND AbsenceID NOT IN (SELECT AbsenceID FROM Absence_Delay_Punishments) "
        End If

        ' Fetches every delay of the class at once, ordered by date and period; the loop below
        ' picks each student's own rows, so a student's columns follow chronological order.
        sql = "SELECT AbsenceID, StudentID, AbDate, Subject, Period, Teacher, Delay FROM Absence WHERE StudentID IN (SELECT StudentID FROM Students WHERE Class='" & Replace(stClass, "'", "''") & "') AND Delay>0 " & ShowOnlyUnPunishedWhere & " ORDER BY AbDate, Period"
        Dim dtAbsence As DataTable = MyModule.RunSqlAccessR(sql)

        ' MaxCount is this student's next column number and AbsenceIDss is the current run,
        ' meaning the delays since the last punishment cell. Columns are added to the shared
        ' table, so the student with the most cells sets their count and other rows leave the
        ' extra cells empty.
        For Each stRow As DataRow In dtStudents.Rows 'For each student row...
            Dim MaxCount As Integer = 0
            Dim AbsenceIDss As New List(Of Integer)
            For Each rowAb As DataRow In dtAbsence.Rows
                Dim IsPunished = False
                If stRow("ID") = rowAb("StudentID") Then
                    MaxCount += 1
                    Dim ColName As String = "Ημ. " & MaxCount & "ης Καθυστέρησης"

                    If Not dtStudents.Columns.Contains(ColName) Then
                        dtStudents.Columns.Add(ColName)
                    End If

                    If Not RawData Then
                        ' The display form puts the date with its day name, the subject, 'Περ.: 3
                        ' - Καθ.: 10', the teacher and the AbsenceID on separate lines. The
                        ' AbsenceID stays in the text in both forms.
                        stRow(ColName) = CDate(rowAb("AbDate")).ToString("ddd dd/MM/yyyy") & vbCrLf &
                        rowAb("Subject") & vbCrLf &
                        "Περ.: " & rowAb("Period") & " - " &
                        "Καθ.: " & rowAb("Delay") & vbCrLf &
                        rowAb("Teacher") & vbCrLf &
                        "ID: " & rowAb("AbsenceID")
                    Else
                        stRow(ColName) = CDate(rowAb("AbDate")).ToString("yyyy/MM/dd") & vbCrLf &
                        rowAb("Subject") & vbCrLf &
                        rowAb("Period") & vbCrLf &
                        rowAb("Delay") & vbCrLf &
                        rowAb("Teacher") & vbCrLf &
                        "ID: " & rowAb("AbsenceID")
                    End If

                    ' The punishments cache is loaded once if missing, but reloaded on every delay
                    ' when RawData is set.
                    If IsNothing(Absence_Delay_Punishments_) Or RawData Then
                        sql = "SELECT * FROM Absence_Delay_Punishments"
                        Absence_Delay_Punishments_ = MyModule.RunSqlAccessR(sql)
                    End If
                    AbsenceIDss.Add(CInt(rowAb("AbsenceID")))

                    ' Finds punishment links for the run's delays and their distinct offences. No
                    ' offence leaves the run unpunished so far, one offence is checked against the
                    ' run below, and more than one is resolved by deletion.
                    Dim dataRows = (From adp In Absence_Delay_Punishments_
                                    Where AbsenceIDss.Contains(CInt(adp("AbsenceID")))
                                    Select adp).ToList
                    Dim OfencesIDs = (From q1 In dataRows
                                  Select q1("OffenceID")).Distinct.ToList
                    If OfencesIDs.Count = 1 Then
                        Dim offenceAbsenceIDs = (From adp In Absence_Delay_Punishments_
                                    Where CStr(adp("OffenceID")) = OfencesIDs.Item(0)
                                    Select adp("AbsenceID")).ToList
                        Dim runAbsenceIDs As New List(Of Integer)
                        runAbsenceIDs.AddRange(AbsenceIDss)
                        ' This compares the offence's delays with the current run. Run delays left
                        ' in runAbsenceIDs have no part in the offence. IsPunished is set when the
                        ' offence also covers a delay that hasn't been reached yet.
                        For Each offenceAbsenceID In offenceAbsenceIDs
                            If runAbsenceIDs.Contains(CInt(offenceAbsenceID)) Then
                                runAbsenceIDs.Remove(CInt(offenceAbsenceID))
                            Else
                                IsPunished = True
                            End If
                        Next
                        ' A run delay outside the offence means the offence doesn't match this
                        ' run. The offence and its links are deleted from all three tables, the
                        ' cache is refreshed, and the whole table is rebuilt by a recursive call
                        ' whose result is returned. Example: run [a1, a2] with a1 unpunished and
                        ' offence 7 covering only a2 leaves [a1], so offence 7 is removed.
                        If runAbsenceIDs.Count > 0 Then
                            Dim assId As Integer = OfencesIDs(0)
                            sql = "DELETE FROM Absence_Delay_Punishments WHERE OffenceID=" & assId
                            MyModule.RunSqlAccessR(sql)
                            sql = "DELETE FROM tblOffences WHERE OffenceID=" & assId
                            MyModule.RunSqlAccessR(sql)
                            sql = "DELETE FROM tblOffences_Students WHERE of_st_OffenceID=" & assId
                            MyModule.RunSqlAccessR(sql)

                            sql = "SELECT * FROM Absence_Delay_Punishments"
                            Absence_Delay_Punishments_ = MyModule.RunSqlAccessR(sql)
                            Return GetStudentsOptB(stClass, ShowOnlyUnPunished, RawData)
                        End If
                        ' The offence covers exactly this run, so its punishment text and offence
                        ' ID go in the column after the run's last delay, and the run is emptied
                        ' so the next delay starts a new one. Example: offence 7 over a1 and a2;
                        ' at a1 IsPunished is set and nothing is added, and at a2 both match, so
                        ' the punishment cell follows a2's column.
                        If runAbsenceIDs.Count = 0 And Not IsPunished Then
                            MaxCount += 1
                            ColName = "Ημ. " & MaxCount & "ης Καθυστέρησης"
                            If Not dtStudents.Columns.Contains(ColName) Then dtStudents.Columns.Add(ColName)
                            sql = "SELECT of_st_OffenceID, ofPun_Punishment FROM tblOffences_Students WHERE of_st_OffenceID=" & OfencesIDs(0)
                            Dim dtToPrint As DataTable = MyModule.RunSqlAccessR(sql)
                            If Not RawData Then
                                stRow(ColName) = dtToPrint.Rows(0)("ofPun_Punishment") & vbCrLf &
                                        "ofID: " & dtToPrint.Rows(0)("of_st_OffenceID")
                            Else
                                stRow(ColName) = dtToPrint.Rows(0)("ofPun_Punishment") & vbCrLf &
                                        "ofID: " & dtToPrint.Rows(0)("of_st_OffenceID")

                            End If
                            While AbsenceIDss.Count > 0
                                AbsenceIDss.RemoveAt(0)
                            End While
                        End If
                    ElseIf OfencesIDs.Count > 1 Then 'If neween there are two delays with different offences...
                        ' The delays of one run are tied to different offences. Only the first
                        ' offence found is deleted, then the table is rebuilt recursively, so each
                        ' extra pass removes one more offence.
                        Dim assId As Integer = OfencesIDs(0)
                        sql = "DELETE FROM Absence_Delay_Punishments WHERE OffenceID=" & assId
                        MyModule.RunSqlAccessR(sql)
                        sql = "DELETE FROM tblOffences WHERE OffenceID=" & assId
                        MyModule.RunSqlAccessR(sql)
                        sql = "DELETE FROM tblOffences_Students WHERE of_st_OffenceID=" & assId
                        MyModule.RunSqlAccessR(sql)

                        sql = "SELECT * FROM Absence_Delay_Punishments"
                        Absence_Delay_Punishments_ = MyModule.RunSqlAccessR(sql)
                        Return GetStudentsOptB(stClass, ShowOnlyUnPunished, RawData)
                    End If
                End If
            Next
        Next

        ' Appends punished and unpunished counts and minute sums to each non-empty summary, from
        ' fresh per-student queries that ignore ShowOnlyUnPunished. Example: delays of 10, 5 and
        ' 10 minutes with the first two punished add 'Τιμωρημένες: Καθ.: 2 - Λεπτά: 15' and
        ' 'Ατιμώρητες: Καθ.: 1 - Λεπτά: 10'.
        For Each rowstudent As DataRow In dtStudents.Rows
            ' Students whose summary is '' have no delays, so they get no extra lines.
            If rowstudent("Καθυστερήσεις") <> "" Then
                Dim sql_ As String = ""
                sql = "SELECT AbsenceID, Delay FROM Absence WHERE StudentID=" & rowstudent("ID") & " AND Delay>0 AND AbsenceID NOT IN (SELECT AbsenceID FROM Absence_Delay_Punishments)"
                Dim dt As DataTable = MyModule.RunSqlAccessR(sql)
                Dim CountUnPunished As Integer = dt.Rows.Count
                Dim SumUnPunished As Integer = 0
                For Each row As DataRow In dt.Rows
                    SumUnPunished += row("Delay")
                Next
                sql_ = "SELECT AbsenceID, Delay FROM Absence WHERE StudentID=" & rowstudent("ID") & " AND Delay>0 AND AbsenceID IN (SELECT AbsenceID FROM Absence_Delay_Punishments)"
                dt = MyModule.RunSqlAccessR(sql_)
                Dim CountPunished As Integer = dt.Rows.Count
                Dim SumPunished As Integer = 0
                For Each row As DataRow In dt.Rows
                    SumPunished += row("Delay")
                Next
                rowstudent("Καθυστερήσεις") += vbCrLf
                rowstudent("Καθυστερήσεις") += "Τιμωρημένες: Καθ.: " & CountPunished & " - Λεπτά: " & SumPunished
                rowstudent("Καθυστερήσεις") += vbCrLf
                rowstudent("Καθυστερήσεις") += "Ατιμώρητες: Καθ.: " & CountUnPunished & " - Λεπτά: " & SumUnPunished
            End If
        Next

        Return dtStudents
    End Function
End Class
