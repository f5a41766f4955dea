' Supports exam supervision planning for the session selected in dgvRoomsPerDateTime. It works out
' which teachers are unavailable, which already supervise, and which rooms hold students with
' special arrangements. LoaddgvRoomsPerDate fills the session grid, picks a starting row and then
' calls DgvRoomsPerDateTime_SelectionChanged itself. Three of the other methods read the date and
' start time from dgvRoomsPerDateTime.CurrentRow, so a row must be selected before they run. Data
' comes through RunSqlAccessR, and results appear as rows removed from dgvTotals or as back
' colours set in dgvTotals and dgvRoomsForExams. CalculateEpTotal stands apart and returns a count
' built from grouped exam rooms plus extra rooms.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

#Region "Epitheta Methods"

    ''' <summary>
    ''' Drops from dgvTotals each teacher marked with available 0 or 2 for the selected session. The
    ''' date cell is read as a string and parsed back with the form's format field before being
    ''' written as yyyy/MM/dd for the query.
    ''' </summary>
    Private Sub removeNotAvailableTeachers()
        Dim strCurrentDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
        Dim examDate As Date = Date.ParseExact(strCurrentDate, format,
            System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)
        Dim startTime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value
        ' The LIKE on HH:mm plus a wildcard matches stored start times by hour and minute whatever
        ' follows, e.g. '09:00%' matches both '09:00' and '09:00:00'.
        Dim strSQL As String = "SELECT TeacherName, ExamDate, StartTime, available FROM tblExams_AvailableTeachers WHERE " &
            "ExamDate='" & examDate.ToString("yyyy/MM/dd") & "' AND StartTime LIKE '" & startTime.ToString("HH:mm") & "%' AND (available=0 or available=2)"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        ' Check if teacher is available
        For Each row As DataRow In dt.Rows
            Dim teacherName As String = row("TeacherName")
            For Each grow As DataGridViewRow In dgvTotals.Rows
                If grow.Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value = teacherName Then
                    ' Detaching the handler keeps the row removal from raising
                    ' dgvTotals_SelectionChanged mid-loop; it is reattached straight after.
                    RemoveHandler dgvTotals.SelectionChanged, AddressOf Me.dgvTotals_SelectionChanged
                    dgvTotals.Rows.Remove(grow)
                    AddHandler dgvTotals.SelectionChanged, AddressOf Me.dgvTotals_SelectionChanged
                    ' A teacher is listed once, and the rows may not change under the loop.
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Colours dgvTotals for the selected session. Teachers supervising the first sitting
    ''' (ExamDate/StartTime) are coloured Orange. Teachers supervising the second sitting
    ''' (ExamDateII/StartTimeII, columns that only older databases hold) are coloured OrangeRed.
    ''' </summary>
    Private Sub setColourToUsedTeachers()
        ' Without a selected session there is nothing to colour, so all back colours are left as
        ' they are.
        If IsNothing(dgvRoomsPerDateTime.CurrentRow) Then Exit Sub
        Dim strCurrentDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
        Dim currentDate As Date = Date.ParseExact(strCurrentDate, format,
            System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)
        Dim startTime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value

        Dim strSql As String = "SELECT * FROM tblExams_ExtraRooms"
        Dim dtER As DataTable = RunSqlAccessR(strSql, -10, 0)
        strSql = "SELECT * FROM tblExams_Students"
        Dim dtStud As DataTable = RunSqlAccessR(strSql, -10, 0)
        strSql = "SELECT * FROM tblExams_TimeTable"
        Dim dtTT As DataTable = RunSqlAccessR(strSql, -10, 0)

        ' q1 finds the supervisors of students whose subject sits at this date and time, tagged
        ' with the fixed supervision comment. q2 adds the supervisors of extra rooms with their
        ' own comment. Times are compared as HH:mm strings, so seconds and any date part of
        ' StartTime are ignored.
        Dim q1 = (From es In dtStud
                  Join ett In dtTT On es!ExamsSubject Equals ett!ExamsSubject
                  Where ett!ExamDate = currentDate And CDate(ett!StartTime).ToString("HH:mm") = startTime.ToString("HH:mm")
                  Select es!Supervisor, Comment = "Επιτήρηση").ToList
        Dim q2 = (From er In dtER
            Where er!ExamDate = currentDate And CDate(er!StartTime).ToString("HH:mm") = startTime.ToString("HH:mm")
            Select er!Supervisor, Comment = Convert.ToString(er!Comment)).ToList
        Dim qUnion1 = q1.Union(q2).ToList
        Dim dtQUnion1 As New DataTable
        dtQUnion1.Columns.Add("Supervisor", Type.GetType("System.String"))
        dtQUnion1.Columns.Add("Comment", Type.GetType("System.String"))
        For Each row In qUnion1
            Dim dRow As DataRow = dtQUnion1.NewRow
            Dim supKey As String = ""
            dRow("Supervisor") = row.Supervisor
            ' This is a reverse lookup in ExtraSup: the key whose value equals the comment becomes
            ' the stored Comment, and with several matches the last one wins. With no match
            ' Comment stays empty, so no column with a non-empty header is coloured for that
            ' teacher.
            For Each entry In ExtraSup
                If entry.Value = row.Comment Then
                    supKey = entry.Key
                End If
            Next
            dRow("Comment") = supKey
            dtQUnion1.Rows.Add(dRow)
        Next

        ' The Columns.Contains test comes first with AndAlso, so ExamDateII and StartTimeII are
        ' read only when the table has them; otherwise q3 and q4 are empty. Unlike q1, these
        ' compare the full date and time values with =.
        Dim q3 = (From es In dtStud
                  Join ett In dtTT On es!ExamsSubject Equals ett!ExamsSubject
                  Where dtStud.Columns.Contains("ExamDateII") AndAlso (es!ExamDateII = currentDate And es!StartTimeII = startTime)
                  Select es!Supervisor, Comment = "Επιτήρηση").ToList
        Dim q4 = (From er In dtER
                  Where dtER.Columns.Contains("ExamDateII") AndAlso (er!ExamDateII = currentDate And er!StartTimeII = startTime)
                  Select er!Supervisor, Comment = Convert.ToString(er!Comment)).ToList
        Dim qUnion2 = q3.Union(q4).ToList
        Dim dtQUnion2 As New DataTable
        dtQUnion2.Columns.Add("Supervisor", Type.GetType("System.String"))
        dtQUnion2.Columns.Add("Comment", Type.GetType("System.String"))
        For Each row In qUnion2
            Dim dRow As DataRow = dtQUnion2.NewRow
            Dim supKey As String = ""
            dRow("Supervisor") = row.Supervisor
            For Each entry In ExtraSup
                If entry.Value = row.Comment Then
                    supKey = entry.Key
                End If
            Next
            dRow("Comment") = supKey
            dtQUnion2.Rows.Add(dRow)
        Next
        ' Each row is first reset to white, then coloured Orange for first-sitting matches, then
        ' OrangeRed for second-sitting ones, so a teacher in both ends up OrangeRed. Besides the
        ' name cell, the column whose header equals the mapped Comment is coloured.
        For n = 0 To dgvTotals.RowCount - 1
            Dim teacherName As String = dgvTotals.Rows(n).Cells("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").Value
            For n1 = 0 To dgvTotals.ColumnCount - 1
                dgvTotals(n1, n).Style.BackColor = Color.White
            Next
            If dtQUnion1.Rows.Count > 0 Then
                For Each row As DataRow In dtQUnion1.Rows
                    If row("Supervisor") = teacherName Then
                        dgvTotals("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", n).Style.BackColor = Color.Orange
                        For n2 = 0 To dgvTotals.ColumnCount - 1
                            If dgvTotals.Columns(n2).HeaderText = row("Comment") Then
                                dgvTotals(n2, n).Style.BackColor = Color.Orange
                            End If
                        Next
                    End If
                Next
            End If
            If dtQUnion2.Rows.Count > 0 Then
                For Each row As DataRow In dtQUnion2.Rows
                    If row("Supervisor") = teacherName Then
                        dgvTotals("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", n).Style.BackColor = Color.OrangeRed
                        For n2 = 0 To dgvTotals.ColumnCount - 1
                            If dgvTotals.Columns(n2).HeaderText = row("Comment") Then
                                dgvTotals(n2, n).Style.BackColor = Color.OrangeRed
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Counts rooms in use. Each group of the first query is one distinct date, effective start
    ''' time and room with students assigned, so its row count, not cnt, is added. The second query
    ''' adds extra rooms whose comment is the supervision text. For example, 12 groups and 3 such
    ''' extra rooms give 15.
    ''' </summary>
    Private Function CalculateEpTotal()
        Dim n As Integer = 0
        Dim strSQL As String = "SELECT COUNT(*) AS cnt FROM tblExams_Students JOIN tblExams_Subjects ON " &
            "tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject JOIN tblExams_TimeTable ON " &
            "tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamRoom<>'' GROUP BY " &
            "tblExams_TimeTable.ExamDate, ISNULL(tblExams_Subjects.StartTime,tblExams_TimeTable.StartTime), ExamRoom"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        n += dt.Rows.Count
        strSQL = "SELECT COUNT(*) as cnt FROM tblExams_ExtraRooms WHERE Comment='Επιτήρηση'"
        dt = RunSqlAccessR(strSQL, -10, 0)
        ' A COUNT without GROUP BY returns one row, so Rows(0) exists even when no extra room
        ' matches.
        n += dt.Rows(0).Item("cnt")
        Return n
    End Function

    ''' <summary>
    ''' Fills dgvRoomsPerDateTime with each distinct exam date and start time from the chosen start
    ''' date on, numbered from 1 in date and time order. Through ISNULL a subject's own StartTime
    ''' takes precedence over the timetable's, and the RIGHT JOIN keeps timetable rows with no
    ''' subject entry.
    ''' </summary>
    Private Sub LoaddgvRoomsPerDate()
        Dim startDate As String = dtpStartCountDate.Value.ToString("yyyy/MM/dd")
        Dim strSQL As String = "SELECT DISTINCT ExamDate AS Ημερομηνία, " &
            "ISNULL(tblExams_Subjects.StartTime,tblExams_TimeTable.StartTime) AS [Ώρα Έναρξης] " &
            "FROM tblExams_Subjects RIGHT JOIN tblExams_TimeTable ON " &
            "tblExams_TimeTable.ExamsSubject=tblExams_Subjects.ExamsSubject " &
            "WHERE ExamDate>='" & startDate & "' " &
            "ORDER BY ExamDate, [Ώρα Έναρξης]"
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        Dim dtRoomsPerDateTime As New DataTable
        dtRoomsPerDateTime.Columns.Add("Α/Α", Type.GetType("System.Int32"))
        dtRoomsPerDateTime.Columns.Add("Ημερομηνία", Type.GetType("System.DateTime"))
        dtRoomsPerDateTime.Columns.Add("Ώρα Έναρξης", Type.GetType("System.DateTime"))
        Dim n As Integer = 0

        For Each row As DataRow In dt.Rows
            Dim dRow As DataRow = dtRoomsPerDateTime.NewRow
            n += 1
            dRow("Α/Α") = n
            dRow("Ημερομηνία") = row("Ημερομηνία")
            dRow("Ώρα Έναρξης") = row("Ώρα Έναρξης")
            dtRoomsPerDateTime.Rows.Add(dRow)
        Next
        ' The SelectionChanged handler is detached while the data source and column formats are
        ' set, so binding does not run it on a half-set grid.
        RemoveHandler dgvRoomsPerDateTime.SelectionChanged, AddressOf DgvRoomsPerDateTime_SelectionChanged
        dgvRoomsPerDateTime.DataSource = dtRoomsPerDateTime
        dgvRoomsPerDateTime.Columns("Ημερομηνία").DefaultCellStyle.Format = "ddd dd/MM"
        dgvRoomsPerDateTime.Columns("Ημερομηνία").Width = 90
        dgvRoomsPerDateTime.Columns("Ώρα Έναρξης").DefaultCellStyle.Format = "HH:mm"
        dgvRoomsPerDateTime.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        dgvRoomsPerDateTime.Columns("Α/Α").Width = 40
        AddHandler dgvRoomsPerDateTime.SelectionChanged, AddressOf DgvRoomsPerDateTime_SelectionChanged
        If dgvRoomsPerDateTime.RowCount > 0 Then
            Dim now As Date = GetDateTimeFromSQLServer()
            ' Converting through a dd/MM/yyyy string keeps only the date, so it can be compared
            ' with the date cells.
            Dim today As Date = now.ToString("dd/MM/yyyy")

            Dim first As Date = dgvRoomsPerDateTime.Item("Ημερομηνία", 0).Value
            Dim last As Date = dgvRoomsPerDateTime.Item("Ημερομηνία", dgvRoomsPerDateTime.RowCount - 1).Value
            Dim currentRow As Integer = 0
            ' When today lies inside the listed range, the first row of today is taken. Later rows
            ' of the same day are then scanned for the first whose start time is after now minus
            ' 1.5 hours. For example, at 11:00 with sessions at 08:30, 10:00 and 12:00, 10:00 is
            ' after 09:30 and is chosen. The first row of today is never tested itself, so it
            ' stays selected when no later row qualifies; if today has no rows, the top row is
            ' kept.
            If today >= first And today <= last Then
                For n1 = 0 To dgvRoomsPerDateTime.RowCount - 1
                    If dgvRoomsPerDateTime.Item("Ημερομηνία", n1).Value = today Then
                        currentRow = n1
                        Dim n3 As Integer = n1 + 1
                        While n3 <= dgvRoomsPerDateTime.RowCount - 1 AndAlso dgvRoomsPerDateTime.Item("Ημερομηνία", n3).Value = today
                            ' Both times go through HH:mm strings and back, so they share the same
                            ' date part and compare by time of day only.
                            Dim tempTime1 As Date = CDate(dgvRoomsPerDateTime.Item("Ώρα Έναρξης", n3).Value).ToString("HH:mm")
                            Dim tempTime2 As Date = now.ToString("HH:mm")
                            If tempTime1 > tempTime2.AddHours(-1.5) Then
                                currentRow = n3
                                Exit While
                            End If
                            n3 += 1
                        End While
                        Exit For
                    End If
                Next
                dgvRoomsPerDateTime.CurrentCell = dgvRoomsPerDateTime.Item("Ημερομηνία", currentRow)
            End If
            ' The handler is called directly, so the dependent views load for the chosen row even
            ' when today is outside the range and no cell was set.
            DgvRoomsPerDateTime_SelectionChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Colours each row of dgvRoomsForExams whose room holds students of the selected session. A
    ''' row turns LightGreen when a student has a Facilities value other than 1 and below 900. It
    ''' turns LightBlue when a student is in tblSpecialNeedsStudents with the matching category, or
    ''' has Facilities of 900 or more. Rows without such students keep their current colour.
    ''' </summary>
    Private Sub ColorRoomsWithFacilities()
        Dim strCurrentDate As String = dgvRoomsPerDateTime.CurrentRow.Cells("Ημερομηνία").Value
        Dim currentDate As Date = Date.ParseExact(strCurrentDate, format,
            System.Globalization.DateTimeFormatInfo.InvariantInfo, Globalization.DateTimeStyles.None)
        Dim startTime As Date = dgvRoomsPerDateTime.CurrentRow.Cells("Ώρα Έναρξης").Value
        Dim strSQL As String = "SELECT AM, ExamsSubject, ExamRoom FROM tblExams_Students " &
            "WHERE ExamsSubject IN (SELECT DISTINCT(ExamsSubject) FROM tblExams_Subjects WHERE " &
            "StartTime Like '" & startTime.ToString("HH:mm") & "%' AND ExamsSubject IN " &
            "(SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & currentDate.ToString("yyyy/MM/dd") & "')) "
        Dim dt As DataTable = RunSqlAccessR(strSQL, -10, 0)
        For n = 0 To dgvRoomsForExams.RowCount - 1
            Dim roomForExam As String = dgvRoomsForExams.Rows(n).Cells("Αίθουσα").Value
            Dim query = From sql In dt
                        Where sql!ExamRoom = roomForExam
                        Select AM = sql!AM, ExamsSubject = sql!ExamsSubject
            If query.Count > 0 Then
                strSQL = "SELECT AM, Facilities, ExamsSubject FROM tblExams_Students " &
                    "WHERE Facilities<>1 AND Facilities<900"
                Dim dt1 As DataTable = RunSqlAccessR(strSQL, -10, 0)
                ' Wrapping diefkolynseis in commas lets LIKE find 4 as a whole list item. '2,4'
                ' becomes ',2,4,' and '2, 4' fits the spaced pattern, so those students are
                ' excluded. '14' becomes ',14,', does not match, and that student stays in dt2.
                strSQL = "SELECT * FROM tblSpecialNeedsStudents " &
                    "WHERE category LIKE '%ΚΟ%' " &
                    "AND NOT ((',' + diefkolynseis + ',') LIKE '%, 4,%' OR (',' + diefkolynseis + ',') LIKE '%,4,%')"
                Dim dt2 As DataTable = RunSqlAccessR(strSQL, -10, 0)
                For Each item In query
                    Dim foundFacility As Boolean = False
                    Dim query1 = From fb_sql In dt2
                                Where fb_sql!AM = item.AM
                                Select fb_sql
                    If query1.Count > 0 Then
                        For n1 = 0 To dgvRoomsForExams.ColumnCount - 1
                            dgvRoomsForExams(n1, n).Style.BackColor = Color.LightBlue
                        Next
                        foundFacility = True
                        ' A LightBlue match decides the row, so the scan over this room's students
                        ' stops.
                        Exit For
                    End If
                    If Not foundFacility Then
                        Dim query2 = From f_sql In dt1
                                     Where f_sql!AM = item.AM
                                     Select f_sql!Facilities
                        If query2.Count > 0 Then
                            For n1 = 0 To dgvRoomsForExams.ColumnCount - 1
                                dgvRoomsForExams(n1, n).Style.BackColor = Color.LightGreen
                            Next
                            ' A green match does not end this scan, so a later special-needs
                            ' student still turns the row LightBlue.
                        End If
                    End If
                Next
                ' This second pass runs after the first, so Facilities of 900 or more turns the
                ' row LightBlue even over an earlier LightGreen.
                strSQL = "SELECT AM, Facilities, ExamsSubject FROM tblExams_Students " &
                    "WHERE Facilities<>1 AND Facilities>=900"
                dt1 = RunSqlAccessR(strSQL, -10, 0)
                For Each item In query
                    Dim query3 = From f_sql In dt1
                                Where f_sql!AM = item.AM
                                Select f_sql!Facilities
                    If query3.Count > 0 Then
                        For n1 = 0 To dgvRoomsForExams.ColumnCount - 1
                            dgvRoomsForExams(n1, n).Style.BackColor = Color.LightBlue
                        Next
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

#End Region

End Class
