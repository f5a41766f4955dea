' Produces the daily absence report form for the date picked in dtpAbsenceReportDate, using SQL
' queries run through RunSqlAccessR. Each load or date change fills three grids and a text box for
' that date. One grid shows timetable slots with no recorded absence, leaving out teachers listed
' as absent. Another shows the absences themselves, optionally without the AM_Kanenas entries. The
' third spreads suspended offences over the student's timetable and removes slots the absence
' report already covers. The Settings table seeds the checkbox before the first load, and the SMS
' routine reads the already-filled no-absence grid, so LoadFormData must have run for the current
' date.
Imports System.Text

Public Class frmDailyAbsenceReport
    Private Sub FrmDailyAbsenceReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim SQL As String
        Dim dt As DataTable
        Dim checked As Boolean

        SQL = "SELECT PrintDailyAbsence_DoNotDisplayKanenas_Default FROM Settings"
        dt = RunSqlAccessR(SQL)

        checked = False
        ' Only the first Settings row is read, so the table must hold at least one row. A NULL
        ' setting leaves the box unchecked, and any other value goes through an implicit Boolean
        ' conversion.
        If Not IsDBNull(dt.Rows(0)("PrintDailyAbsence_DoNotDisplayKanenas_Default")) Then
            If dt.Rows(0)("PrintDailyAbsence_DoNotDisplayKanenas_Default") Then checked = True
        End If
        ' The handler is detached while Checked is set, so seeding the box does not reload the
        ' absence grid before LoadFormData fills everything anyway. It is then attached again,
        ' which leaves exactly one subscription.
        RemoveHandler chkDoNotDisplayKanenas.CheckedChanged, AddressOf ChkDoNotDisplayKanenas_CheckedChanged
        chkDoNotDisplayKanenas.Checked = checked
        AddHandler chkDoNotDisplayKanenas.CheckedChanged, AddressOf ChkDoNotDisplayKanenas_CheckedChanged

        LoadFormData()
    End Sub
    ''' <summary>
    ''' Refreshes every output for the selected date. It is called on form load and on each date
    ''' change.
    ''' </summary>
    Private Sub LoadFormData()
        Cursor = Cursors.WaitCursor

        ' Here dt is the picked DateTime, not a DataTable. Every loader builds its yyyy/MM/dd SQL
        ' literal from it.
        Dim dt = dtpAbsenceReportDate.Value

        dgvNoAbsence.DataSource = LoadNoAbsence(dt)
        dgvNoAbsence.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        dgvAbsenceReport.DataSource = LoadAbsenceReport(dt, chkDoNotDisplayKanenas.Checked)
        dgvAbsenceReport.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        ' LoadAbsentTeachers returns a StringBuilder, and ToString yields the numbered list of
        ' names, one per line.
        rtbAbsentTeachers.Text = LoadAbsentTeachers(dt).ToString
        dgvPunishments.DataSource = LoadPunishments(dt)
        dgvPunishments.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' The query starts from the timetable slots for the weekday of dt that have a subject. It
    ''' keeps only the slots with no Absence row matching on TmSynd, Teacher, Subject and Period. It
    ''' also drops a slot when another absence for the same TmSynd exists that day with either the
    ''' same subject in a different period or a different subject in the same period. The remaining
    ''' slots are numbered in ΑΑ by teacher and then period.
    ''' </summary>
    Public Function LoadNoAbsence(dt As DateTime)
        Dim strSQL As String
        Dim dtNoAbsence As DataTable

        Dim DayName As String = GetDayNameByDate(dt)

        strSQL = "SELECT  ROW_NUMBER() OVER (ORDER BY Set1.Καθηγητής, Set1.[Περ.]) AS ΑΑ, Set1.*
FROM (SELECT TeacherName AS Καθηγητής, Set1.Period AS [Περ.], Set1.Subject AS Μάθημα, Set1.TmSynd AS [Τμ/Συνδ], Room AS Αίθουσα
FROM TimeTable Set1
LEFT JOIN (SELECT * FROM Absence WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "') Set2 ON Set2.TmSynd = Set1.TmSynd AND Set2.Teacher=Set1.TeacherName AND Set2.Subject=Set1.Subject AND Set2.Period=Set1.Period
WHERE Set2.TmSynd IS NULL 
AND Day='" & DayName & "' AND Set1.Subject<>'') Set1
LEFT JOIN (SELECT Set11.ΑΑ, Set11.Καθηγητής, Set11.[Περ.], Set11.Μάθημα, Set11.[Τμ/Συνδ], Set11.Αίθουσα FROM
  (SELECT ROW_NUMBER() OVER (ORDER BY TeacherName, Set1.Period) AS ΑΑ, TeacherName AS Καθηγητής, Set1.Period AS [Περ.], Set1.Subject AS Μάθημα, Set1.TmSynd AS [Τμ/Συνδ], Room AS Αίθουσα
FROM TimeTable Set1
LEFT JOIN (SELECT * FROM Absence WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "') Set2 ON Set2.TmSynd = Set1.TmSynd AND Set2.Teacher=Set1.TeacherName AND Set2.Subject=Set1.Subject AND Set2.Period=Set1.Period
WHERE Set2.TmSynd IS NULL
AND Day='" & DayName & "' AND Set1.Subject<>'') Set11

JOIN


  (SELECT Teacher AS Καθηγητής, Set1.Period AS [Περ.], Set1.Subject AS Μάθημα, Set1.TmSynd AS [Τμ/Συνδ], AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα,
CASE
    WHEN Delay>0 THEN 'Καθ: ' + CONVERT(varchar(2),Delay) 
    ELSE ''
END AS [Καθ.], ExcusePermit AS [Άδ. Εξόδου], Uniform AS Στολή, Disturb AS Ενόχληση, GoneToActivity AS Δραστηριότητα
      
  FROM Absence Set1 JOIN Students ON Set1.StudentID=Students.StudentID
  LEFT JOIN (SELECT * FROM TimeTable) Set2 ON Set1.TmSynd=Set2.TmSynd AND (Set1.Subject=Set2.Subject AND Set1.Period<>Set2.Period OR Set1.Subject<>Set2.Subject AND Set1.Period=Set2.Period)
  WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "' AND Day='" & DayName & "') Set22
  ON Set22.[Τμ/Συνδ]=Set11.[Τμ/Συνδ] AND ((Set22.Μάθημα=Set11.Μάθημα AND Set22.[Περ.]<>Set11.[Περ.]) OR (Set22.Μάθημα<>Set11.Μάθημα AND Set22.[Περ.]=Set11.[Περ.]))

  ) Set2 ON Set2.Μάθημα = Set1.Μάθημα AND Set2.[Περ.]=Set1.[Περ.] AND Set2.[Τμ/Συνδ]=Set1.[Τμ/Συνδ]
WHERE Set2.ΑΑ IS NULL
  ORDER BY Set1.Καθηγητής, Set1.[Περ.]"

        dtNoAbsence = RunSqlAccessR(strSQL, , 120)

        Dim dtAbsentTeachers As DataTable
        dtAbsentTeachers = LoadAbsentTeachersDT(dt)


        Dim lAbsentTeachers As List(Of Object)
        ' These are the FullName values of teachers recorded absent on dt. They are used to hide
        ' those teachers' slots from the result.
        lAbsentTeachers = (From sql In dtAbsentTeachers Select sql("FullName")).ToList()
        ' List.Contains compares with Equals, so a Καθηγητής value only matches an absent-teacher
        ' name of the same type and spelling.
        Dim query = From sql In dtNoAbsence
                    Where lAbsentTeachers.Contains(sql("Καθηγητής")) = False
                    Select sql


        Dim dtNoAbsence2 As DataTable = Nothing

        ' CopyToDataTable throws on an empty sequence. When every row is filtered out, Clone
        ' returns the same columns with no rows, so the grid still shows its headers.
        If query.Count > 0 Then
            dtNoAbsence2 = query.CopyToDataTable
        Else
            dtNoAbsence2 = dtNoAbsence.Clone()
        End If


        Return dtNoAbsence2

    End Function
    ''' <summary>
    ''' Returns the weekday's timetable slots for dt that have a subject and no TaughtMaterial row
    ''' with the same TmSynd, Teacher, Subject and Period on that date. The slots are numbered by
    ''' teacher and then period.
    ''' </summary>
    Public Function LoadNoTaughtMaterial(dt As DateTime)
        Dim SQL As String
        Dim dtNoTaughtMaterial As DataTable

        Dim DayName As String = GetDayNameByDate(dt)

        SQL = "SELECT  ROW_NUMBER() OVER (ORDER BY Set1.Καθηγητής, Set1.[Περ.]) AS ΑΑ, Set1.*
FROM (SELECT TeacherName AS Καθηγητής, Set1.Period AS [Περ.], Set1.Subject AS Μάθημα, Set1.TmSynd AS [Τμ/Συνδ], Room AS Αίθουσα
FROM TimeTable Set1
LEFT JOIN (SELECT * FROM TaughtMaterial WHERE Dte='" & dt.ToString("yyyy/MM/dd") & "') Set2 ON Set2.TmSynd = Set1.TmSynd AND Set2.Teacher=Set1.TeacherName AND Set2.Subject=Set1.Subject AND Set2.Period=Set1.Period
WHERE Set2.TmSynd IS NULL
AND Day='" & DayName & "' AND Set1.Subject<>'') Set1

  ORDER BY Set1.Καθηγητής, Set1.[Περ.]"

        dtNoTaughtMaterial = RunSqlAccessR(SQL)

        Return dtNoTaughtMaterial

    End Function
    ''' <summary>
    ''' Returns every Absence row dated dt joined to its student, numbered in ΑΑ by Teacher and
    ''' Period. Καθ. reads "Καθ: n" only when Delay is above zero. Αποβολή is filled when an
    ''' Absence_Delay row exists for the same student, date and period.
    ''' </summary>
    Public Function LoadAbsenceReport(dt As DateTime, DoNotDisplayKanenas As Boolean)
        Dim SQL As String
        Dim dtAbsence As DataTable
        Dim kanenaSelection As String

        kanenaSelection = ""
        ' When the flag is set, the extra condition is appended to the WHERE clause and removes
        ' the rows whose AM equals AM_Kanenas.
        If DoNotDisplayKanenas Then kanenaSelection = " AND AM<>" & AM_Kanenas & " "

        SQL = "SELECT ROW_NUMBER() OVER (ORDER BY Teacher, Period) AS ΑΑ, Teacher AS Καθηγητής, Subject AS Μάθημα, TmSynd AS [Τμ/Συνδ], AM AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, Class AS Τμήμα, Period AS [Περ.],
CASE
    WHEN Delay>0 THEN 'Καθ: ' + CONVERT(varchar(2),Delay) 
    ELSE ''
END AS [Καθ.], ExcusePermit AS [Άδ. Εξόδου], Uniform AS Στολή, Disturb AS Ενόχληση, GoneToActivity AS Δραστηριότητα, 
      CASE
    WHEN EXISTS (SELECT 1 FROM Absence_Delay JOIN Students ON Students.StudentID=Absence_Delay.StudentID WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "' AND Absence_Delay.StudentID=Absence.StudentID  AND Absence.Period=Absence_Delay.Period)  THEN 'Αποβολή' 
    ELSE ''
END AS Αποβολή

	  
  FROM Absence JOIN Students ON Absence.StudentID=Students.StudentID
  WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "'" & kanenaSelection & "
  ORDER BY Teacher, Period"

        dtAbsence = RunSqlAccessR(SQL)

        Return dtAbsence

    End Function

    Public Function LoadAbsentTeachersDT(dt As DateTime) As DataTable
        ' Load the DataTable that contains information regarding
        ' all teachers that had AT LEAST ONE absent
        Dim SQL As String
        Dim dtAbsentT As DataTable

        Dim AbsentTeachersDT As DataTable = Nothing
        AbsentTeachersDT = New DataTable
        AbsentTeachersDT.Columns.Add("FullName", Type.GetType("System.String"))

        ' The join with Teachers keeps only names present in that table. A name listed twice for
        ' the date appears twice in the result.
        SQL = "SELECT AbscentTeachers.FullName FROM AbscentTeachers JOIN Teachers ON Teachers.FullName=AbscentTeachers.FullName WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "'"
        dtAbsentT = RunSqlAccessR(SQL)

        Dim row, newrow As DataRow
        For Each row In dtAbsentT.Rows
            newrow = AbsentTeachersDT.NewRow
            newrow("FullName") = row("FullName")
            AbsentTeachersDT.Rows.Add(newrow)
        Next

        Return AbsentTeachersDT

    End Function
    ''' <summary>
    ''' Returns a StringBuilder with one line per teacher from LoadAbsentTeachersDT, formatted as a
    ''' number, a dot and the full name.
    ''' </summary>
    Public Function LoadAbsentTeachers(dt As DateTime)
        ' Present the DataTable that contains information regarding
        ' all teachers that had AT LEAST ONE absent to the end user

        Dim dtAbsentT As DataTable
        dtAbsentT = LoadAbsentTeachersDT(dt)

        Dim counter As String = 0
        Dim str As New StringBuilder()
        For Each row As DataRow In dtAbsentT.Rows()
            ' allios, an o arithmos einai akrivws monos psifio, thn 0
            ' para vash counter = psifio + 1
            If dtAbsentT.Rows.Count >= 10 And Val(counter) < 9 Then
                counter = Val(counter) + 1
                counter = "0" + counter
            Else
                counter = Val(counter) + 1
            End If

            str.AppendFormat(counter + ". " + row("FullName"))
            str.AppendLine()
        Next

        Return str
    End Function
    ''' <summary>
    ''' Builds one row for each timetable slot a suspended student would have attended on each
    ''' Absence_Delay date of the offence. Slots where the student is already in the absence report
    ''' are removed, and the rest are renumbered in sorted order.
    ''' </summary>
    Public Function LoadPunishments(dt As Date)

        Dim SQL As String
        Dim dtCoreancePunishments As DataTable

        Dim dtPunishments As New DataTable
        Dim dtAbsences As DataTable
        Dim dtTimeTable As DataTable

        ' The column names match the aliases of LoadAbsenceReport, so the removal filter below can
        ' use the same ΑΜ and Περ. names.
        dtPunishments.Columns.Add("ΑΑ", Type.GetType("System.Int32"))
        dtPunishments.Columns.Add("Καθηγητής", Type.GetType("System.String"))
        dtPunishments.Columns.Add("Μάθημα", Type.GetType("System.String"))
        dtPunishments.Columns.Add("Τμ/Συνδ", Type.GetType("System.String"))
        dtPunishments.Columns.Add("ΑΜ", Type.GetType("System.Int32"))
        dtPunishments.Columns.Add("Επώνυμο", Type.GetType("System.String"))
        dtPunishments.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtPunishments.Columns.Add("Τμήμα", Type.GetType("System.String"))
        dtPunishments.Columns.Add("Περ.", Type.GetType("System.Int32"))
        dtPunishments.Columns.Add("Β.Δ.", Type.GetType("System.String"))


        ' Only offences that have a Suspended=1 row on this date are expanded. All rows sharing
        ' such an offence ID are then used, whatever their own Suspended value.
        SQL = "SELECT DISTINCT (tblOffences_StudentsID) FROM Absence_Delay WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "' AND Suspended=1"
        Dim dtOffencesList As DataTable = RunSqlAccessR(SQL)

        If dtOffencesList.Rows.Count > 0 Then

            SQL = "SELECT * FROM Absence_Delay JOIN Students ON Students.StudentID=Absence_Delay.StudentID WHERE AbDate='" & dt.ToString("yyyy/MM/dd") & "'"
            dtCoreancePunishments = RunSqlAccessR(SQL)

            For Each t As DataRow In dtOffencesList.Rows
                Dim offenceID As Integer = t("tblOffences_StudentsID")

                Dim qTemp = From sqlTemp In dtCoreancePunishments
                            Where sqlTemp("tblOffences_StudentsID") = offenceID
                            Select sqlTemp

                Dim dt123 = qTemp.CopyToDataTable

                ' The timetable is fetched for the StudentID of the offence's first row only. The
                ' value -1 stays only when that offence has no rows.
                Dim currentStudentID As Integer = -1
                If dt123.Rows.Count > 0 Then
                    currentStudentID = dt123.Rows(0)("StudentID")
                End If

                ' The student's slots are the TimeTable rows whose TmSynd is either the student's
                ' Class or one of their StudentChoices. They are sorted Monday to Friday by the
                ' CASE ranking and then by Period.
                SQL = "SELECT [TimeTableID],[TeacherName],[Day],[Period],[Subject],[Room],[TmSynd] FROM [TimeTable] WHERE TmSynd IN (SELECT Choice FROM StudentChoices WHERE StudentID = " & currentStudentID & " UNION SELECT Class FROM Students WHERE StudentID =" & currentStudentID & " ) ORDER BY CASE WHEN [Day] = 'Δευτέρα' THEN '1' WHEN [Day] = 'Τρίτη' THEN '2' WHEN [Day] = 'Τετάρτη' THEN '3' WHEN [Day] = 'Πέμπτη' THEN '4' WHEN [Day] = 'Παρασκευή' THEN '5' END ASC, Period"

                dtTimeTable = RunSqlAccessR(SQL)

                For q As Integer = 0 To dt123.Rows.Count - 1
                    ' The weekday comes from each offence row's own AbDate. It is matched against
                    ' the Day text of the timetable rows.
                    Dim DayName As String = GetDayNameByDate(dt123.Rows(q)("AbDate"))
                    Dim AbDate As String = CDate(dt123.Rows(q)("AbDate")).ToString("dd/MM")
                    Dim Period As Integer = dt123.Rows(q)("Period")
                    Dim TmSynd As String = dt123.Rows(q)("TmSynd")
                    Dim AM As String = dt123.Rows(q)("AM")
                    Dim LastName As String = dt123.Rows(q)("LastName")
                    Dim FirstName As String = dt123.Rows(q)("FirstName")
                    Dim [Class] As String = dt123.Rows(q)("Class")
                    Dim Teacher As String = dt123.Rows(q)("Teacher")


                    ' Each slot with the same weekday, period and TmSynd as the offence row
                    ' becomes one output row. Β.Δ. carries the offence row's Teacher, while
                    ' Καθηγητής is the slot's teacher.
                    Dim q1 = (From sql_pr In dtTimeTable
                              Where sql_pr("Day") = DayName And sql_pr("Period") = Period And sql_pr("TmSynd") = TmSynd
                              Select New With {Key .TeacherName = sql_pr("TeacherName"), .Day = sql_pr("Day"), .Period = sql_pr("Period"), .Subject = sql_pr("Subject"), .TmSynd = sql_pr("TmSynd")}).ToList()

                    For Each tAll In q1
                        Dim dr = dtPunishments.NewRow()
                        ' The ΑΑ value 1 is a placeholder; every row is renumbered after sorting.
                        dr("ΑΑ") = 1
                        dr("Καθηγητής") = tAll.TeacherName
                        dr("Μάθημα") = tAll.Subject
                        dr("Τμ/Συνδ") = tAll.TmSynd
                        dr("ΑΜ") = AM
                        dr("Επώνυμο") = LastName
                        dr("Όνομα") = FirstName
                        dr("Τμήμα") = [Class]
                        dr("Περ.") = tAll.Period
                        dr("Β.Δ.") = Teacher
                        dtPunishments.Rows.Add(dr)
                    Next
                Next

            Next

        End If

        ' The comparison set always excludes AM_Kanenas, whatever the form checkbox says.
        dtAbsences = LoadAbsenceReport(dt, True)
        ' aφαιρεσε απο τα dtPunishments rows που ταυτιζονται με όσα rows
        ' υπάρχουν στο dtAbsences
        For i As Integer = dtPunishments.Rows.Count - 1 To 0 Step -1
            Dim row As DataRow = dtPunishments.Rows(i)
            Dim AM As Integer = row("ΑΜ")
            Dim Period As Integer = row("Περ.")
            Dim foundRows() As DataRow
            ' A match needs only the same student and period; teacher and subject are ignored. For
            ' example, a slot for student 123 in period 3 is removed if the absence report has any
            ' row with ΑΜ 123 and Περ. 3.
            foundRows = dtAbsences.Select("ΑΜ='" & AM & "' AND [Περ.]=" & Period)
            If foundRows.Length > 0 Then
                dtPunishments.Rows.Remove(row)
            End If
        Next

        dtPunishments.DefaultView.Sort = "Καθηγητής ASC, Περ. ASC, Τμήμα ASC, Επώνυμο ASC, Όνομα ASC"

        Dim NewDT As DataTable
        Dim counter As Integer = 0

        ' Clone copies the schema without rows. Importing through DefaultView writes rows in sort
        ' order, and ΑΑ is reset to 1, 2, 3 and so on.
        NewDT = dtPunishments.Clone()

        For Each row As DataRowView In dtPunishments.DefaultView
            Dim dr As DataRow = row.Row()
            counter = counter + 1
            NewDT.ImportRow(dr)
            NewDT.Rows(NewDT.Rows.Count - 1).Item("ΑΑ") = counter
        Next

        Return NewDT
    End Function

    ''' <summary>
    ''' Any date change reloads all grids and the teacher list.
    ''' </summary>
    Private Sub DtpAbsenceReportDate_ValueChanged(sender As Object, e As EventArgs) Handles dtpAbsenceReportDate.ValueChanged
        LoadFormData()
    End Sub

    ''' <summary>
    ''' Printing passes a one-date list together with the checkbox state to PrintAbsenceReport.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim dt = dtpAbsenceReportDate.Value
        Dim ListOfDates As New List(Of Date)
        ListOfDates.Add(dt)

        PrintAbsenceReport(ListOfDates, chkDoNotDisplayKanenas.Checked)

    End Sub


    ''' <summary>
    ''' Only the absence grid depends on the checkbox, so only that grid is reloaded.
    ''' </summary>
    Private Sub ChkDoNotDisplayKanenas_CheckedChanged(sender As Object, e As EventArgs) Handles chkDoNotDisplayKanenas.CheckedChanged
        Cursor = Cursors.WaitCursor

        Dim dt = dtpAbsenceReportDate.Value

        dgvAbsenceReport.DataSource = LoadAbsenceReport(dt, chkDoNotDisplayKanenas.Checked)
        dgvAbsenceReport.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdSMS_Click(sender As Object, e As EventArgs) Handles cmdSMS.Click
        SendSMStoAll()
    End Sub
    ''' <summary>
    ''' Builds one message per teacher from the rows now shown in dgvNoAbsence, leaving out teachers
    ''' recorded absent on the picked date. It then hands the teachers and messages to
    ''' SendSMS.SendSMSToTeacher.
    ''' </summary>
    Private Sub SendSMStoAll()

        Dim ask As MsgBoxResult

        ' Answering No cancels the send, shows a notice and sends nothing.
        ask = MsgBox("Η επιλογή αυτή θα στείλει ένα SMS ανά καθηγητή που δεν έχει καταχωρήσει απουσία, εκτός από τους απότες καθητές." & vbCrLf & "Σίγουρα θέλετε να συνεχίσετε με την αποστολή SMS;", MsgBoxStyle.YesNo, "Επιβεβαίωση αποστολής SMS")
        If ask = MsgBoxResult.No Then
            MsgBox("Η αποστολή μηνύματος ακυρώθηκε", MsgBoxStyle.OkOnly, "Ακύρωση")
            Exit Sub
        Else

            Dim Teachers() As String = Nothing
            Dim Messages() As String = Nothing

            Dim dtAbsentTeachers As DataTable
            Dim dtNoAbsence As DataTable = Nothing

            dtAbsentTeachers = LoadAbsentTeachersDT(dtpAbsenceReportDate.Value)

            dtNoAbsence = New DataTable
            dtNoAbsence.Columns.Add("Teacher", Type.GetType("System.String"))
            dtNoAbsence.Columns.Add("Period", Type.GetType("System.Int32"))

            ' The grid rows reflect the last LoadFormData run, not a fresh query. Its rows are
            ' already filtered in LoadNoAbsence, and the absent-teacher check repeats that filter
            ' against a fresh load.
            For i As Integer = 0 To dgvNoAbsence.RowCount - 1 Step 1
                Dim row As DataGridViewRow = dgvNoAbsence.Rows(i)
                ' The new-row placeholder holds no data and is skipped.
                If row.IsNewRow Then Continue For
                Dim AbsentTeacher As Boolean = False
                ' for every teacher with no absence, check if the teacher had already an absent in some Period
                ' if yes (flag Abs_Teacher = true) then skip him from our list (not send an sms for no absence)
                ' if not, put him in the dtNoAbsence DataTable
                For Each row1 As DataRow In dtAbsentTeachers.Rows
                    If row1("FullName") = row.Cells("Καθηγητής").Value Then
                        AbsentTeacher = True
                        Exit For
                    End If
                Next
                If AbsentTeacher = False Then
                    ' put row info to dtNoAbsence
                    Dim newrow As DataRow = Nothing
                    newrow = dtNoAbsence.NewRow
                    newrow("Teacher") = row.Cells("Καθηγητής").Value
                    newrow("Period") = row.Cells("Περ.").Value
                    dtNoAbsence.Rows.Add(newrow)
                End If
            Next

            Dim thisDate As String
            Dim thisDayName As String

            ' αρχη κυριως ρουτινας αποστολης SMS
            If Not IsNothing(dtNoAbsence) Then
                ' Sorting by teacher makes each teacher's periods adjacent, and the grouping below
                ' depends on that. Rows are read through DefaultView so they come in sorted order.
                dtNoAbsence.DefaultView.Sort = "Teacher ASC, Period ASC"
                thisDate = dtpAbsenceReportDate.Value.ToString("dd/MM")
                thisDayName = GetDayNameByDate(dtpAbsenceReportDate.Value)
                For i As Integer = 0 To dtNoAbsence.Rows.Count - 1 Step 1
                    ' check if last Teachers(...) is equal to current row teacher 
                    ' if yes : Messages(Messages.Length-1) add Period info
                    '     else : extend arrays of Teachers() and Messages() by +1 and add the row info
                    Dim rowTeacher As String = dtNoAbsence.DefaultView(i)("Teacher")
                    Dim rowPeriod As String = dtNoAbsence.DefaultView(i)("Period")

                    ' Teachers and Messages are parallel arrays, so Messages(k) belongs to
                    ' Teachers(k). Sorted rows (A,2), (A,5), (B,1) give Teachers {A,B}, with A's
                    ' message ending "2, 5" and B's ending "1". When no rows remain, both arrays
                    ' are still Nothing when passed on.
                    If IsNothing(Teachers) Then
                        ReDim Teachers(0)
                        Teachers(0) = rowTeacher
                        ReDim Messages(0)
                        Messages(0) = "Τη(ν) " & thisDayName & ", " & thisDate & " φαίνεται να μην έχετε καταχωρήσει απουσίες για τίς περιόδους: " & rowPeriod
                    Else
                        If rowTeacher = Teachers(Teachers.Length - 1) Then
                            Messages(Messages.Length - 1) = Messages(Messages.Length - 1) & ", " & rowPeriod
                        Else
                            ' ReDim Preserve to the current Length grows each array by one slot
                            ' and keeps the existing entries.
                            ReDim Preserve Teachers(Teachers.Length)
                            Teachers(Teachers.Length - 1) = rowTeacher
                            ReDim Preserve Messages(Messages.Length)
                            Messages(Messages.Length - 1) = "Τη(ν) " & thisDayName & ", " & thisDate & " φαίνεται να μην έχετε καταχωρήσει απουσίες για τίς περιόδους: " & rowPeriod
                        End If
                    End If
                Next

                ' NOW SEND Messages to Teachers

                Select Case SendSMS.SendSMSToTeacher(Teachers, Messages)
                    ' The return codes map to these notices: 0 means all messages were sent, 1
                    ' means none were sent, 2 means some were not sent, and any other value means
                    ' an unknown error.
                    Case 0
                        MsgBox("Τα μυνήματα έχουν σταλει με επιτυχία.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Τέλος αποστολής SMS")
                    Case 1
                        MsgBox("Τα μηνύματα δεν έχουν σταλεί.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Τέλος αποστολής SMS")
                    Case 2
                        MsgBox("Κάποια από τα μηνύματα δεν έχουν σταλεί", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Τέλος αποστολής SMS")
                    Case Else
                        MsgBox("Άγνωστο σφάλμα.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Τέλος αποστολής SMS")
                End Select

            End If

        End If
    End Sub


End Class
