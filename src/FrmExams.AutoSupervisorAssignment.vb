' Assigns supervisors automatically for the exam sessions selected in the rooms grid, writing each
' chosen teacher's name straight into tblExams_Students or tblExams_ExtraRooms with an UPDATE as
' soon as the choice is made. AutoSup first turns each teacher's availability into a quota by
' comparing available sessions with total demand, and derives a share factor for each room
' category. It then works through three phases over the selected sessions, busiest dates first.
' The first fills extra rooms with teachers of the room's subject, and the second handles the
' single subject in langsExit. The last fills general, corridor, substitute and 'Παγκύπριες' slots
' from all free teachers, ranked by quota and further sort keys. Every candidate query leaves out
' teachers already recorded as a supervisor on that date, so the order of phases, categories and
' sessions decides who is still free later on.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form
#Region "AUTOSUP"

    ''' <summary>
    ''' pass picks the filter applied to the ranked candidates in the last phase. 1 keeps teachers
    ''' with TimesAway above zero, and 2 keeps those whose Exetazomeno_sort is 1. 3 re-sorts by
    ''' remaining quota alone when balance is True, and 4 sets supsleftgeneral to 1 for every
    ''' candidate. Any other value applies no filter, and balance has an effect only with pass 3.
    ''' </summary>
    Private Sub AutoSup(pass As Integer, Optional balance As Boolean = False)
        ' The DoEvents call lets the wait cursor appear before the long synchronous run of queries
        ' below, since nothing else yields to the message loop until the method ends.
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ' Year-first, zero-padded text, so the '>=' comparisons in the SQL and LINQ below follow
        ' date order when the stored dates use the same form.
        Dim dateStart1 As String = dtpStartCountDate.Value.ToString("yyyy/MM/dd")
        ' TotalRows starts as the number of distinct (date, start time) sessions from the start
        ' date that have at least one student placed in a room.
        Dim sql As String = "SELECT DISTINCT [ExamDate], [StartTime] FROM [tblExams_TimeTable] JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject  WHERE ExamDate>='" & dateStart1 & "' AND ExamRoom<>''"
        Dim dt As DataTable = RunSqlAccessR(sql, -10, 0)
        Dim TotalRows As Integer = dt.Rows.Count

        ' Sessions held as extra rooms marked 'Παγκύπριες' are added to the count, so 18 regular
        ' and 2 such sessions make TotalRows 20.
        Dim sql2 As String = "SELECT DISTINCT ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Comment='Παγκύπριες' AND ExamDate>='" & dateStart1 & "'"
        Dim dt2 As DataTable = RunSqlAccessR(sql2, -10, 0)
        Dim Pagkyprieslen As Integer = dt2.Rows.Count

        If Pagkyprieslen > 0 Then TotalRows = TotalRows + Pagkyprieslen

        ' Collects every availability entry with available=0 that falls on one of the counted
        ' sessions. Date and start time are concatenated into one key on both sides of the IN. The
        ' loop below counts these rows per teacher.
        Dim sql1 As String = "SELECT [TeacherName],[ExamDate],[StartTime],[available] FROM [tblExams_AvailableTeachers] WHERE available=0 AND (
CONCAT(ExamDate,[StartTime]) IN (SELECT CONCAT([ExamDate],[StartTime]) FROM [tblExams_TimeTable] JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject  WHERE ExamDate>='" & dateStart1 & "' AND ExamRoom<>'')
OR
CONCAT(ExamDate,[StartTime]) IN (SELECT DISTINCT CONCAT([ExamDate],[StartTime]) FROM [tblExams_ExtraRooms] WHERE Comment='Παγκύπριες' AND ExamDate>='" & dateStart1 & "')
)
ORDER BY TeacherName, ExamDate, StartTime"
        Dim dt1 As DataTable = RunSqlAccessR(sql1, -10, 0)
        Dim totalAv2 As Integer = 0

        ' Every teacher gets a row whose TotalAvailable and percent start empty and are filled by
        ' the loop below. This table later supplies each teacher's quota by name in both ranking
        ' phases.
        sql1 = "SELECT [FullName], '' AS TotalAvailable, '' AS [percent] FROM [teachers]"
        Dim dt2teacher As DataTable = RunSqlAccessR(sql1, -10, 0)

        ' Default for maxpapers, replaced by the first Settings row's NoOfPapersForSup when that
        ' value is not null. Settings_ is queried only if it has not been loaded already.
        Dim maxpapers As Integer = 15
        If IsNothing(Settings_) Then
            Dim sqlSettings As String = "SELECT * FROM Settings"
            Settings_ = RunSqlAccessR(sqlSettings, -10, 0)
        End If
        Dim Settings = (From s In Settings_ Select s!NoOfPapersForSup)
        If Not IsDBNull(Settings(0)) Then maxpapers = Settings(0)

        ' Available sessions are the total minus the teacher's available=0 entries: with TotalRows
        ' 20 and 4 such entries, TotalAvailable is 16 and percent is 80. totalAv2 sums
        ' TotalAvailable across all teachers and is the supply side of the average computed
        ' further down.
        For Each row As DataRow In dt2teacher.Rows
            Dim FullName = "TeacherName='" & row!FullName.ToString.Replace("'", "''") & "'"
            Dim dt2rows = dt1.Select(FullName)
            row!TotalAvailable = TotalRows - dt2rows.Length
            row!percent = Math.Round((TotalRows - dt2rows.Length) / TotalRows * 100)
            totalAv2 += row!TotalAvailable
        Next
        ' Υπολόγισμός μεγίστου αριθμού επιτηρήσεων ανάλογα με τα μαθήματα που δίνει ο εκάστοτε εκπαιδευτικός
        CopyTabletblExams_Students_()
        CopyTabletblExams_TimeTable_()

        CopyTabletblExams_ExtraRooms_()

        Dim tblstds = tblExams_Students_.AsEnumerable()
        Dim tbltime = tblExams_TimeTable_.AsEnumerable()


        ' Joins each student's exam entry to its timetable row by subject, keeping exams from the
        ' start date on.
        Dim projection = From es In tblstds
                         Join et In tbltime
            On es!ExamsSubject Equals et!ExamsSubject
                         Where et!ExamDate >= dateStart1
        ' Grouping by date, start time and room and then flattening the groups yields one
        ' selection per student row carrying only those three values. The Distinct count of these
        ' selections is noofSessionsInElearning, the regular room-session demand.
        Dim projection2 = From a In projection
                          Group By ExamDate = a.et!ExamDate, StartTime = a.et!StartTime, ExamRoom = a.es!ExamRoom Into Group
                          From g In Group
                          Select ExamDate = g.et!ExamDate, StartTime = g.et!StartTime, ExamRoom = g.es!ExamRoom
        Dim noofSessionsInElearning = projection2.Distinct.Count

        ' Extra rooms whose Comment is one of the four gen values count as additional supervision
        ' slots. 'Παγκύπριες' rooms are counted separately on the next lines.
        Dim gen() As String = {"Επιτήρηση", "Αναπλήρωση", "Διάδρομος", "Διευκολύνσεις"}
        Dim projection_06 = (From es In tblExams_ExtraRooms_ Where es!ExamDate >= dateStart1 And gen.Contains(es!Comment)).Select(Function(er) New With {Key .ExamRoom = er!ExamRoom, Key .ExamDate = er!ExamDate, Key .StartTime = er!StartTime, Key .ExamsSubject = er!ExamsSubject})
        Dim SupsOnISMnotELearning = projection_06.Count

        Dim projection_07 = (From es In tblExams_ExtraRooms_ Where es!ExamDate >= dateStart1 And (es!Comment) = "Παγκύπριες").Select(Function(er) New With {Key .ExamRoom = er!ExamRoom, Key .ExamDate = er!ExamDate, Key .StartTime = er!StartTime, Key .ExamsSubject = er!ExamsSubject})
        Dim SupsOnISMnotELearning_New = projection_07.Count


        ' tot is the total demand in slots: regular room-sessions plus both extra-room counts.
        ' Each Integer.Parse receives a count converted to text and returns it unchanged.
        Dim tot As Integer = Integer.Parse(noofSessionsInElearning) + Integer.Parse(SupsOnISMnotELearning) + Integer.Parse(SupsOnISMnotELearning_New)
        Dim average As Decimal = 1
        ' average is how many available sessions back one slot of demand, with papers from the
        ' first row of dgvTotalSup's 'Γρ.' column counted as slots of maxpapers papers each.
        ' totalAv2 600, tot 100, 300 papers and maxpapers 15 give 600 / (100 + 20) = 5. With no
        ' grid rows or a non-positive divisor, average stays 1.
        If dgvTotalSup.Rows.Count > 0 AndAlso (tot + dgvTotalSup("Γρ.", 0).Value / maxpapers) > 0 Then average = totalAv2 / (tot + dgvTotalSup("Γρ.", 0).Value / maxpapers)
        ' totPer keeps the factor divisions below from dividing by a zero total.
        Dim totPer As Integer = tot
        If totPer = 0 Then totPer = 1
        Dim factorTotal As Decimal = 1
        Dim factorAnaplirswtes As Decimal = 1
        Dim factorDiadromos As Decimal = 1
        Dim factorDieukolynseis As Decimal = 1
        Dim factorPagkipries As Decimal = 1

        ' Each factor is that category's share of the total demand. With tot 100, 70 regular
        ' room-sessions and 10 'Επιτήρηση' extra rooms, factorTotal is 0.8; 8 'Διάδρομος' rooms
        ' give factorDiadromos 0.08. These factors scale quotas and remaining counts in the later
        ' phases.
        Dim choices() As String = {"Επιτήρηση", "Αναπλήρωση", "Διάδρομος", "Διευκολύνσεις", "Παγκύπριες"}
        For Each i In choices
            Dim projection_08 = (From es In tblExams_ExtraRooms_ Where es!ExamDate >= dateStart1 And (es!Comment) = i).Select(Function(er) New With {Key .ExamRoom = er!ExamRoom, Key .ExamDate = er!ExamDate, Key .StartTime = er!StartTime, Key .ExamsSubject = er!ExamsSubject})
            Dim newTot = projection_08.Distinct.Count
            If i = "Παγκύπριες" Then newTot = newTot + SupsOnISMnotELearning_New
            Select Case i
                Case "Επιτήρηση"
                    factorTotal = (newTot + noofSessionsInElearning) / totPer
                Case "Αναπλήρωση"
                    factorAnaplirswtes = newTot / totPer
                Case "Διάδρομος"
                    factorDiadromos = newTot / totPer
                Case "Διευκολύνσεις"
                    factorDieukolynseis = newTot / totPer
                Case "Παγκύπριες"
                    factorPagkipries = newTot / totPer
            End Select
        Next

        ' Turns raw availability into a quota of supervisions: with average 5, TotalAvailable 16
        ' becomes Ceiling(3.2) = 4. With a positive average, a teacher with at least one available
        ' session gets a quota of at least 1.
        For Each row As DataRow In dt2teacher.Rows
            row!TotalAvailable = Math.Ceiling(row!TotalAvailable / average)
        Next

        ' For each teacher in the timetable table named by TimeTable2Use, cnt is the number of
        ' distinct (student AM, subject, OMP) combinations the teacher teaches whose subject is
        ' examined from the start date. The LEFT JOIN keeps teachers with no such students, and
        ' their cnt is null. Later, cnt / maxpapers is added to the supervisions a teacher has
        ' already done, so 30 students at 15 per unit count as 2.
        Dim SupsPerStudentPerSub As String = "SELECT DISTINCT(" & TimeTable2Use & ".TeacherName) AS FullName, cnt FROM " & TimeTable2Use & "
        LEFT JOIN 
        (SELECT TeacherName, COUNT(*) AS cnt FROM (SELECT DISTINCT(TeacherName), A.AM, Subject, OMP FROM " & TimeTable2Use & "
        JOIN 
        (SELECT Students.StudentID, AM, LastName, FirstName, Choice, OMP FROM Students
        JOIN StudentChoices ON StudentChoices.StudentID=Students.StudentID
        UNION
        SELECT Students.StudentID, AM, LastName, FirstName, Class, OMP FROM Students WHERE Class<>'' AND AM IN (SELECT AM FROM tblExams_Students)) A 
        ON Choice= TmSynd
        JOIN tblExams_Students ON Subject=ExamsSubject AND tblExams_Students.AM=A.AM
        JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
        WHERE LEN(A.AM)<=" & AM_Length & " AND Subject IN (SELECT DISTINCT ExamsSubject FROM tblExams_Subjects) AND ExamDate>='" & dateStart1 & "'
        GROUP BY TeacherName, A.AM, Subject, OMP) A
        GROUP BY TeacherName) A ON A.TeacherName=" & TimeTable2Use & ".TeacherName"
        ' Loaded once here and looked up by teacher name inside both ranking loops.
        Dim dtSupsPerStudentPerSub As DataTable = RunSqlAccessR(SupsPerStudentPerSub, -10, 0)

        Dim sel As DataGridViewSelectedCellCollection = dgvTotals.SelectedCells
        ' Only the sessions selected in dgvRoomsPerDateTime are processed, and each selected row
        ' contributes one entry to dt3.
        Dim selDate As DataGridViewSelectedRowCollection = dgvRoomsPerDateTime.SelectedRows
        Dim counter As Integer = 0
        'Create a new DataTable
        Dim dt3 As New DataTable
        'Add the necessary columns to the data table.
        dt3.Columns.Add("dt", Type.GetType("System.DateTime"))
        dt3.Columns.Add("tm", Type.GetType("System.DateTime"))
        dt3.Columns.Add("noofsups", Type.GetType("System.Int32"))

        'Loop through each row in the DataGridView
        For Each row As DataGridViewRow In selDate
            ' The date cell is text parsed with the class-level format; the start time cell is
            ' used as a Date directly.
            Dim tm As String = row.Cells("Ημερομηνία").Value
            Dim dtimFix = Date.ParseExact(tm, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None)
            Dim tmFix As Date = row.Cells("Ώρα Έναρξης").Value
            ' noofsups counts distinct supervisor, room and subject rows for the whole date, not
            ' just this start time. Two selected sessions on the same date therefore get the same
            ' weight.
            Dim sql3 As String = "SELECT DISTINCT [Supervisor],[ExamRoom],[ExamDate],[StartTime],[Supervisor],[tblExams_Students].[ExamsSubject] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dtimFix.ToString("yyyy/MM/dd") & "' ORDER BY ExamDate, StartTime"
            dt = RunSqlAccessR(sql3, -10, 0)

            'Add a new row to the DataTable
            Dim row25 = dt3.NewRow()
            row25("dt") = dtimFix
            row25("tm") = tmFix
            row25("noofsups") = dt.Rows.Count
            dt3.Rows.Add(row25)
        Next row
        ' Sorting by noofsups descending and materialising with ToTable makes every loop below
        ' visit the busiest dates first. Iterating dt3.Rows without ToTable would ignore the
        ' view's order. Busy dates therefore choose from the largest pool of still-free teachers.
        dt3.DefaultView.Sort = "noofsups DESC"
        dt3 = dt3.DefaultView.ToTable()

        ' tblExams_SubjectOfficialName_ is loaded only when not yet present and maps each
        ' ExamsSubject to SubjectCode values.
        If IsNothing(tblExams_SubjectOfficialName_) Then CopyTabletblExams_SubjectOfficialName_()
        ' Used both as SubjectCode values to match against and as specialty names in the
        ' 'Ακουστικό' fallback query.
        Dim langs() As String = {"Αγγλικών", "Γαλλικών", "Γερμανικών", "Ισπανικών", "Ιταλικών", "Ρωσσικών", "Τουρκικών"}

        ' First phase: categories are handled one at a time across all sessions, in this order. A
        ' teacher taken for an earlier category on a date is excluded from later ones on that
        ' date.
        Dim extraRoomsSups() As String = {"Διευκολύνσεις", "Ορθογραφία", "Μεταγραφέας", "Ακουστικό", "Επιτήρηση"}
        For Each es In extraRoomsSups
            For Each row As DataRow In dt3.Rows
                Dim dt00 As Date = row("dt")
                Dim dt01 As Date = row("tm")

                ' ProgressBar1 tracks the rooms of one session and is reset for each session.
                ProgressBar1.Value = 0
                ' Unassigned extra rooms of this category at this session. Matching the start time
                ' with LIKE 'HH:mm%' accepts stored times that carry seconds after the minutes.
                sql = "SELECT [tblExams_ExtraRoomsID],[ExamRoom],[Comment],[ExamDate],[StartTime],[Supervisor],[ExamsSubject] FROM [tblExams_ExtraRooms] WHERE Comment='" & es & "' AND ExamDate='" & dt00.ToString("yyyy/MM/dd") & "' AND StartTime like '" & dt01.ToString("HH:mm") & "%' AND Supervisor='' AND ExamDate>='" & dateStart1 & "'"
                dt = RunSqlAccessR(sql, -10, 0)

                ProgressBar1.Maximum = dt.Rows.Count
                For Each row2 As DataRow In dt.Rows
                    ProgressBar1.Value += 1
                    Dim sub2pass As String = row2!ExamsSubject
                    Dim tblExams_SubjectOfficialName = (From so As DataRow
                                                        In tblExams_SubjectOfficialName_
                                                        Where so!ExamsSubject = sub2pass
                                                        Select so!SubjectCode).ToList()
                    Dim tblExams_SubjectOfficialName_langsLst As List(Of Object)
                    If tblExams_SubjectOfficialName.Count > 0 Then
                        tblExams_SubjectOfficialName_langsLst = (From so As DataRow
                  In tblExams_SubjectOfficialName_ Where
        langs.Contains(so!SubjectCode) _
                                                                 AndAlso so!ExamsSubject = sub2pass
                            Select so!ExamsSubject).Distinct.ToList
                        If tblExams_SubjectOfficialName_langsLst.Count = 1 Then sub2pass = tblExams_SubjectOfficialName_langsLst.Item(0)
                    End If


                    ' Date and time stay as the stored text and are pasted into the candidate
                    ' queries, so they match the same stored form.
                    Dim dt0 As String = row2!ExamDate
                    Dim tm0 As String = row2!StartTime
                    Dim id As Integer = row2!tblExams_ExtraRoomsID
                    Dim er As String = row2!ExamRoom

                    '' το παρακάτω για να μην πάει ο ένας να επιτηρεί μονός μέσα στο μεγάλο αμφιθέατρο
                    If es = "Επιτήρηση" And sub2pass = "Εμπορ-Marketing κατ (Β)" Then
                        ' For this subject under 'Επιτήρηση', candidates come from any specialty
                        ' held by a teacher of a subject containing 'Πληροφορική', with the same
                        ' date and availability exclusions as the general query.
                        sql = "SELECT DISTINCT FullName AS [TeacherName] FROM teachers JOIN tblUsers ON userPMP=PMP WHERE userSpecialty IN (SELECT DISTINCT userSpecialty FROM tblUsers JOIN teachers ON userPMP=PMP WHERE FullName IN (SELECT TeacherName FROM " & TimeTable2Use & " WHERE Subject like '%Πληροφορική%'))
                                AND FullName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
                                AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                    Else
                        ' Candidates are teachers of the room's subject who have no availability
                        ' entry of 0 or 2 for this session and are not yet a supervisor anywhere
                        ' on this date, in either table.
                        sql = "SELECT DISTINCT [TeacherName] FROM " & TimeTable2Use & " WHERE Subject='" & sub2pass.Replace("'", "''") & "' AND TeacherName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
                                AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                    End If
                    Dim dtX As DataTable = RunSqlAccessR(sql, -10, 0)
                    If dtX.Rows.Count = 0 Then
                        ' Αν το μάθημα δεν το διδάσκει κανείς (Πρόβλημα με τις επιλογές)
                        sql = "SELECT DISTINCT FullName AS [TeacherName] FROM teachers JOIN tblUsers ON userPMP=PMP WHERE userSpecialty IN (SELECT DISTINCT userSpecialty FROM tblUsers JOIN teachers ON userPMP=PMP WHERE FullName IN (SELECT TeacherName FROM " & TimeTable2Use & " WHERE Subject='" & sub2pass.Replace("'", "''") & "'))
                                AND FullName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
                                AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                        ' The re-query widens the pool to teachers who share a specialty with the
                        ' subject's teachers, keeping the same exclusions.
                        dtX = RunSqlAccessR(sql, -10, 0)
                    End If

                    ' For 'Ακουστικό', a last fallback takes teachers whose specialty is one of
                    ' langs. Join turns the array into a quoted, comma-separated IN list.
                    If es = "Ακουστικό" And dtX.Rows.Count = 0 Then
                        sql = "SELECT DISTINCT FullName AS [TeacherName] FROM teachers JOIN tblUsers ON userPMP=PMP WHERE userSpecialty IN ('" & Join(langs, "','") & "')
AND FullName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
            AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                        dtX = RunSqlAccessR(sql, -10, 0)
                    End If
                    ' No ranking in this phase: the first row returned is taken, so the choice
                    ' follows the database's row order. If every query returned nothing, the room
                    ' stays unassigned.
                    If dtX.Rows.Count > 0 Then
                        Dim msg As String = dtX.Rows.Item(0).Item("TeacherName")
                        Dim dtX1 As DataTable = Nothing
                        ' For 'Διευκολύνσεις', the same teacher is written to every
                        ' still-unassigned extra room with this room, session and subject whose
                        ' Comment is not 'Επιτήρηση', the current row included. Those rows then no
                        ' longer match Supervisor='' when later categories in extraRoomsSups query
                        ' this session.
                        If es = "Διευκολύνσεις" Then
                            sql = "SELECT [tblExams_ExtraRoomsID],[ExamRoom],[Comment],[ExamDate],[StartTime],[Supervisor],[ExamsSubject] FROM [tblExams_ExtraRooms] WHERE Supervisor='' AND ExamRoom='" & er.Replace("'", "''") & "' AND ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND Comment<>'Επιτήρηση' AND ExamsSubject='" & sub2pass.Replace("'", "''") & "'"
                            dtX1 = RunSqlAccessR(sql, -10, 0)
                        End If
                        If Not IsNothing(dtX1) AndAlso dtX1.Rows.Count > 0 Then
                            For Each row5 As DataRow In dtX1.Rows
                                id = row5!tblExams_ExtraRoomsID
                                sql = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & msg.Replace("'", "''") & "' WHERE tblExams_ExtraRoomsID =" & id
                                RunSqlAccessR(sql, -10, 0)
                            Next
                        Else
                            ' Otherwise only the current extra room, found by its id, receives the
                            ' teacher.
                            sql = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & msg.Replace("'", "''") & "' WHERE tblExams_ExtraRoomsID =" & id
                            RunSqlAccessR(sql, -10, 0)
                        End If

                        ' For 'Ακουστικό', the teacher also becomes supervisor of every student
                        ' row examined in the same room, date and start time. The start time here
                        ' is taken from tblExams_Subjects.
                        If es = "Ακουστικό" Then
                            Dim sql01 As String = "SELECT tblExams_StudentsID
                        FROM tblExams_Students
                        JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                        JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                        WHERE ExamDate='" & dt0 & "' AND tblExams_Subjects.StartTime = '" & tm0 & "' AND ExamRoom='" & er.Replace("'", "''") & "'"
                            sql = "UPDATE tblExams_Students SET Supervisor = '" & msg.Replace("'", "''") & "' WHERE tblExams_StudentsID IN (" & sql01 & ")"
                            RunSqlAccessR(sql, -10, 0)
                        End If

                    End If

                Next
            Next
        Next

        ' Second phase: the single subject listed is handled in student rooms rather than extra
        ' rooms, with quotas used to rank candidates.
        Dim langsExit() As String = {"Εμπορ-Marketing κατ (Β)"}
        For Each es In langsExit
            For Each row As DataRow In dt3.Rows
                Dim dt00 As Date = row("dt")
                Dim dt01 As Date = row("tm")

                ProgressBar1.Value = 0
                ' Unassigned student rows of this subject at this session, reduced by DISTINCT to
                ' room, date, time and subject.
                sql = "SELECT DISTINCT [Supervisor],[ExamRoom],[ExamDate],[StartTime],[Supervisor],[tblExams_Students].[ExamsSubject] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='' AND [tblExams_Students].[ExamsSubject]='" & es & "' AND ExamDate='" & dt00.ToString("yyyy/MM/dd") & "' AND StartTime like '" & dt01.ToString("HH:mm") & "%' AND ExamDate>='" & dateStart1 & "' ORDER BY ExamDate, StartTime"
                dt = RunSqlAccessR(sql, -10, 0)

                ProgressBar1.Maximum = dt.Rows.Count
                For Each row4 As DataRow In dt.Rows
                    ProgressBar1.Value += 1
                    Dim sub2pass As String = row4!ExamsSubject
                    Dim dt0 As String = row4!ExamDate
                    Dim tm0 As String = row4!StartTime
                    Dim er As String = row4!ExamRoom

                    If es = "Εμπορ-Marketing κατ (Β)" Then
                        ' Candidates are the subject's teachers under the usual exclusions. The
                        ' 0.0 and 0 literals create the supsleft and TimesAway columns that the
                        ' loop below fills.
                        sql = "SELECT DISTINCT [TeacherName], 0.0 AS supsleft, 0 AS TimesAway FROM " & TimeTable2Use & " WHERE Subject='" & sub2pass.Replace("'", "''") & "' AND TeacherName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
                                        AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                        Dim dtX As DataTable = RunSqlAccessR(sql, -10, 0)
                        If dtX.Rows.Count = 0 Then
                            ' If no teacher of the subject is free, any free teacher with
                            ' specialty 'Εμπορικών/Οικονομικών' is considered.
                            sql = "SELECT DISTINCT FullName AS [TeacherName], 0.0 AS supsleft, 0 AS TimesAway FROM teachers JOIN tblUsers ON userPMP=PMP WHERE userSpecialty = 'Εμπορικών/Οικονομικών'
                                        AND FullName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2))
                                        AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND FullName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                            dtX = RunSqlAccessR(sql, -10, 0)
                        End If
                        For Each rowt As DataRow In dtX.Rows
                            Dim tchFullName As String = rowt!TeacherName
                            Dim tchFullNameSql As String = tchFullName.Replace("'", "''")
                            Dim dt2rows As DataRow() = dt2teacher.Select("FullName='" & tchFullNameSql & "'")
                            Dim totalavailable As Integer = 0
                            ' The quota comes from dt2teacher. A name missing from the teachers
                            ' table gets 0, so its supsleft cannot be positive and it is never
                            ' chosen in this phase.
                            If dt2rows.Length > 0 Then totalavailable = dt2rows(0).Item("TotalAvailable") ' Επαλήθευση με το πόσες παρουσίες έχει
                            ' Distinct sessions from the start date in which the teacher already
                            ' supervises student rooms. Extra-room duties are not counted in this
                            ' phase.
                            sql = "SELECT COUNT(*) AS noofsups FROM (SELECT ExamDate, StartTime FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='" & tchFullNameSql & "' AND ExamDate>='" & dateStart1 & "' GROUP BY ExamDate, StartTime ) AS Set01"
                            Dim dtm As DataTable = RunSqlAccessR(sql, -10, 0)
                            Dim supspright As Integer = 0
                            Dim dtmrows As DataRow() = dtSupsPerStudentPerSub.Select("FullName='" & tchFullNameSql & "'")
                            ' The paper credit cnt / maxpapers is stored in an Integer, so it is
                            ' rounded to the nearest whole number with ties to even. 22 / 15 =
                            ' 1.47 counts as 1, and 23 / 15 = 1.53 as 2.
                            If dtmrows.Length > 0 Then supspright = Val(dtmrows(0).Item("cnt").ToString) / maxpapers
                            If dtm.Rows.Count > 0 Then supspright += dtm.Rows(0).Item("noofsups")
                            ' Remaining quota scaled by the regular-supervision share: quota 4,
                            ' credit 2 and 1 session done give (4 - 3) * 0.8 = 0.8.
                            rowt!supsleft = (totalavailable - supspright) * factorTotal
                            ' TimesAway counts the distinct room sessions from the start date for
                            ' which the teacher has any availability entry, whatever its value.
                            ' Higher counts rank first.
                            sql = "SELECT TeacherName, COUNT(*) AS cnt FROM (SELECT TeacherName, Count(*) AS cnt FROM [tblExams_AvailableTeachers]
          JOIN tblExams_TimeTable ON tblExams_AvailableTeachers.ExamDate=tblExams_TimeTable.ExamDate AND tblExams_AvailableTeachers.StartTime=tblExams_TimeTable.StartTime
  JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
        WHERE tblExams_TimeTable.ExamDate>='" & dateStart1 & "' AND ExamRoom<>''
        GROUP BY TeacherName, tblExams_TimeTable.ExamDate, tblExams_TimeTable.StartTime) AS Set01
          WHERE TeacherName='" & tchFullNameSql & "' GROUP BY TeacherName ORDER BY cnt DESC, TeacherName"
                            Dim dt88 As DataTable = RunSqlAccessR(sql, -10, 0)
                            If dt88.Rows.Count > 0 Then
                                rowt!TimesAway = dt88.Rows(0).Item("cnt")
                            Else
                                rowt!TimesAway = 0
                            End If

                        Next
                        ' Sorted by TimesAway and then remaining quota, both descending, and
                        ' materialised so the loop below walks that order.
                        dtX.DefaultView.Sort = "TimesAway DESC, supsleft DESC"
                        dtX = dtX.DefaultView.ToTable

                        ' The first candidate in that order with positive supsleft supervises
                        ' every student row in this room, date and start time. If none qualifies,
                        ' the room stays empty. The last phase then picks it up under 'Επιτήρηση',
                        ' which selects all unassigned student rooms.
                        For Each row7 As DataRow In dtX.Rows
                            Dim tchr As String = row7!TeacherName
                            If row7!supsleft > 0 Then
                                Dim sql01 As String = "SELECT tblExams_StudentsID
                                FROM tblExams_Students
                                JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                                JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                                WHERE ExamDate='" & dt0 & "' AND tblExams_Subjects.StartTime = '" & tm0 & "' AND ExamRoom='" & er.Replace("'", "''") & "'"
                                sql = "UPDATE tblExams_Students SET Supervisor = '" & tchr.Replace("'", "''") & "' WHERE tblExams_StudentsID IN (" & sql01 & ")"
                                RunSqlAccessR(sql, -10, 0)
                                Exit For
                            End If
                        Next

                    End If
                Next
            Next

        Next

        ' Last phase. ProgressBar2 counts category-session steps, and the check below raises
        ' Maximum before Value would pass it.
        ProgressBar2.Value = 0
        ' 'Επιτήρηση' means student rooms. 'Επιτήρηση_Extra' is only a label within this loop for
        ' extra rooms whose Comment is 'Επιτήρηση'. The other values are matched against Comment
        ' directly.
        Dim examRooms() As String = {"Επιτήρηση", "Επιτήρηση_Extra", "Διάδρομος", "Αναπλήρωση", "Παγκύπριες"}
        ProgressBar2.Maximum = selDate.Count * examRooms.Length
        For Each es In examRooms
            For Each rowDT As DataRow In dt3.Rows
                If ProgressBar2.Maximum = ProgressBar2.Value Then ProgressBar2.Maximum += 1
                ProgressBar2.Value += 1
                Dim dt00 As Date = rowDT("dt")
                Dim dt01 As Date = rowDT("tm")

                ' Category share used to scale quotas. 'Επιτήρηση_Extra' matches no Case and keeps
                ' 0, so its supsleft is always 0 and the choice falls back to supsleftgeneral
                ' below.
                Dim factor As Decimal = 0
                Select Case es
                    Case "Επιτήρηση"
                        factor = factorTotal
                    Case "Διάδρομος"
                        factor = factorDiadromos
                    Case "Αναπλήρωση"
                        factor = factorAnaplirswtes
                    Case "Παγκύπριες"
                        factor = factorPagkipries
                End Select

                ProgressBar1.Value = 0
                If es = "Επιτήρηση" Then
                    sql = "SELECT DISTINCT [Supervisor],[ExamRoom],[ExamDate],[StartTime],[Supervisor],[tblExams_Students].[ExamsSubject] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='' AND ExamDate='" & dt00.ToString("yyyy/MM/dd") & "' AND StartTime like '" & dt01.ToString("HH:mm") & "%' ORDER BY ExamDate, StartTime"
                ElseIf es = "Επιτήρηση_Extra" Then
                    sql = "SELECT [tblExams_ExtraRoomsID],[ExamRoom],[ExamDate],[StartTime],[Supervisor],[ExamsSubject]  FROM [tblExams_ExtraRooms] WHERE Comment='Επιτήρηση' AND ExamDate='" & dt00.ToString("yyyy/MM/dd") & "' AND StartTime like '" & dt01.ToString("HH:mm") & "%' AND Supervisor='' AND ExamDate>='" & dateStart1 & "' ORDER BY ExamDate, StartTime"
                Else
                    sql = "SELECT [tblExams_ExtraRoomsID],[ExamRoom],[Comment],[ExamDate],[StartTime],[Supervisor],[ExamsSubject] FROM [tblExams_ExtraRooms] WHERE Comment='" & es & "' AND Supervisor='' AND ExamDate='" & dt00.ToString("yyyy/MM/dd") & "' AND StartTime like '" & dt01.ToString("HH:mm") & "%' ORDER BY ExamDate, StartTime"
                End If
                dt = RunSqlAccessR(sql, -10, 0)

                ProgressBar1.Maximum = dt.Rows.Count
                For Each row3 As DataRow In dt.Rows
                    ProgressBar1.Value += 1
                    Dim sub2pass As String = row3!ExamsSubject
                    Dim dt0 As String = row3!ExamDate
                    Dim tm0 As String = row3!StartTime
                    Dim er As String = row3!ExamRoom

                    ' Under 'Επιτήρηση_Extra', rooms for these two subjects are skipped entirely
                    ' and stay unassigned by this method.
                    Dim et As String() = {"Εφ.Πληροφορικής κατ (Β)", "Εφ.Πληροφορικής κατ (Γ)"}
                    If Not (es = "Επιτήρηση_Extra" And et.Contains(sub2pass)) Then
                        ' Any teacher in the timetable table may be a candidate, subject to the
                        ' usual session and date exclusions. TimesAway is later read with Field(Of
                        ' Integer), which relies on the literal 0 producing an integer column.
                        sql = "SELECT DISTINCT [TeacherName], 0 AS supsleft, 0 AS TimesAway, 0 AS supsleftgeneral FROM " & TimeTable2Use & " WHERE TeacherName NOT IN (SELECT [TeacherName] FROM [tblExams_AvailableTeachers] WHERE ExamDate='" & dt0 & "' AND StartTime='" & tm0 & "' AND (available=0 or available=2)) AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & dt0 & "') AND TeacherName NOT IN (SELECT [Supervisor] FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & dt0 & "')"
                        Dim dtX As DataTable = RunSqlAccessR(sql, -10, 0)
                        For Each rowt As DataRow In dtX.Rows
                            Dim tchFullName As String = rowt!TeacherName
                            Dim tchFullNameSql As String = tchFullName.Replace("'", "''")
                            Dim dt2rows As DataRow() = dt2teacher.Select("FullName='" & tchFullNameSql & "'")
                            Dim totalavailable As Integer = 0
                            ' Unlike the previous phase, done sessions here include extra-room
                            ' duties. UNION merges a date and start time that appears in both
                            ' tables into one session.
                            If dt2rows.Length > 0 Then totalavailable = Val(dt2rows(0).Item("TotalAvailable")) ' Επαλήθευση με το πόσες παρουσίες έχει
                            sql = "SELECT COUNT(*) AS noofsups FROM (SELECT ExamDate, StartTime FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='" & tchFullNameSql & "' AND ExamDate>='" & dateStart1 & "' GROUP BY ExamDate, StartTime UNION SELECT ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Supervisor='" & tchFullNameSql & "' AND ExamDate>='" & dateStart1 & "'  GROUP BY ExamDate, StartTime) AS Set01"
                            Dim dtm As DataTable = RunSqlAccessR(sql, -10, 0)
                            Dim supspright As Integer = 0
                            Dim dtmrows As DataRow() = dtSupsPerStudentPerSub.Select("FullName='" & tchFullNameSql & "'")
                            If dtmrows.Length > 0 Then supspright = Val(dtmrows(0).Item("cnt").ToString) / maxpapers
                            If dtm.Rows.Count > 0 Then supspright += dtm.Rows(0).Item("noofsups")

                            ' supsleftgeneral is the overall remaining quota, kept at 0 when it
                            ' would not be positive: quota 4 and 3 done give 1.
                            rowt!supsleftgeneral = 0

                            If totalavailable - supspright > 0 Then
                                rowt!supsleftgeneral = (totalavailable - supspright)

                                ' A category-specific count replaces the general one. For
                                ' 'Επιτήρηση' it covers student-room sessions plus 'Επιτήρηση'
                                ' extra rooms; otherwise it covers only extra rooms with this
                                ' Comment. Paper credit is added back only for 'Επιτήρηση'.
                                If es = "Επιτήρηση" Then
                                    sql = "SELECT COUNT(*) AS noofsups FROM (SELECT ExamDate, StartTime FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='" & tchFullNameSql & "' AND ExamDate>='" & dateStart1 & "' GROUP BY ExamDate, StartTime UNION SELECT ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Supervisor='" & tchFullNameSql & "' AND Comment='" & es & "' AND ExamDate>='" & dateStart1 & "' GROUP BY ExamDate, StartTime) AS Set01"
                                Else
                                    sql = "SELECT COUNT(*) AS noofsups FROM (SELECT ExamDate, StartTime FROM tblExams_ExtraRooms WHERE Supervisor='" & tchFullNameSql & "' AND Comment='" & es & "' AND ExamDate>='" & dateStart1 & "'  GROUP BY ExamDate, StartTime) AS Set01"
                                End If
                                dtm = RunSqlAccessR(sql, -10, 0)
                                supspright = 0
                                dtmrows = dtSupsPerStudentPerSub.Select("FullName='" & tchFullNameSql & "'")
                                If dtmrows.Length > 0 And es = "Επιτήρηση" Then supspright = Val(dtmrows(0).Item("cnt").ToString) / maxpapers
                                If dtm.Rows.Count > 0 Then supspright += dtm.Rows(0).Item("noofsups")


                                ' The category quota is the overall quota times the share, rounded
                                ' up and at least 1. Quota 4 with factorDiadromos 0.08 gives
                                ' Ceiling(0.32) = 1, so a teacher who has already done one
                                ' corridor has (1 - 1) * 0.08 = 0 left.
                                totalavailable = Math.Ceiling(totalavailable * factor)
                                If totalavailable = 0 Then totalavailable = 1
                            End If
                            ' When the overall remainder was not positive, the unscaled quota and
                            ' the general count are used here. supsleft is then zero or below, and
                            ' supsleftgeneral is 0.
                            rowt!supsleft = (totalavailable - supspright) * factor
                            ' The same TimesAway measure as in the second phase, with the
                            ' start-date filter applied after grouping.
                            sql = "SELECT TeacherName, COUNT(*) AS cnt FROM (SELECT TeacherName, Count(*) AS cnt, tblExams_TimeTable.ExamDate FROM [tblExams_AvailableTeachers]
  JOIN tblExams_TimeTable ON tblExams_AvailableTeachers.ExamDate=tblExams_TimeTable.ExamDate AND tblExams_AvailableTeachers.StartTime=tblExams_TimeTable.StartTime
    JOIN tblExams_Students ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  WHERE ExamRoom<>''
  GROUP BY TeacherName, tblExams_TimeTable.ExamDate, tblExams_TimeTable.StartTime) AS Set01
  WHERE TeacherName='" & tchFullNameSql & "' AND ExamDate>='" & dateStart1 & "' GROUP BY TeacherName ORDER BY cnt DESC, TeacherName"
                            Dim dt88 As DataTable = RunSqlAccessR(sql, -10, 0)
                            If dt88.Rows.Count > 0 Then
                                rowt!TimesAway = dt88.Rows(0).Item("cnt")
                            Else
                                rowt!TimesAway = 0
                            End If

                        Next

                        dtX.DefaultView.Sort = "TimesAway DESC, supsleft DESC, supsleftgeneral DESC"
                        dtX = dtX.DefaultView.ToTable
                        Dim dtTimeTable As DataTable = Nothing
                        Dim sqlTimeTable As String = "SELECT * FROM " & TimeTable2Use
                        dtTimeTable = RunSqlAccessR(sqlTimeTable, -10, 0)
                        ' Refresh the cached subject and timetable copies before the per-teacher
                        ' lookups of examined subjects below.
                        CopyTabletblExams_Subjects_()
                        CopyTabletblExams_TimeTable_()
                        ' Exetazomeno_sort ranks closeness to the dates on which the teacher's own
                        ' subjects are examined. It is 1 by default, 2 when this session's date is
                        ' the fourth weekday after one of those dates, and 3 when it is the
                        ' weekday just before one. Values are only raised, so 3 wins over 2 across
                        ' several exam dates.
                        dtX.Columns.Add("Exetazomeno_sort", GetType(Integer))
                        For Each row8 As DataRow In dtX.Rows
                            Dim dtExamed As DataTable = whenTeacherHasExamedSubject(row8!TeacherName)
                            row8!Exetazomeno_sort = 1
                            If dtExamed.Rows.Count > 0 Then
                                For Each row9 As DataRow In dtExamed.Rows
                                    Dim examedDate As Date = row9!ExamDate
                                    Dim thisDate As Date = dt0
                                    ' Weekend days are skipped when counting, so for an exam on a
                                    ' Monday the fourth weekday after is Friday of that week.
                                    Dim daysNo As Integer = 4
                                    Dim daysCount As Integer = 0
                                    While daysCount < daysNo
                                        examedDate = examedDate.AddDays(1)
                                        If examedDate.DayOfWeek <> DayOfWeek.Saturday AndAlso examedDate.DayOfWeek <> DayOfWeek.Sunday Then daysCount += 1
                                    End While
                                    If thisDate = examedDate Then
                                        If row8!Exetazomeno_sort <= 2 Then row8!Exetazomeno_sort = 2
                                    End If
                                    ' One weekday back from a Monday skips Sunday and Saturday and
                                    ' lands on the previous Friday.
                                    daysNo = 1
                                    daysCount = 0
                                    examedDate = row9!ExamDate
                                    While daysCount < daysNo
                                        examedDate = examedDate.AddDays(-1)
                                        If examedDate.DayOfWeek <> DayOfWeek.Saturday AndAlso examedDate.DayOfWeek <> DayOfWeek.Sunday Then daysCount += 1
                                    End While
                                    If thisDate = examedDate Then
                                        If row8!Exetazomeno_sort <= 3 Then row8!Exetazomeno_sort = 3
                                    End If
                                Next
                            End If
                        Next
                        ' Final order: teachers away from their own exam dates first, then
                        ' TimesAway, category remainder and overall remainder, all descending
                        ' except the first key.
                        dtX.DefaultView.Sort = "Exetazomeno_sort ASC, TimesAway DESC, supsleft DESC, supsleftgeneral DESC"
                        dtX = dtX.DefaultView.ToTable

                        If pass = 1 Then
                            ' pass 1 keeps only teachers with at least one availability entry. An
                            ' empty result becomes an empty clone, so no one is assigned to this
                            ' room in this run.
                            Dim tblres = (From row In dtX Where row.Field(Of Integer)("TimesAway") > 0).Select(Function(row) row).ToList()
                            If tblres.Any() Then
                                dtX = tblres.CopyToDataTable()
                            Else
                                ' Handle the case where no rows are found
                                dtX = dtX.Clone()
                            End If
                        ElseIf pass = 2 Then
                            ' pass 2 keeps only teachers with no own exam on the flagged
                            ' neighbouring weekdays.
                            Dim tblres = (From row In dtX Where row.Field(Of Integer)("Exetazomeno_sort") = 1).Select(Function(row) row).ToList()
                            If tblres.Any() Then
                                dtX = tblres.CopyToDataTable()
                            Else
                                ' Handle the case where no rows are found
                                dtX = dtX.Clone()
                            End If
                        ElseIf pass = 3 Then
                            ' With balance, pass 3 drops TimesAway and exam proximity from the
                            ' order and ranks purely by remaining quota.
                            If balance Then
                                dtX.DefaultView.Sort = "supsleft DESC, supsleftgeneral DESC"
                                dtX = dtX.DefaultView.ToTable
                            End If
                        ElseIf pass = 4 Then

                            ' pass 4 gives everyone supsleftgeneral 1. When nobody has category
                            ' quota left, the first candidate in the sorted order is then taken
                            ' however much quota they have used.
                            For Each row444 As DataRow In dtX.Rows
                                row444!supsleftgeneral = 1
                            Next
                        End If


                        If es = "Επιτήρηση" Then
                            Dim noSupsON = "supsleft"

                            ' The category remainder decides while any candidate still has some;
                            ' otherwise the overall remainder does. In both cases the first row in
                            ' sorted order with a positive value wins.
                            If dtX.Select("supsleft>0").Count = 0 Then
                                noSupsON = "supsleftgeneral"
                            End If

                            For Each rowt As DataRow In dtX.Rows
                                Dim tchr As String = rowt!TeacherName
                                ' The chosen teacher is written to every student row examined in
                                ' this room at this date and start time, and the search stops.
                                If rowt(noSupsON) > 0 Then
                                    Dim sql01 As String = "SELECT tblExams_StudentsID
                        FROM tblExams_Students
                        JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
                        JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject
                        WHERE ExamDate='" & dt0 & "' AND tblExams_Subjects.StartTime = '" & tm0 & "' AND ExamRoom='" & er.Replace("'", "''") & "'"
                                    sql = "UPDATE tblExams_Students SET Supervisor = '" & tchr.Replace("'", "''") & "' WHERE tblExams_StudentsID IN (" & sql01 & ")"
                                    RunSqlAccessR(sql, -10, 0)
                                    Exit For
                                End If
                            Next
                        Else
                            Dim noSupsON = "supsleft"

                            If dtX.Select("supsleft>0").Count = 0 Then
                                noSupsON = "supsleftgeneral"
                            End If

                            For Each rowt As DataRow In dtX.Rows
                                Dim tchr As String = rowt!TeacherName
                                ' Extra rooms are assigned one row at a time, by the id of the
                                ' current row.
                                Dim id As Integer = row3!tblExams_ExtraRoomsID
                                If rowt(noSupsON) > 0 Then
                                    sql = "UPDATE tblExams_ExtraRooms SET Supervisor = '" & tchr.Replace("'", "''") & "' WHERE tblExams_ExtraRoomsID =" & id
                                    RunSqlAccessR(sql, -10, 0)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next
        ' Reset both progress bars, then call the selection-changed handler directly with no
        ' sender or event arguments before restoring the cursor.
        ProgressBar2.Value = 0
        ProgressBar1.Value = 0
        DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class
