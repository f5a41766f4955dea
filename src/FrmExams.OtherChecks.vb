' Runs exam-scheduling consistency checks against the database and shows each result in a grid,
' alongside a few maintenance actions. Showing a tab rebuilds its data: the supervisor tab fills
' the teacher combo and two fixed conflict grids, and the checks tab fills a key/label combo whose
' selection picks one of nine SQL checks. Each query goes through RunSqlAccessR, whose DataTable
' result is bound straight to a grid. Combo handlers are detached while data sources are rebound
' and reattached afterwards. Selecting a row of check 8 fills a second grid with rooms at the same
' slot that hold none of that teacher's students. Other handlers delete exam subjects missing from
' the timetable and pass the listed students and subjects to FrmAddActivity.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves both tabs, so each Visible test below runs on its own; a page is reloaded
    ''' from the database every time it becomes visible, and hiding it does nothing.
    ''' </summary>
    Private Sub TabPage19_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage19.VisibleChanged, TabPage20.VisibleChanged
        If TabPage19.Visible Then
            Me.Cursor = Cursors.WaitCursor

            ' Distinct non-blank supervisor names from both assignment tables; UNION removes names
            ' that appear in both.
            Dim str As String = "SELECT Supervisor FROM tblExams_Students WHERE Supervisor<>'' UNION SELECT Supervisor FROM tblExams_ExtraRooms WHERE Supervisor<>'' ORDER BY Supervisor"
            Dim DT As DataTable = RunSqlAccessR(str)
            ' Binding a DataSource can raise SelectedIndexChanged, so the handler is detached to
            ' keep the per-teacher date query from running during binding and reattached right
            ' after.
            RemoveHandler cmbTeachers.SelectedIndexChanged, AddressOf cmbTeachers_SelectedIndexChanged
            cmbTeachers.DataSource = DT
            AddHandler cmbTeachers.SelectedIndexChanged, AddressOf cmbTeachers_SelectedIndexChanged
            cmbTeachers.DisplayMember = "Supervisor"

            ' Finds supervisors booked for more than one distinct time/room slot on the same date.
            ' Set1 holds one row per supervisor, date, start time and room from both tables, with
            ' UNION dropping exact repeats. Grouping by date and supervisor then counts slots: a
            ' supervisor in room 3 at 09:00 and room 5 at 11:00 on one date gets cnt 2 and is
            ' listed, while a supervisor appearing twice for the same room and time counts once.
            str = "SELECT ExamDate AS [Ημερ. Εξέτασης], Supervisor AS Επιτηρητής, cnt AS [Αρ. Επιτηρήσεων] FROM
(
SELECT Set1.ExamDate, set1.Supervisor, COUNT(*) AS cnt FROM
(
SELECT DISTINCT [tblExams_Students].[Supervisor]
	  ,tblExams_TimeTable.ExamDate
	  ,tblExams_TimeTable.StartTime,ExamRoom
  FROM [tblExams_Students]
  JOIN tblExams_TimeTable on tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject

  
  UNION
  SELECT [tblExams_ExtraRooms].[Supervisor]
	  ,[tblExams_ExtraRooms].ExamDate
	  ,[tblExams_ExtraRooms].StartTime,ExamRoom
  FROM [tblExams_ExtraRooms]

  
  ) AS Set1
  GROUP BY Set1.ExamDate,set1.Supervisor
  ) AS Set2
  WHERE cnt>1 and Supervisor<>''"
            DT = RunSqlAccessR(str)
            dgvDoubleSups.DataSource = DT
            dgvDoubleSups.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            ' Lists supervisors who watch their own child: a student's father or mother mobile
            ' must equal the user's TeMobile, and that student's exam row must name the teacher's
            ' FullName as supervisor. Blank mobiles are excluded so empty phone fields never match
            ' each other. Style 108 keeps hh:mm of the start time and style 103 shows the date as
            ' dd/mm/yyyy.
            str = "SELECT FullName AS Ονοματεπώνυμο, ExamRoom AS Αίθουσα, tblExams_Students.ExamsSubject AS Μάθημα, CONVERT(VARCHAR(5),StartTime,108) AS [Ώρα Έναρξης], tblRegistration_Students.AM AS ΑΜ, CONVERT(VARCHAR(10),CONVERT(date,ExamDate),103) AS Ημερομηνία, LastName AS Επώνυμο, FirstName AS Όνομα

      
  FROM [tblUsers]
  JOIN tblRegistration_Students ON tblRegistration_Students.F_MobPhone=[TeMobile] OR tblRegistration_Students.[M_MobPhone]=[TeMobile]
  JOIN [Teachers] ON [Teachers].[PMP]=[userPMP]
  JOIN tblExams_Students ON tblExams_Students.AM=tblRegistration_Students.AM AND tblExams_Students.Supervisor=FullName
  JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  
  WHERE [TeMobile]<>''"
            DT = RunSqlAccessR(str)
            dgvSup2Child.DataSource = DT
            dgvSup2Child.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Me.Cursor = Cursors.Default
        End If

        If TabPage20.Visible Then
            Me.Cursor = Cursors.WaitCursor

            'Fill Checks List
            Dim DT As New DataTable
            ' The key column becomes ValueMember, so the checks handler branches on this key and
            ' not on list position.
            DT.Columns.Add("value", Type.GetType("System.String"))
            DT.Columns.Add("key", Type.GetType("System.Int32"))

            Dim Dict As New Dictionary(Of Integer, String) From {
                {0, "Μαθητές χωρίς αίθουσα ή επιτηρητή"},
                {1, "Άλλα καθήκοντα χωρίς επιτηρητή"},
                {2, "Αίθουσες χωρίς επιτηρητή"},
                {3, "Επιτηρητές-Διευκολύνσεις"},
                {4, "Μέγιστος αριθμός μαθητών ανά αίθουσα"},
                {5, "Επιτηρητές που ΔΕΝ ανήκουν στο Σχολείο"},
                {6, "Αίθουσες ανά ημερομηνία και ώρα"},
                {7, "Επιτηρητές σε μέρες που δεν είναι διαθέσιμοι"},
                {8, "Επιτηρητές σε μάθημα+μαθητές τους"}
            }


            ' Each dictionary entry becomes one combo row, so the combo lists the checks in the
            ' order they are enumerated here.
            For Each kvp As KeyValuePair(Of Integer, String) In Dict
                Dim newRow As DataRow = DT.NewRow()
                newRow("value") = kvp.Value
                newRow("key") = kvp.Key
                DT.Rows.Add(newRow)
            Next


            ' Detached so binding the new list does not run a check while the source is half set;
            ' it is reattached once DisplayMember and ValueMember are in place.
            RemoveHandler cbOtherChecks.SelectedIndexChanged, AddressOf cbOtherChecks_SelectedIndexChanged
            cbOtherChecks.DataSource = DT
            cbOtherChecks.DisplayMember = "value"
            cbOtherChecks.ValueMember = "key"
            AddHandler cbOtherChecks.SelectedIndexChanged, AddressOf cbOtherChecks_SelectedIndexChanged

            ' Because the event was detached during binding, the handler is called once by hand so
            ' the currently selected check shows its result at once.
            cbOtherChecks_SelectedIndexChanged(cbOtherChecks, Nothing)

            Me.Cursor = Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' Builds the SQL for the selected check key and binds its result to dgvOtherChecks. Both grids
    ''' are cleared first, so rooms from an earlier check-8 row never stay in the detail grid.
    ''' </summary>
    Private Sub cbOtherChecks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbOtherChecks.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor

        Dim str As String = ""
        dgvOtherChecks.DataSource = Nothing
        dgvOtherChecks_ExtraInfo.DataSource = Nothing

        ' SelectedValue is an Object; when it is Nothing, VB compares it as 0, so the key-0 SQL is
        ' still built, and only the test further down keeps it from running.
        Select Case cbOtherChecks.SelectedValue
            Case 0
                ' Check 0: exam rows where either the supervisor or the room is blank, joined to
                ' Students for names.
                str = "SELECT tblExams_Students.[AM] AS ΑΜ, LastName AS Επώνυμο, FirstName AS Όνομα, ExamsSubject  AS Μάθημα, facilities  AS Διευκλύνσεις, ExamRoom  AS Αίθουσα, Supervisor AS Επιτηρητής
  FROM [tblExams_Students]
  JOIN Students ON Students.AM=tblExams_Students.AM
  WHERE Supervisor='' or ExamRoom='' ORDER BY ExamRoom, Επώνυμο, Όνομα, ΑΜ"
            Case 1
                ' Check 1: extra duties and rooms that still have a blank supervisor, in date and
                ' time order.
                str = "SELECT ExamRoom AS [Αίθουσα/Καθήκον], Comment AS Τύπος, ExamDate AS Ημερομηνία, StartTime AS [Ώρα Έναρξης], Supervisor AS Επιτηρητής, ExamsSubject AS Μάθημα
  FROM [tblExams_ExtraRooms]
  where [Supervisor]='' ORDER BY ExamDate, StartTime, [tblExams_ExtraRooms].[ExamsSubject], ExamRoom,Comment"
            Case 2
                ' Check 2: rooms that have students but a blank supervisor; DISTINCT folds all
                ' students of one room and subject into one row.
                str = "SELECT DISTINCT tblExams_Students.ExamsSubject AS Μάθημα, ExamDate AS Ημερομηνία, StartTime AS [Ώρα Έναρξης], ExamRoom AS Αίθουσα, Supervisor AS Επιτηρητής FROM [tblExams_Students]
JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject
  WHERE Supervisor='' AND ExamRoom<>'' ORDER BY ExamDate, StartTime, tblExams_Students.[ExamsSubject], ExamRoom"
            Case 3
                ' Check 3: rows from the facilities duties, united with the student supervision
                ' rows held in the same room for the same subject, so both kinds of assignment for
                ' one room sit together.
                str = "SELECT DISTINCT
      [tblExams_ExtraRooms].[ExamRoom] AS Αίθουσα

      ,[ExamDate] AS Ημερομηνία
      ,[StartTime] AS [Ώρα Έναρξης]
      ,[tblExams_ExtraRooms].[Supervisor] AS Επιτηρητής
	  ,Comment AS Σχόλια
      ,[tblExams_ExtraRooms].[ExamsSubject] AS Μάθημα
  FROM [tblExams_ExtraRooms]
  WHERE [Comment]='Διευκολύνσεις'

  UNION
  SELECT DISTINCT
      [tblExams_Students].[ExamRoom] AS Αίθουσα

      ,[ExamDate] AS Ημερομηνία
      ,[StartTime] AS [Ώρα Έναρξης]
      ,[tblExams_Students].[Supervisor] AS Επιτηρητής
	  ,'Επιτήρηση' AS Σχόλια
      ,[tblExams_Students].[ExamsSubject] AS Μάθημα
  FROM [tblExams_Students]
    JOIN [tblExams_ExtraRooms] ON tblExams_Students.ExamRoom=[tblExams_ExtraRooms].[ExamRoom] AND tblExams_Students.ExamsSubject=[tblExams_ExtraRooms].[ExamsSubject]
WHERE [Comment]='Διευκολύνσεις'	  
ORDER BY ExamDate, StartTime, [tblExams_ExtraRooms].[ExamsSubject], ExamRoom,Comment"
            Case 4
                ' Check 4: largest student count each room ever holds. Set0 counts students per
                ' room, date and subject. Within a room partition the room-based sort keys are
                ' equal, so the count decides the order and rn=1 is the biggest group. For
                ' example, room 5 with 12 students one day and 18 another shows 18. Numeric room
                ' names sort by value and other names follow by text.
                str = "  SELECT ExamRoom AS Αίθουσα, cnt AS [Μέγιστος αρ. Μαθητών] FROM
(
SELECT tblExams_Students.ExamsSubject, ExamRoom, Count(ExamRoom) AS cnt, ExamDate, ROW_NUMBER() OVER (PARTITION BY ExamRoom  ORDER BY CASE WHEN IsNumeric(ExamRoom)=1 THEN CAST(ExamRoom AS Int) END DESC, ExamRoom DESC, Count(ExamRoom) Desc) AS rn
  FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
  GROUP BY ExamRoom, ExamDate,tblExams_Students.ExamsSubject

  ) AS Set0
  WHERE Set0.rn=1
 ORDER BY CASE WHEN ISNUMERIC(ExamRoom)=1 THEN CAST(ExamRoom as int) END ASC, ExamRoom"
            Case 5
                ' Check 5: supervisor names from either table that match no teacher FullName,
                ' blanks excluded.
                str = "SELECT DISTINCT [Supervisor] AS [Όνομα Επιτηρητή]
  FROM [tblExams_Students] WHERE Supervisor NOT IN (SELECT [FullName] FROM [teachers]) AND Supervisor<>''
  UNION
  SELECT DISTINCT [Supervisor] FROM [tblExams_ExtraRooms] WHERE Supervisor NOT IN (SELECT [FullName] FROM [teachers]) AND Supervisor<>''
   
  order by supervisor"
            Case 6
                ' Check 6: every room, date, start time and subject group with its student count.
                ' There is no rn filter, so the list is not reduced to one row per room. Results
                ' sort by date, time, then numeric room value.
                str = "SELECT ExamRoom AS Αίθουσα, cnt AS [Μέγιστος αρ. Μαθητών], ExamDate AS Ημερομηνία, CONVERT(VARCHAR(5), CAST(StartTime As time), 108)  AS [Ώρα Έναρξης] FROM
(
SELECT tblExams_Students.ExamsSubject, ExamRoom, Count(ExamRoom) AS cnt, ExamDate, StartTime, ROW_NUMBER() OVER (PARTITION BY ExamRoom  ORDER BY CASE WHEN IsNumeric(ExamRoom)=1 THEN CAST(ExamRoom AS Int) END DESC, ExamRoom DESC, Count(ExamRoom) Desc) AS rn
  FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject
  GROUP BY ExamRoom, ExamDate, StartTime, tblExams_Students.ExamsSubject

  ) AS Set0

 ORDER BY ExamDate, StartTime, CASE WHEN ISNUMERIC(ExamRoom)=1 THEN CAST(ExamRoom as int) END ASC, ExamRoom"
            Case 7
                ' Check 7: each assignment whose supervisor, date and start time also appear
                ' together in tblExams_AvailableTeachers.
                str = "SELECT Supervisor AS Επιτηρητής, Set01.ExamsSubject AS [Μάθημα], tblExams_TimeTable.ExamDate AS [Ημερομηνία], tblExams_TimeTable.StartTime AS [Ώρα Έναρξης]  FROM
(SELECT Supervisor, ExamsSubject FROM tblExams_Students WHERE Supervisor<>''
UNION
SELECT Supervisor, ExamsSubject FROM tblExams_ExtraRooms WHERE Supervisor<>'') AS Set01
JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=Set01.ExamsSubject
JOIN tblExams_AvailableTeachers ON tblExams_AvailableTeachers.TeacherName=Set01.Supervisor AND tblExams_AvailableTeachers.ExamDate=tblExams_TimeTable.ExamDate AND  tblExams_AvailableTeachers.StartTime=tblExams_TimeTable.StartTime"
            Case 8
                ' Check 8: teachers supervising a subject they teach, with the number of their own
                ' students in that room. A student counts if their Class equals the teacher's
                ' TmSynd or they hold that TmSynd as a StudentChoices choice. Extra-room rows
                ' count only when Comment is the supervision value. The output columns keep the
                ' names TeacherName, ExamDate and StartTime because the row-selection handler
                ' looks them up by name.
                str = "WITH TeacherSubjects AS (
    SELECT DISTINCT
        TeacherName,
        TmSynd,
        Subject
    FROM TimeTable
)

-- 🔹 Conflicts from ExtraRooms (ONLY when Comment = 'Επιτήρηση')
SELECT
    TS.TeacherName,
    ER.ExamDate,
    ER.StartTime,
    ER.ExamRoom,
    ER.ExamsSubject,
    COUNT(DISTINCT S.AM) AS NumberOfStudentsInRoom,
    'ExtraRoom' AS Source
FROM TeacherSubjects TS
JOIN tblExams_ExtraRooms ER
    ON ER.Supervisor = TS.TeacherName
    AND ER.ExamsSubject = TS.Subject
    AND ER.Comment = N'Επιτήρηση'
JOIN tblExams_Students ES
    ON ES.ExamsSubject = ER.ExamsSubject
    AND ES.ExamRoom = ER.ExamRoom
JOIN Students S
    ON S.AM = ES.AM
    AND (
        S.Class = TS.TmSynd
        OR S.StudentID IN (
            SELECT SC.StudentID
            FROM StudentChoices SC
            WHERE SC.Choice = TS.TmSynd
        )
    )
GROUP BY
    TS.TeacherName,
    ER.ExamDate,
    ER.StartTime,
    ER.ExamRoom,
    ER.ExamsSubject

UNION

-- 🔹 Conflicts from Students (date/time from tblExams_TimeTable)
SELECT
    TS.TeacherName,
    ET.ExamDate,
    ET.StartTime,
    ES.ExamRoom,
    ES.ExamsSubject,
    COUNT(DISTINCT S.AM) AS NumberOfStudentsInRoom,
    'Students' AS Source
FROM TeacherSubjects TS
JOIN tblExams_Students ES
    ON ES.Supervisor = TS.TeacherName
    AND ES.ExamsSubject = TS.Subject
JOIN tblExams_TimeTable ET
    ON ET.ExamsSubject = ES.ExamsSubject
JOIN Students S
    ON S.AM = ES.AM
    AND (
        S.Class = TS.TmSynd
        OR S.StudentID IN (
            SELECT SC.StudentID
            FROM StudentChoices SC
            WHERE SC.Choice = TS.TmSynd
        )
    )
GROUP BY
    TS.TeacherName,
    ET.ExamDate,
    ET.StartTime,
    ES.ExamRoom,
    ES.ExamsSubject

ORDER BY TeacherName, ExamDate, StartTime;"

        End Select

        ' Runs only when a check was matched and a value is selected; a key outside 0–8 leaves str
        ' empty and the grid empty.
        If str <> "" And Not IsNothing(cbOtherChecks.SelectedValue) Then
            Dim DT As DataTable = RunSqlAccessR(str)
            dgvOtherChecks.DataSource = DT
            dgvOtherChecks.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        Else
            dgvOtherChecks.DataSource = Nothing
        End If


        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For check 8 only, shows the rooms returned by GetSafeRoomsTable for the selected row's
    ''' teacher and slot. Every guard leaves the detail grid as it is, which the checks handler has
    ''' already cleared.
    ''' </summary>
    Private Sub dgvOtherChecks_SelectionChanged(sender As Object, e As EventArgs) Handles dgvOtherChecks.SelectionChanged


        ' A Nothing SelectedValue also compares as not 8, so the method exits before any binding
        ' has finished.
        If cbOtherChecks.SelectedValue <> 8 Then Exit Sub


        If dgvOtherChecks.CurrentRow Is Nothing Then Exit Sub
        ' Skips the grid's placeholder row for new entries, which has no data.
        If dgvOtherChecks.CurrentRow.Index = dgvOtherChecks.NewRowIndex Then Exit Sub

        Dim row = dgvOtherChecks.CurrentRow
        If row Is Nothing Then Exit Sub

        ' Another check's columns may still be bound, so the needed check-8 columns are tested by
        ' name before use.
        If Not dgvOtherChecks.Columns.Contains("TeacherName") Then Exit Sub
        If Not dgvOtherChecks.Columns.Contains("ExamDate") Then Exit Sub
        If Not dgvOtherChecks.Columns.Contains("StartTime") Then Exit Sub

        If row.Cells("TeacherName").Value Is Nothing Then Exit Sub
        If row.Cells("ExamDate").Value Is Nothing Then Exit Sub
        If row.Cells("StartTime").Value Is Nothing Then Exit Sub

        Dim tn As String = row.Cells("TeacherName").Value.ToString()
        ' CDate fails if the cell holds something that is not a date, such as a DBNull value,
        ' which is not Nothing.
        Dim examDate As DateTime = CDate(row.Cells("ExamDate").Value)
        Dim startTime As String = row.Cells("StartTime").Value.ToString()

        Dim dt As DataTable = GetSafeRoomsTable(tn, examDate, startTime)
        dgvOtherChecks_ExtraInfo.DataSource = dt
        dgvOtherChecks_ExtraInfo.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub


    ''' <summary>
    ''' Returns rooms in use at one date and start time that contain none of the teacher's students
    ''' and that the teacher supervises on no date at all. Rooms come from both tables at that slot.
    ''' A room is dropped if RoomsWithTeacherStudents or RoomsTeacherSupervises matches it, which
    ''' the two IS NULL tests enforce. SupervisionType is the extra-room Comment for that room,
    ''' subject and slot, or the supervision value if none exists. Several matching extra-room rows
    ''' yield one output row each.
    ''' </summary>
    Private Function GetSafeRoomsTable(tn As String, examDate As Date, startTime As String) As DataTable

        ' Values are written into the SQL text: single quotes in the name are doubled, and the
        ' start time is reparsed to HH:mm so that a cell value like 09:00:00 becomes 09:00,
        ' matching LEFT(StartTime,5).
        Dim sql_str As String = "DECLARE @TeacherName NVARCHAR(100) = '" & Replace(tn, "'", "''") & "';" & vbCrLf &
        "DECLARE @ExamDate DATE = '" & examDate.ToString("yyyy/MM/dd") & "';" & vbCrLf &
        "DECLARE @StartTime VARCHAR(5) = '" & DateTime.Parse(startTime).ToString("HH:mm") & "';" & vbCrLf &
        "" & vbCrLf &
        "WITH TeacherSubjects AS (" & vbCrLf &
        "    SELECT DISTINCT TeacherName, TmSynd, Subject" & vbCrLf &
        "    FROM TimeTable" & vbCrLf &
        "    WHERE TeacherName = @TeacherName" & vbCrLf &
        ")," & vbCrLf &
        "TeacherStudents AS (" & vbCrLf &
        "    SELECT DISTINCT S.AM" & vbCrLf &
        "    FROM Students S" & vbCrLf &
        "    JOIN TeacherSubjects TS" & vbCrLf &
        "        ON S.Class = TS.TmSynd" & vbCrLf &
        "        OR S.StudentID IN (" & vbCrLf &
        "            SELECT SC.StudentID" & vbCrLf &
        "            FROM StudentChoices SC" & vbCrLf &
        "            WHERE SC.Choice = TS.TmSynd" & vbCrLf &
        "        )" & vbCrLf &
        ")," & vbCrLf &
        "ExamRoomsAtThatTime AS (" & vbCrLf &
        "    SELECT DISTINCT ES.ExamRoom, ES.ExamsSubject" & vbCrLf &
        "    FROM tblExams_Students ES" & vbCrLf &
        "    JOIN tblExams_TimeTable ET" & vbCrLf &
        "        ON ET.ExamsSubject = ES.ExamsSubject" & vbCrLf &
        "    WHERE ET.ExamDate = @ExamDate" & vbCrLf &
        "      AND LEFT(ET.StartTime,5) = @StartTime" & vbCrLf &
        "" & vbCrLf &
        "    UNION" & vbCrLf &
        "" & vbCrLf &
        "    SELECT DISTINCT ER.ExamRoom, ER.ExamsSubject" & vbCrLf &
        "    FROM tblExams_ExtraRooms ER" & vbCrLf &
        "    WHERE ER.ExamDate = @ExamDate" & vbCrLf &
        "      AND LEFT(ER.StartTime,5) = @StartTime" & vbCrLf &
        ")," & vbCrLf &
        "RoomsWithTeacherStudents AS (" & vbCrLf &
        "    SELECT DISTINCT ES.ExamRoom" & vbCrLf &
        "    FROM tblExams_Students ES" & vbCrLf &
        "    JOIN TeacherStudents TS" & vbCrLf &
        "        ON TS.AM = ES.AM" & vbCrLf &
        "    JOIN tblExams_TimeTable ET" & vbCrLf &
        "        ON ET.ExamsSubject = ES.ExamsSubject" & vbCrLf &
        "    WHERE ET.ExamDate = @ExamDate" & vbCrLf &
        "      AND LEFT(ET.StartTime,5) = @StartTime" & vbCrLf &
        ")," & vbCrLf &
        "RoomsTeacherSupervises AS (" & vbCrLf &
        "    SELECT DISTINCT ExamRoom" & vbCrLf &
        "    FROM tblExams_Students" & vbCrLf &
        "    WHERE Supervisor = @TeacherName" & vbCrLf &
        "" & vbCrLf &
        "    UNION" & vbCrLf &
        "" & vbCrLf &
        "    SELECT DISTINCT ExamRoom" & vbCrLf &
        "    FROM tblExams_ExtraRooms" & vbCrLf &
        "    WHERE Supervisor = @TeacherName" & vbCrLf &
        ")" & vbCrLf &
        "" & vbCrLf &
        "SELECT " & vbCrLf &
        "    E.ExamRoom," & vbCrLf &
        "    E.ExamsSubject," & vbCrLf &
        "    CASE " & vbCrLf &
        "        WHEN ER.Comment IS NOT NULL THEN ER.Comment" & vbCrLf &
        "        ELSE N'Επιτήρηση'" & vbCrLf &
        "    END AS SupervisionType" & vbCrLf &
        "FROM ExamRoomsAtThatTime E" & vbCrLf &
        "LEFT JOIN RoomsWithTeacherStudents R" & vbCrLf &
        "    ON R.ExamRoom = E.ExamRoom" & vbCrLf &
        "LEFT JOIN RoomsTeacherSupervises S" & vbCrLf &
        "    ON S.ExamRoom = E.ExamRoom" & vbCrLf &
        "LEFT JOIN tblExams_ExtraRooms ER" & vbCrLf &
        "    ON ER.ExamRoom = E.ExamRoom" & vbCrLf &
        "    AND ER.ExamsSubject = E.ExamsSubject" & vbCrLf &
        "    AND ER.ExamDate = @ExamDate" & vbCrLf &
        "    AND LEFT(ER.StartTime,5) = @StartTime" & vbCrLf &
        "WHERE " & vbCrLf &
        "    R.ExamRoom IS NULL" & vbCrLf &
        "    AND S.ExamRoom IS NULL" & vbCrLf &
        "ORDER BY E.ExamRoom, E.ExamsSubject;" & vbCrLf

        Return RunSqlAccessR(sql_str)

    End Function


    ''' <summary>
    ''' Exports whatever dgvOtherChecks currently shows, which is the result of the last selected
    ''' check.
    ''' </summary>
    Private Sub cmdExportOtherChecks2Excel_Click(sender As Object, e As EventArgs) Handles cmdExportOtherChecks2Excel.Click
        ExportDGVtoExcel(dgvOtherChecks)
    End Sub

    ''' <summary>
    ''' Loads the dates on which the chosen supervisor has any assignment, from either table, into
    ''' cmbDates, with UNION removing repeated dates. It then refreshes the possible-changes grid.
    ''' </summary>
    Private Sub cmbTeachers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTeachers.SelectedIndexChanged
        Dim str As String = "SELECT ExamDate FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE Supervisor='" & Replace(cmbTeachers.Text, "'", "''") & "'
UNION
SELECT ExamDate FROM tblExams_ExtraRooms WHERE Supervisor='" & Replace(cmbTeachers.Text, "'", "''") & "'
ORDER BY ExamDate"
        Dim DT As DataTable = RunSqlAccessR(str)
        ' The date combo's handler is detached while it rebinds, so it does not trigger a refresh
        ' for each change during binding.
        RemoveHandler cmbDates.SelectedIndexChanged, AddressOf cmbDates_SelectedIndexChanged_1
        cmbDates.DataSource = DT
        cmbDates.DisplayMember = "ExamDate"
        AddHandler cmbDates.SelectedIndexChanged, AddressOf cmbDates_SelectedIndexChanged_1

        ' Called directly, since the date handler was detached while cmbDates was rebound.
        FilldgvPossibleChanges()

    End Sub


    ''' <summary>
    ''' A new date selection refreshes the same grid as a new teacher selection.
    ''' </summary>
    Private Sub cmbDates_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles cmbDates.SelectedIndexChanged
        FilldgvPossibleChanges()
    End Sub

    ''' <summary>
    ''' Lists subjects that have student exam rows but no timetable entry; these are the candidates
    ''' the delete buttons act on.
    ''' </summary>
    Private Sub TabPage16_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage16.VisibleChanged

        If TabPage16.Visible Then
            Me.Cursor = Cursors.WaitCursor

            Dim str As String
            str = "SELECT DISTINCT [ExamsSubject] AS Μάθημα FROM [tblExams_Students] WHERE ExamsSubject NOT IN (SELECT [ExamsSubject] FROM [tblExams_TimeTable]) ORDER BY Μάθημα"
            Dim DT As DataTable = RunSqlAccessR(str)
            dgvDeleteExamSubjects.DataSource = DT
            dgvDeleteExamSubjects.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            Me.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub btnDeleteSelectedExamSubject_Click(sender As Object, e As EventArgs) Handles btnDeleteSelectedExamSubject.Click
        DeleteExamSubject(False)
    End Sub
    Private Sub btnDeleteAllExamSubject_Click(sender As Object, e As EventArgs) Handles btnDeleteAllExamSubject.Click
        DeleteExamSubject(True)
    End Sub
    ''' <summary>
    ''' Deletes the subject from tblExams_Subjects and all its student exam rows. With All it does
    ''' this for every listed subject, otherwise only for the current grid row; with no current row
    ''' nothing is deleted.
    ''' </summary>
    Private Sub DeleteExamSubject(All As Boolean)
        Dim ExamsSubject, str As String

        If All Then
            For Each r As DataGridViewRow In dgvDeleteExamSubjects.Rows
                If r.IsNewRow Then Continue For
                ' The column is read by its alias, so the alias in the TabPage16 query must stay
                ' the same.
                ExamsSubject = CStr(r.Cells("Μάθημα").Value)

                str = "DELETE FROM tblExams_Subjects WHERE ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
                RunSqlAccessR(str)

                str = "DELETE FROM [tblExams_Students] WHERE ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
                RunSqlAccessR(str)
            Next
        End If

        If Not All Then
            If Not IsNothing(dgvDeleteExamSubjects.CurrentRow) Then
                ExamsSubject = CStr(dgvDeleteExamSubjects.CurrentRow.Cells("Μάθημα").Value)

                str = "DELETE FROM tblExams_Subjects WHERE ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
                RunSqlAccessR(str)

                str = "DELETE FROM [tblExams_Students] WHERE ExamsSubject='" & Replace(ExamsSubject, "'", "''") & "'"
                RunSqlAccessR(str)

            End If
        End If

        ' Rebuilds the list of subjects to delete; the reload runs only while TabPage16 is
        ' visible.
        TabPage16_VisibleChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Collects every student AM and the distinct subjects from the per-subject students grid and
    ''' opens FrmAddActivity prefilled with them. An AM is added once per row, so a student listed
    ''' under two subjects appears twice. An empty grid leaves both values Nothing.
    ''' </summary>
    Private Sub cmdAddToActivity_Click(sender As Object, e As EventArgs) Handles cmdAddToActivity.Click

        Me.Cursor = Cursors.WaitCursor

        Dim AMsExams() As String = Nothing
        Dim Subj As String = Nothing

        'Find AM and ExamSubj
        For Each r As DataGridViewRow In dgvNoOfStudentsPerSubject_Students.Rows
            If r.IsNewRow Then Continue For

            Dim AM As String = r.Cells("AM").Value

            If IsNothing(Subj) Then
                Subj = CStr(r.Cells("Μάθημα").Value)
            Else
                ' Adds a subject only if it is not already in the semicolon list. Rows (A, Math),
                ' (B, Math), (C, Physics) give "Math;Physics".
                If Array.IndexOf(Subj.Split(";"c), CStr(r.Cells("Μάθημα").Value)) < 0 Then
                    Subj += ";" & r.Cells("Μάθημα").Value
                End If
            End If

            If IsNothing(AMsExams) Then
                ReDim AMsExams(0)
                AMsExams(0) = AM
            Else
                ' Grows the array by one slot per row and keeps existing entries, so the new AM
                ' goes into the last index.
                ReDim Preserve AMsExams(AMsExams.Length)
                AMsExams(AMsExams.Length - 1) = AM
            End If
        Next


        ' Sets up the dialog before it is shown: the chosen exam date, the first to last period,
        ' locked and left out of DDK, with CopyActivity set.
        With FrmAddActivity
            ._AMs = AMsExams
            .txtActDesc.Text = "Εξετάσεις στο/στα Μάθημα/Μαθήματα: " & Subj
            .dt_ = dtSubjectByDate.Value
            .cbFromPer.SelectedIndex = 0
            .cbToPer.SelectedIndex = .cbToPer.Items.Count - 1
            .chkActivityLocked.Checked = True
            .chkIncludeInDDK.Checked = False
            .CopyActivity = True
            .ShowDialog()
            ' The dialog is modal, so Dispose runs only after it closes.
            .Dispose()
        End With

        Me.Cursor = Cursors.Default

    End Sub
    Private Sub cbSubjectsSort_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbSubjectsSort.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        LoadClassesProperties()
        Me.Cursor = Cursors.Default
    End Sub

End Class
