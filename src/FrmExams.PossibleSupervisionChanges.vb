' Finds supervision slots that the teacher in cmbTeachers could trade into for the date in
' cmbDates, shows them in dgvPossibleChanges, and shows in lblcmm what that teacher already
' supervises on that date; it also fills cbOtherInfo whenever its tab page is shown.
' FilldgvPossibleChanges runs three queries through RunSqlAccessR: candidate slots, availability
' records and the teacher's own duties. It then drops candidates in memory against the
' availability records before binding the grid. Both queries and filters read the current combo
' text, and dates are compared as text.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub FilldgvPossibleChanges()
        Dim sqlcd As String
        Me.Cursor = Cursors.WaitCursor
        ' A slot is kept only if the selected teacher (matched as a substring through LIKE) has no
        ' supervision on its date and its supervisor has none on the selected date, so the two
        ' could trade. Quotes are doubled before the text is embedded, rows with an empty
        ' supervisor are skipped, and UNION drops duplicate rows.
        sqlcd = "DECLARE @TeachName VARCHAR(100) = '" & cmbTeachers.Text.Replace("'", "''") & "' ;
        DECLARE @ExamDT    VARCHAR(100) = '" & cmbDates.Text.Replace("'", "''") & "';

        ;WITH Students AS (
            SELECT DISTINCT 
                S.Supervisor,
                T.ExamDate,
                '' AS Comment,
                T.StartTime
            FROM tblExams_Students S
            JOIN tblExams_TimeTable T 
                ON T.ExamsSubject = S.ExamsSubject
        ),
        ExtraRooms AS (
            SELECT DISTINCT
                E.Supervisor,
                E.ExamDate,
                E.Comment,
                E.StartTime
            FROM tblExams_ExtraRooms E
        ),
        -- All rows for THIS teacher, on OTHER dates (≠ @ExamDT)
        TeacherOtherDates AS (
            SELECT DISTINCT Supervisor, ExamDate
            FROM (
                SELECT Supervisor, ExamDate
                FROM Students
                WHERE ExamDate <> @ExamDT
                  AND Supervisor LIKE '%' + @TeachName + '%'

                UNION

                SELECT Supervisor, ExamDate
                FROM ExtraRooms
                WHERE ExamDate <> @ExamDT
                  AND Supervisor LIKE '%' + @TeachName + '%'
            ) AS X
        ),
        -- All supervisors who have any supervision ON @ExamDT
        SupervisorsOnExamDate AS (
            SELECT DISTINCT Supervisor
            FROM (
                SELECT Supervisor, ExamDate
                FROM Students
                WHERE ExamDate = @ExamDT
                  AND Supervisor <> ''

                UNION

                SELECT Supervisor, ExamDate
                FROM ExtraRooms
                WHERE ExamDate = @ExamDT
                  AND Supervisor <> ''
            ) AS Y
        )
        SELECT 
            S.Supervisor AS Επιτηρητής,
            S.ExamDate   AS [Ημ. Εξέτασης],
            LEFT(S.StartTime, 5) AS [Ώρα Έναρξης],
            'Επιτήρηση' AS Σχόλια
        FROM Students S
        WHERE S.Supervisor <> ''
          AND NOT EXISTS (
                SELECT 1 
                FROM TeacherOtherDates D 
                WHERE D.ExamDate = S.ExamDate
          )
          AND NOT EXISTS (
                SELECT 1
                FROM SupervisorsOnExamDate E
                WHERE E.Supervisor = S.Supervisor
          )

        UNION

        SELECT 
            E.Supervisor AS Επιτηρητής,
            E.ExamDate   AS [Ημ. Εξέτασης],
            LEFT(E.StartTime, 5) AS [Ώρα Έναρξης],
            E.Comment    AS Σχόλια
        FROM ExtraRooms E
        WHERE E.Supervisor <> ''
          AND NOT EXISTS (
                SELECT 1 
                FROM TeacherOtherDates D 
                WHERE D.ExamDate = E.ExamDate
          )
          AND NOT EXISTS (
                SELECT 1
                FROM SupervisorsOnExamDate S
                WHERE S.Supervisor = E.Supervisor
          )
        ORDER BY [Ημ. Εξέτασης], Επιτηρητής, [Ώρα Έναρξης];
        "
        Dim dt As DataTable = RunSqlAccessR(sqlcd, -10, 0)
        ' Holds indices of dt rows to drop. Indices are added in increasing order and each at most
        ' once, which the removal loop below relies on.
        Dim availableTeachers As New List(Of Integer)

        sqlcd = "SELECT DISTINCT 
            TeacherName, 
            ExamDate, 
            StartTime, 
            available
        FROM tblExams_AvailableTeachers
        WHERE available IN (0, 2);"
        ' Availability records with available 0 or 2 are loaded once and filtered in memory for
        ' each candidate row.
        Dim daTeachersAvailability As DataTable = RunSqlAccessR(sqlcd, -10, 0)

        For i = 0 To dt.Rows.Count - 1
            Dim drRow As DataRow = dt.Rows(i)  'this is the whole row
            Dim itemExamDate As Date = CDate(drRow("Ημ. Εξέτασης").ToString) 'this is the date of the example
            Dim itemStartTime As Date = CDate(drRow("Ώρα Έναρξης")) 'this is the StartTime of the example

            'find all the teachers who are unavailable for this hour
            'Unavailable = 0, Busy = 1, Available = 2 
            Dim drUnABvailabeTeachers() As DataRow = daTeachersAvailability.Select("ExamDate IN ('" & itemExamDate.ToString("yyyy/MM/dd") & "', '" & cmbDates.Text.Replace("'", "''") & "') AND StartTime LIKE '" & itemStartTime.ToString("HH:mm") & "%'")
            ' The filter matches records on either the slot's date, formatted yyyy/MM/dd, or the
            ' selected date, at a StartTime beginning with the slot's HH:mm. A match belonging to
            ' the slot's supervisor marks the slot.
            If drUnABvailabeTeachers.Count > 0 Then
                Dim dtUnABvailabeTeachers As DataTable = drUnABvailabeTeachers.CopyToDataTable
                For Each teach As DataRow In dtUnABvailabeTeachers.Rows
                    If teach("TeacherName") = drRow("Επιτηρητής") Then If Not availableTeachers.Contains(i) Then availableTeachers.Add(i)
                Next
            End If

            'find the selected teacher and check if it is available for this hour
            Dim drSelTeacher() As DataRow = daTeachersAvailability.Select("TeacherName='" & cmbTeachers.Text.Replace("'", "''") & "'")
            ' Each of the selected teacher's records is copied and its StartTime normalised to
            ' hh:mm so it can equal the grid's LEFT(StartTime, 5) text; for example 09:30:00
            ' becomes 09:30. A record at the slot's date and time marks the slot, and the copy
            ' leaves daTeachersAvailability unchanged.
            If drSelTeacher.Count > 0 Then
                Dim dtSelTeacher As DataTable = drSelTeacher.CopyToDataTable
                For Each SelTeach As DataRow In dtSelTeacher.Rows
                    SelTeach("StartTime") = TimeSpan.Parse(SelTeach("StartTime").ToString).ToString("hh\:mm")
                    If SelTeach("ExamDate") = drRow("Ημ. Εξέτασης") And SelTeach("StartTime") = drRow("Ώρα Έναρξης") Then If Not availableTeachers.Contains(i) Then availableTeachers.Add(i)
                Next
            End If
        Next
        ' Each removal shifts later rows up by one, so the index is reduced by the number already
        ' removed. With 2 and 5 marked, row 2 is removed first, then row 4, which now holds the
        ' original row 5.
        Dim nd As Integer = 0
        For Each d As Integer In availableTeachers
            dt.Rows.RemoveAt(d - nd)
            nd += 1
        Next

        dgvPossibleChanges.DataSource = dt
        dgvPossibleChanges.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

        Dim text As String
        ' Gets the selected teacher's own duties on the selected date from both tables. Timetable
        ' duties carry the fixed comment 'Επιτήρηση', while extra-room duties carry their own
        ' Comment.
        sqlcd = "DECLARE @TeachName AS VARCHAR(100)='" & cmbTeachers.Text.Replace("'", "''") & "' 
DECLARE @ExamDT AS VARCHAR(100)='" & cmbDates.Text.Replace("'", "''") & "'



SELECT Supervisor AS Επιτηρητής, ExamDate AS [Ημ. Εξέτασης], Comment AS Σχόλια FROM (
SELECT DISTINCT [Supervisor], ExamDate, 'Επιτήρηση' AS Comment FROM [tblExams_Students] JOIN tblExams_TimeTable on tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate=@ExamDT AND Supervisor like '%' + @TeachName + '%' 
UNION
SELECT DISTINCT [Supervisor], ExamDate, Comment FROM [tblExams_ExtraRooms] WHERE ExamDate=@ExamDT AND Supervisor like '%' + @TeachName + '%' ) AS Set1"
        Dim dt2 As DataTable = RunSqlAccessR(sqlcd, -10, 0)
        text = "Επιτήρηση"
        ' Comments are joined with ', ' in row order, so 'A' and 'B' give 'A, B'. No rows, or a
        ' single empty comment, fall back to 'Επιτήρηση'.
        If dt2.Rows.Count > 0 Then
            text = dt2.Rows(0)("Σχόλια")
            For i = 1 To dt2.Rows.Count - 1
                text = text + ", " & dt2.Rows(i)("Σχόλια")
            Next
        End If
        If text = "" Then text = "Επιτήρηση"
        ' With no teacher, the pattern '%%' matches every supervisor, so the label is cleared
        ' instead.
        If cmbTeachers.Text <> "" Then
            lblcmm.Text = text
        Else
            lblcmm.Text = ""
        End If


        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Acts only when the tab becomes visible and rebuilds the cbOtherInfo options each time.
    ''' </summary>
    Private Sub TabPage17_VisibleChanged(sender As Object, e As EventArgs) Handles TabPage17.VisibleChanged
        If Not TabPage17.Visible Then Exit Sub
        Me.Cursor = Cursors.WaitCursor

        'fill in the comboxes to select OtherInfo 
        Dim dt As New DataTable
        ' Display text and integer key come from the dictionary below, so each option's
        ' SelectedValue is its key 0, 1 or 2.
        dt.Columns.Add("value", Type.GetType("System.String"))
        dt.Columns.Add("key", Type.GetType("System.Int32"))

        Dim myDictionary As New Dictionary(Of Integer, String) From {
            {0, "Μαθητές με Διευκολύνσεις"},
            {1, "Εξεταζόμενα Καθηγητές"},
            {2, "Μαθητές με >1 μαθήματα την ίδια μέρα"}
        }

        For Each pair As KeyValuePair(Of Integer, String) In myDictionary
            Dim r As DataRow = dt.NewRow()
            r("value") = pair.Value
            r("key") = pair.Key
            dt.Rows.Add(r)
        Next
        ' The handler is detached while DataSource and the members are set, so these binding steps
        ' do not trigger it. After it is reattached, it is called once directly, with e as
        ' Nothing, to load the current option.
        RemoveHandler cbOtherInfo.SelectedIndexChanged, AddressOf cbOtherInfo_SelectedIndexChanged
        cbOtherInfo.DataSource = dt
        cbOtherInfo.DisplayMember = "value"
        cbOtherInfo.ValueMember = "key"
        AddHandler cbOtherInfo.SelectedIndexChanged, AddressOf cbOtherInfo_SelectedIndexChanged
        cbOtherInfo_SelectedIndexChanged(cbOtherInfo, Nothing)
        Me.Cursor = Cursors.Default
    End Sub
End Class
