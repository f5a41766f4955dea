' Builds the exam-room table and the per-subject student count grid for the exams form.
' GetRoomsForDateTime reads the extra-rooms, exam-students and timetable tables in full. It keeps
' the students whose subject is timetabled at a given date and start time and merges their rooms
' with the extra rooms booked on that date. It returns one row per room, with that room's subjects
' joined by commas and its count of distinct students. LoadNoOfStudentsPerSubject runs whenever
' its tab page is shown; it picks one of four SQL queries from the radio buttons, binds the result
' to the grid and then loads the student list.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' st_dt must match the form's format field or ParseExact throws. Only tm's time of day is
    ''' used, compared as HH:mm text, so seconds are ignored.
    ''' </summary>
    Private Function GetRoomsForDateTime(ByVal st_dt As String, ByVal tm As Date) As DataTable
        Dim dte As Date = Date.ParseExact(st_dt, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)

        Dim dt2, t1, t4, t5, t6 As DataTable
        Dim str As String = "SELECT * FROM tblExams_ExtraRooms"
        Dim tmp_period As Integer = -10
        ' Each table is read whole and then filtered in memory, and t4, t5 and t6 are reused by
        ' every later query.
        t4 = RunSqlAccessR(str, tmp_period, 0)

        Dim str2 As String = "SELECT * FROM tblExams_Students"
        tmp_period = -10
        t5 = RunSqlAccessR(str2, tmp_period, 0)

        Dim str3 As String = "SELECT * FROM tblExams_TimeTable"
        tmp_period = -10
        t6 = RunSqlAccessR(str3, tmp_period, 0)

        ' Only students whose subject is timetabled on dte at the time of day of tm are kept.
        Dim v2 = From es In t5
                Join ett In t6
                On es("ExamsSubject") Equals ett("ExamsSubject")
                Where ett("ExamDate") = dte And CType(ett("StartTime"), DateTime).ToString("HH:mm") = tm.ToString("HH:mm")

        ' Group.DefaultIfEmpty yields one identical row per student in each subject/room group,
        ' and Distinct then collapses them to one row per group, with cnt set to the group size. R
        ' is the room's number, or 10000 when the text does not start with a positive number, so
        ' "12" sorts as 12 and "Lab" sorts after every numbered room.
        Dim qq = (From a In v2
                  Group By ExamsSubject = a.es("ExamsSubject"), ExamRoom = a.es("ExamRoom") Into Group
                  From g In Group.DefaultIfEmpty
                  Select tblExams_ExtraRoomsID = 0, Αίθουσα = g.es("ExamRoom").ToString, Μάθημα = g.es("ExamsSubject"), Σχόλια = "Επιτήρηση", cnt = Group.Count, R = If(Val(g.es("ExamRoom").ToString) > 0, Val(g.es("ExamRoom").ToString), 10000)).Distinct.ToList


        ' Extra rooms are matched on date only, not on start time.
        Dim w = From c In t4.AsEnumerable
                Where c("ExamDate") = dte

        ' Extra rooms keep their own ID while timetable rooms get ID 0, so the same room name can
        ' become two separate output rows.
        Dim q2 = (From er In w
                  Select tblExams_ExtraRoomsID = Convert.ToInt32(er("tblExams_ExtraRoomsID")), Αίθουσα = er("ExamRoom").ToString, Μάθημα = er("ExamsSubject"), Σχόλια = er("Comment").ToString, cnt = 1, R = If(Val(er("ExamRoom").ToString) > 0, Val(er("ExamRoom").ToString), 10000)).Distinct.ToList

        Dim u = qq.Union(q2)

        ' Numbered rooms come first in numeric order, then the rest by room text. This order
        ' decides the order in which rows are added.
        u = (From q3 In u
             Order By q3.R, q3.Αίθουσα
             Select q3).ToList

        'add Rooms
        Dim q9 = (From q3 In u
                  Select tblExams_ExtraRoomsID = q3.tblExams_ExtraRoomsID, Αίθουσα = q3.Αίθουσα
                  ).Distinct.ToList

        ' One output row is built for each distinct (ID, room) pair.
        t1 = New DataTable
        t1.Columns.Add("tblExams_ExtraRoomsID", Type.GetType("System.Int32"))
        t1.Columns.Add("Αίθουσα", Type.GetType("System.String"))
        t1.Columns.Add("Μάθημα", Type.GetType("System.String"))
        t1.Columns.Add("Σχόλια", Type.GetType("System.String"))
        t1.Columns.Add("cnt", Type.GetType("System.Int32"))
        t1.Columns.Add("R", Type.GetType("System.Int32"))

        For Each Rm In q9
            Dim rw As DataRow = t1.NewRow
            ' A room used by two subjects in the same slot gives two entries here.
            Dim roomEntries = (From q3 In u
                               Where q3.Αίθουσα = Rm.Αίθουσα AndAlso q3.tblExams_ExtraRoomsID = Rm.tblExams_ExtraRoomsID
                               Select q3).ToList

            Dim v3 = From es In t5
                    Join ett In t6
                    On es("ExamsSubject") Equals ett("ExamsSubject")
                    Where ett("ExamDate") = dte And CType(ett("StartTime"), DateTime).ToString("HH:mm") = tm.ToString("HH:mm")

            Dim q12 = (From a In v3
                       Select AM = a.es("AM"), ExamRoom = a.es("ExamRoom"), ExamsSubject = a.es("ExamsSubject")).Distinct.ToList

            ' roomEntries always has at least one entry, because Rm was taken from the same list
            ' u. Its first entry supplies the ID, room, comment and R.
            rw("tblExams_ExtraRoomsID") = roomEntries.FirstOrDefault.tblExams_ExtraRoomsID
            rw("Αίθουσα") = roomEntries.FirstOrDefault.Αίθουσα
            rw("Σχόλια") = roomEntries.FirstOrDefault.Σχόλια
            rw("cnt") = 0
            rw("R") = roomEntries.FirstOrDefault.R


            Dim students As New List(Of String)

            For Each cc In roomEntries

                If rw("Σχόλια").ToString = "Διευκολύνσεις" Then
                    Dim v23 = From es In t5
                          Join ett In t6
                          On es("ExamsSubject") Equals ett("ExamsSubject")
                          Where ett("ExamDate") = dte And CType(ett("StartTime"), DateTime).ToString("HH:mm") = tm.ToString("HH:mm")

                    q12 = (From a In v23
                           Select AM = a.es("AM"), ExamRoom = a.es("ExamRoom"), ExamsSubject = a.es("ExamsSubject")).Distinct.ToList
                End If

                Dim students2 As New List(Of String)
                ' Students assigned in tblExams_Students to this entry's subject and room.
                Dim q20 = From q11 In q12
                          Where q11.ExamsSubject = cc.Μάθημα AndAlso q11.ExamRoom = cc.Αίθουσα
                          Select AM = q11.AM.ToString

                students2 = q20.ToList

                students.AddRange(students2)

            Next

            ' Distinct stops a student listed under two subjects in the same room from being
            ' counted twice.
            Dim count_No = (From am In students.Distinct
                            Select am).Count

            rw("cnt") = count_No

            ' Subjects are appended with ", " and the trailing separator is cut off, so Maths and
            ' Physics give "Maths, Physics, " and then "Maths, Physics".
            For Each cc In roomEntries
                rw("Μάθημα") += cc.Μάθημα & ", "
            Next

            rw("Μάθημα") = Strings.Left(rw("Μάθημα"), rw("Μάθημα").ToString.Length - 2)

            t1.Rows.Add(rw)
        Next


        dt2 = GetAvailableRooms(Nothing)

        Dim BonusRooms = From sql_r In dt2.AsEnumerable Select sql_r("Room")

        Dim ExtraRoomsComments() As String = {"Επιτήρηση", "Διευκολύνσεις", "Μεταγραφέας", "Ακουστικό", "Ορθογραφία", "Διάδρομος", "Αναπλήρωση"}

        ' CopyToDataTable throws on an empty sequence, so sorting is skipped when there are no
        ' rooms and the empty table is returned as built.
        If t1.Rows.Count > 0 Then
            ' Rows are ordered by R as a number, then by room text, then by ascending student
            ' count.
            Dim sorted = From sql In t1
                         Order By CDbl(sql("R")), sql("Αίθουσα"), sql.Field(Of Integer)("cnt")
                         Select sql

            t1 = sorted.CopyToDataTable()

        End If

        Return t1
    End Function

    ''' <summary>
    ''' The counts are reloaded every time the tab is shown, so they follow the current radio
    ''' buttons and date.
    ''' </summary>
    Private Sub TabPage15_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage15.VisibleChanged
        If TabPage15.Visible Then
            LoadNoOfStudentsPerSubject()
        End If
    End Sub

    Private Sub LoadNoOfStudentsPerSubject()
        ' The inner DISTINCT keeps one row per subject, student and class, so each student is
        ' counted once per subject.
        Dim str As String = "SELECT Μάθημα, COUNT([Αρ. Μαθητών]) AS [Αρ. Μαθητών] FROM (SELECT DISTINCT ExamsSubject AS Μάθημα, tblExams_Students.AM AS [Αρ. Μαθητών], Class AS Τμήμα FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM ) AS Set1 GROUP BY Set1.Μάθημα ORDER BY Μάθημα"

        ' The checks run in order, so a later checked option replaces an earlier query. The
        ' by-class query groups by the first character of Class.
        If rbByTmhma.Checked Then str = "SELECT Μάθημα, COUNT([Αρ. Μαθητών]) AS [Αρ. Μαθητών], Τμήμα FROM (SELECT DISTINCT ExamsSubject AS Μάθημα, tblExams_Students.AM AS [Αρ. Μαθητών], Class AS Τμήμα FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM ) AS Set1 GROUP BY Set1.Τμήμα, Set1.Μάθημα ORDER BY Τμήμα, Μάθημα"

        If rbByClass.Checked Then str = "SELECT Μάθημα, COUNT([Αρ. Μαθητών]) AS [Αρ. Μαθητών], Τάξη FROM (SELECT DISTINCT ExamsSubject AS Μάθημα, tblExams_Students.AM AS [Αρ. Μαθητών], LEFT(Class,1) AS Τάξη FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM ) AS Set1 GROUP BY Set1.Τάξη, Set1.Μάθημα ORDER BY Τάξη, Μάθημα"

        ' Only subjects whose timetable ExamDate equals the picker's date are kept, with the date
        ' written as yyyy/MM/dd text inside the SQL.
        If rbByDate.Checked Then str = "SELECT Μάθημα, COUNT([Αρ. Μαθητών]) AS [Αρ. Μαθητών], Τάξη FROM (SELECT DISTINCT tblExams_Students.ExamsSubject AS Μάθημα, tblExams_Students.AM AS [Αρ. Μαθητών], LEFT(Class,1) AS Τάξη FROM tblExams_Students JOIN Students ON tblExams_Students.AM=Students.AM JOIN tblExams_TimeTable ON tblExams_TimeTable.ExamsSubject=tblExams_Students.ExamsSubject WHERE ExamDate='" & dtSubjectByDate.Value.ToString("yyyy/MM/dd") & "') AS Set1 GROUP BY Set1.Τάξη, Set1.Μάθημα ORDER BY Τάξη, Μάθημα"

        Dim query As String = str
        Dim dt1 As DataTable
        Dim tmp_period As Integer = -10
        dt1 = RunSqlAccessR(query, tmp_period, 0)

        dgvNoOfStudentsPerSubject.DataSource = dt1

        ' The width is set only when the grid has more than one column.
        If dgvNoOfStudentsPerSubject.ColumnCount > 1 Then dgvNoOfStudentsPerSubject.Columns("Μάθημα").Width = 230
        dgvNoOfStudentsPerSubject.ReadOnly = True

        ' The first cell is selected before the student list is loaded.
        If dgvNoOfStudentsPerSubject.RowCount > 0 Then dgvNoOfStudentsPerSubject.Item(0, 0).Selected = True

        LoaddgvNoOfStudentsPerSubject_Students()

    End Sub

End Class
