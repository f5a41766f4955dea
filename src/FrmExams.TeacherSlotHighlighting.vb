' Colours and bolds exam slots in the rooms-per-date-and-time grid for a chosen supervisor, and
' bolds that name in the rooms grid. addColoursToDates is the entry point: it either clears every
' row to white or queries the supervisor's assignments to shade rows, and in both cases it then
' calls the font helpers. The per-slot bolding depends on whenTeacherHasExamedSubject, which joins
' timetable, exam timetable and student tables in memory to find the date and time pairs where the
' teacher's classes sit exams.
Imports System.Security.Cryptography
Imports System.Linq
Imports System.Data.DataTableExtensions
Imports System.Drawing.Printing
Imports System.Web
Imports System.Security
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty teach with no col_title resets the shading; otherwise col_title picks which
    ''' assignments count, with no title taking every supervision and extra room.
    ''' </summary>
    Private Sub addColoursToDates(teach As String, Optional col_title As String = "")
        If teach = "" And col_title = "" Then
            For rw = 0 To dgvRoomsPerDateTime.RowCount - 1
                For col = 0 To dgvRoomsPerDateTime.ColumnCount - 1
                    dgvRoomsPerDateTime(col, rw).Style.BackColor = Color.White
                Next
            Next
        Else
            ' Doubles each single quote so a name such as O'Neil stays inside the SQL string
            ' literal.
            Dim teachSql = Replace(teach, "'", "''")
            Dim sql As String
            If col_title = "" Then
                sql = "SELECT DISTINCT ExamDate,StartTime  FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject" & vbCrLf &
                      "  WHERE Supervisor='" & teachSql & "'" & vbCrLf &
                      "        UNION" & vbCrLf &
                      "  SELECT DISTINCT ExamDate,StartTime  FROM tblExams_ExtraRooms  " & vbCrLf &
                      "  WHERE Supervisor='" & teachSql & "'"
            ElseIf col_title = "Ε" Then
                ' Same union as the no-title case, but the extra-rooms part keeps only rows whose
                ' Comment is "Επιτήρηση".
                sql = "SELECT DISTINCT ExamDate,StartTime  FROM tblExams_Students JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject" & vbCrLf &
                      "  WHERE Supervisor='" & teachSql & "'" & vbCrLf &
                      "        UNION" & vbCrLf &
                      "  SELECT DISTINCT ExamDate,StartTime  FROM tblExams_ExtraRooms  " & vbCrLf &
                      "  WHERE Supervisor='" & teachSql & "' AND Comment='Επιτήρηση'"
            Else
                Dim comment = ""
                ' Maps the one-letter column title to the Comment text stored in
                ' tblExams_ExtraRooms; a title not listed here leaves comment empty.
                Select Case col_title
                    Case "Α"
                        comment = "Αναπλήρωση"
                    Case "Δ"
                        comment = "Διάδρομος"
                    Case "Π"
                        comment = "Παγκύπριες"
                    Case "Λ"
                        comment = "Διευκολύνσεις"
                    Case "L"
                        comment = "Ακουστικό"
                    Case "Μ"
                        comment = "Μεταγραφέας"
                    Case "Ο"
                        comment = "Ορθογραφία"
                End Select
                ' Only extra-room assignments are searched here, not the student-exam join used in
                ' the other branches.
                sql = "SELECT DISTINCT ExamDate,StartTime  FROM tblExams_ExtraRooms WHERE Supervisor='" & teachSql & "' AND Comment='" & comment & "'"
            End If
            ' Result columns are ExamDate and StartTime; they are filtered below with
            ' DataTable.Select text expressions.
            Dim dtSupervisions As DataTable = RunSqlAccessR(sql, -10, 0)
            For rw = 0 To dgvRoomsPerDateTime.RowCount - 1
                For col = 0 To dgvRoomsPerDateTime.ColumnCount - 1
                    ' Each row is first reset to white so shading from an earlier teacher does not
                    ' linger.
                    dgvRoomsPerDateTime(col, rw).Style.BackColor = Color.White
                Next
                Dim cell = dgvRoomsPerDateTime("Ημερομηνία", rw)
                Dim sDate = CStr(cell.Value)
                ' The grid shows dates in the layout held by the format field, so the text is
                ' parsed back into a date before being rewritten as yyyy/MM/dd for the filter.
                Dim examDate = DateTime.ParseExact(sDate, format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
                cell = dgvRoomsPerDateTime("Ώρα Έναρξης", rw)
                Dim startTime = CDate(cell.Value)
                Dim foundRows = dtSupervisions.Select("ExamDate='" & examDate.ToString("yyyy/MM/dd") & "'")
                ' Orange marks a row whose date has any assignment for this teacher, whatever the
                ' time.
                If foundRows.Length > 0 Then
                    For col = 0 To dgvRoomsPerDateTime.ColumnCount - 1
                        dgvRoomsPerDateTime(col, rw).Style.BackColor = Color.Orange
                    Next
                End If
                ' The trailing wildcard lets a stored start time with text after the minutes still
                ' match, e.g. "09:30" matches "09:30 ...".
                foundRows = dtSupervisions.Select("ExamDate='" & examDate.ToString("yyyy/MM/dd") & "' AND StartTime like'" & startTime.ToString("HH:mm") & "*'")
                ' Runs after the orange pass, so a row matching both date and start time ends up
                ' OrangeRed.
                If foundRows.Length > 0 Then
                    For col = 0 To dgvRoomsPerDateTime.ColumnCount - 1
                        dgvRoomsPerDateTime(col, rw).Style.BackColor = Color.OrangeRed
                    Next
                End If
            Next
        End If
        ' Runs in the clearing branch too, where the empty name is passed through.
        makedgvRoomsForExamsSelectedTeacherBold(teach)
        makedgvRoomsPerDateTimeSelectedTeacherBold(teach)
        makedgvRoomsPerDateTimeSelectedTeacherLight(teach)
    End Sub

    Private Sub makedgvRoomsForExamsSelectedTeacherBold(teach As String)
        For Each rw As DataGridViewRow In dgvRoomsForExams.Rows
            For Each cell As DataGridViewCell In rw.Cells
                ' Clearing the font lets each supervisor cell fall back to the inherited style
                ' before the new name is bolded.
                If cell.OwningColumn.HeaderText = "Επιτηρητής" Then cell.Style.Font = Nothing
            Next
        Next
        ' One Font object is shared by every matching cell.
        Dim boldFont = New Font("Tahoma", 10, FontStyle.Bold)
        For Each rw As DataGridViewRow In dgvRoomsForExams.Rows
            For Each cell As DataGridViewCell In rw.Cells
                If cell.OwningColumn.HeaderText = "Επιτηρητής" Then
                    If cell.Value = teach Then cell.Style.Font = boldFont
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Resets every cell of the slot grid to a regular 12-point default font in black, then bolds
    ''' each row whose date and start time match a slot returned by whenTeacherHasExamedSubject.
    ''' </summary>
    Private Sub makedgvRoomsPerDateTimeSelectedTeacherBold(teach As String)
        Me.Cursor = Cursors.WaitCursor
        Dim dtExams As DataTable
        Dim fontSize As Integer = 12
        dtExams = whenTeacherHasExamedSubject(teach)
        For Each rw As DataGridViewRow In dgvRoomsPerDateTime.Rows
            For Each cell As DataGridViewCell In rw.Cells
                cell.Style.Font = New Font(Control.DefaultFont.Name, fontSize, FontStyle.Regular)
                cell.Style.ForeColor = Color.Black
            Next
        Next
        For Each row As DataRow In dtExams.Rows
            ' The returned table holds dates and times as text, so they are parsed and formatted
            ' the same way as the grid values to compare them as strings.
            Dim sDate = CDate(row("ExamDate")).ToString("dd/MM/yyyy")
            Dim sTime = CDate(row("StartTime")).ToString("HH:mm")
            For Each rw As DataGridViewRow In dgvRoomsPerDateTime.Rows
                ' A row matches only when both the dd/MM/yyyy date and the HH:mm start time are
                ' equal, e.g. 05/06/2023 with 09:30.
                If CDate(rw.Cells("Ημερομηνία").Value).ToString("dd/MM/yyyy") = sDate And CDate(rw.Cells("Ώρα Έναρξης").Value).ToString("HH:mm") = sTime Then
                    For Each cell As DataGridViewCell In rw.Cells
                        Dim fnt = New Font(Control.DefaultFont.Name, fontSize, FontStyle.Bold)
                        ' The loop above gave every cell a font, so this keeps that font's family
                        ' and size and only switches it to bold.
                        If Not IsNothing(cell.Style.Font) Then fnt = New Font(cell.Style.Font.Name, cell.Style.Font.Size, FontStyle.Bold)
                        cell.Style.Font = fnt
                    Next
                End If
            Next
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the date and start time of exams for subjects taught by a teacher whose name
    ''' contains teach, counting only students who qualify through qss or qsc.
    ''' </summary>
    Private Function whenTeacherHasExamedSubject(teach As String) As DataTable
        Dim Teach1 = teach
        Dim sqlTT1 = "SELECT * FROM " & TimeTable2Use
        Dim dtTT1 As DataTable = RunSqlAccessR(sqlTT1, -10, 0)

        Dim sqlStudents = "SELECT * FROM tblExams_Students"
        Dim dtStudents As DataTable = RunSqlAccessR(sqlStudents, -10, 0)
        Dim sqlTimeTable = "SELECT * FROM tblExams_TimeTable"
        Dim dtTimeTable As DataTable = RunSqlAccessR(sqlTimeTable, -10, 0)

        ' Like with wildcards on both sides is a substring match, so an empty name matches every
        ' teacher.
        Dim qte = (From tt2u In dtTT1
                   Join ett In dtTimeTable
                       On tt2u("Subject") Equals ett("ExamsSubject")
                   Where tt2u("TeacherName") Like "*" & Teach1 & "*"
                   Select tt2u("TmSynd")).ToList
        '<TmSynd>

        'when student does not have exam choices (the exam choices columns are those of older databases)
        Dim qss = (From st In Students_
                   Where Not Students_.Columns.Contains("ExamsSubjects") OrElse (Not IsDBNull(st("ExamsSubjects")) AndAlso st("ExamsSubjects").ToString.Trim = "")
                   Select st("AM")).ToList

        'when student does have exam choices
        Dim qsc = (From st In Students_
                   Join sc In StudentChoices_
                       On st("StudentID") Equals sc("StudentID")
                   Where Students_.Columns.Contains("ExamsSubjects") AndAlso ((Not IsDBNull(st("ExamsSubjects")) AndAlso st("ExamsSubjects").ToString.Trim <> "") AndAlso st("ExamsSubjects").ToString.Trim = sc("Subject").ToString.Trim)
                   Select st("AM")).ToList


        ' Combines the AM values of both student groups into one list.
        Dim q2 = qsc.Union(qss).ToList


        ' q3 and q4 pair each timetable row with its exam timetable row and then with every exam
        ' student of the same subject.
        Dim q3 = From tt2u In dtTT1
                 Join ett In dtTimeTable
                    On tt2u("Subject") Equals ett("ExamsSubject")

        Dim q4 = From a In q3
                 Join es In dtStudents
                   On a.tt2u("Subject") Equals es("ExamsSubject")

        ' AM is compared as text on both sides, so values held as different types can still match.
        Dim q5 = From a In q4
                 Join qacc In q2.AsEnumerable
                   On a.es("AM").ToString Equals qacc.ToString
                 Where qte.Contains(a.a.tt2u("TmSynd"))
                 Select AM = a.es("AM"), Subject = a.a.tt2u("Subject"), TmSynd = a.a.tt2u("TmSynd"), ExamDate = a.a.ett("ExamDate"), StartTime = a.a.ett("StartTime")

        Dim q6 = q5.ToList

        Dim q66 = q6.AsEnumerable

        Dim q7 = (From q1 In q66
                  Select ExamDate = q1.ExamDate,
                         StartTime = q1.StartTime
                         ).Distinct.ToList

        Dim dt = New DataTable
        ' Both columns are text, which is why makedgvRoomsPerDateTimeSelectedTeacherBold parses
        ' them with CDate.
        dt.Columns.Add("ExamDate", Type.GetType("System.String"))
        dt.Columns.Add("StartTime", Type.GetType("System.String"))
        For Each rw In q7
            Dim dr = dt.NewRow
            dr("ExamDate") = rw.ExamDate
            dr("StartTime") = rw.StartTime
            dt.Rows.Add(dr)
        Next
        Return dt
    End Function
End Class
