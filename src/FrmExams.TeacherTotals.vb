' Builds a per-teacher totals table for the exams period from four database tables: the table
' named by TimeTable2Use, tblExams_ExtraRooms, tblExams_Students and tblExams_TimeTable. These are
' loaded in parallel; the last three are kept in the form's fields tblExams_ExtraRooms_,
' tblExams_Students_ and tblExams_TimeTable_. Column Γρ. counts, per teacher, the distinct
' student-and-subject pairs linked through the TmSynd value of the supervision rows. Each entry in
' ExtraSup then adds one column counting distinct date-and-time slots for its comment text. Συν.
' counts distinct slots across all comments. Every extra column is joined onto the first table by
' Merge on the teacher-name primary key.
Imports Melvirel.MyModule
Imports System.Data
Imports System.Data.DataTableExtensions
Imports System.Data.OleDb

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one row per distinct TeacherName in the supervision table, sorted by name; a teacher
    ''' with no matches still gets a row of zeros.
    ''' </summary>
    Private Function dgvTotalsPartGR() As DataTable
        Dim tblExamsSupervision As DataTable = Nothing
        ' The four loads share no variables, so they can run at once; Parallel.Invoke returns only
        ' when all of them have finished, so the rows below are complete.
        Parallel.Invoke(
            Sub()
                Dim tblStr = "SELECT * FROM " & TimeTable2Use
                tblExamsSupervision = RunSqlAccessR(tblStr, -10, 0)
            End Sub,
            Sub()
                Dim tblStr = "SELECT * FROM tblExams_ExtraRooms"
                tblExams_ExtraRooms_ = RunSqlAccessR(tblStr, -10, 0)
            End Sub,
            Sub()
                Dim tblStr = "SELECT * FROM tblExams_Students"
                tblExams_Students_ = RunSqlAccessR(tblStr, -10, 0)
            End Sub,
            Sub()
                Dim tblStr = "SELECT * FROM tblExams_TimeTable"
                tblExams_TimeTable_ = RunSqlAccessR(tblStr, -10, 0)
            End Sub
        )
        ' Dates are compared as strings, so this relies on ExamDate being stored in the same
        ' yyyy/MM/dd form, where text order matches date order.
        Dim startDate = dtpStartCountDate.Value.ToString("yyyy/MM/dd")

        Dim supervisionRows = tblExamsSupervision.AsEnumerable().ToList()
        Dim extraRoomsRows = tblExams_ExtraRooms_.AsEnumerable().ToList()
        Dim examStudentsRows = tblExams_Students_.AsEnumerable().ToList()
        Dim timeTableRows = tblExams_TimeTable_.AsEnumerable().ToList()

        ' Subjects that have an exam on or after the start date and at least one entry in
        ' tblExams_Students; supervision rows for other subjects are skipped later.
        Dim p As New HashSet(Of String)((From ett In timeTableRows
                                         Join st In examStudentsRows
                                         On ett("ExamsSubject") Equals st("ExamsSubject")
                                         Where ett.Field(Of String)("ExamDate") >= startDate
                                         Select Convert.ToString(ett("ExamsSubject"))
                                        ).Distinct())

        ' AM values from tblExams_Students no longer than AM_Length; these students also get their
        ' Class used as a choice below.
        Dim ExamsTeachers As New HashSet(Of String)((From es In examStudentsRows
                                                     Where es("AM").ToString().Length <= AM_Length
                                                     Select Convert.ToString(es("AM"))
                                                    ).Distinct())

        ' Pairs each AM with a Choice from StudentChoices_. For AMs in ExamsTeachers, their Class
        ' is added as one more choice, so a TmSynd value can match either.
        Dim StudentChoices = (From s In Students_.AsEnumerable()
                              Join sc In StudentChoices_.AsEnumerable()
                              On s("StudentID") Equals sc("StudentID")
                              Select New With {
                                  .AM = Convert.ToString(s("AM")),
                                  .Choice = Convert.ToString(sc("Choice"))
                              }).Union(
                              From s In Students_.AsEnumerable()
                              Where ExamsTeachers.Contains(Convert.ToString(s("AM")))
                              Select New With {
                                  .AM = Convert.ToString(s("AM")),
                                  .Choice = Convert.ToString(s("Class"))
                              }).ToList()

        ' Maps AM to all its choices, so the loop below can test a TmSynd value against one set
        ' per AM.
        Dim StudentChoicesDictionary As New Dictionary(Of String, HashSet(Of String))

        For Each sc In StudentChoices
            Dim choices As HashSet(Of String) = Nothing
            If StudentChoicesDictionary.TryGetValue(sc.AM, choices) = False Then
                choices = New HashSet(Of String)
                StudentChoicesDictionary(sc.AM) = choices
            End If
            choices.Add(sc.Choice)
        Next

        ' Keys of the form subject|AM, giving a constant-time check of whether a student sits a
        ' subject.
        Dim StudentExams As New HashSet(Of String)(From es In examStudentsRows
                                                   Select Convert.ToString(es("ExamsSubject")) & "|" & Convert.ToString(es("AM")))

        ' Holds teacher|AM|subject strings; the set removes repeats when several supervision rows
        ' give the same triple.
        Dim TeacherExamsTuple As New HashSet(Of String)
        For Each sup In supervisionRows
            Dim es As String = Convert.ToString(sup("Subject"))
            If Not p.Contains(es) Then Continue For
            Dim tn As String = Convert.ToString(sup("TeacherName"))
            Dim sa As String = Convert.ToString(sup("TmSynd"))
            For Each tcho In StudentChoicesDictionary
                ' Example: teacher X supervises Math with TmSynd A1. Students 101 and 102 have
                ' choice A1 and sit Math. That adds two triples, so X later shows 2.
                If tcho.Value.Contains(sa) Then
                    Dim am As String = tcho.Key
                    If StudentExams.Contains(es & "|" & am) Then TeacherExamsTuple.Add(tn & "|" & am & "|" & es)
                End If
            Next
        Next

        ' The teacher name is the text before the first '|', so the counts are correct only while
        ' names contain no '|'.
        Dim ExtraRoomsSupervisorsDictionary As Dictionary(Of String, Integer) = (From key In TeacherExamsTuple
                                                                                Let tName = key.Split("|"c)(0)
                                                                                Group By tName Into Group
                                                                                Select TeacherName = tName, cou = Group.Count()
                                                                                Order By TeacherName
                                                                               ).ToDictionary(Function(x) x.TeacherName, Function(x) x.cou)

        ' Fixes the row set and order for every table built here; the Merge calls below line up on
        ' these names.
        Dim teachers As List(Of String) = (From r In supervisionRows
                                           Select name = CStr(r("TeacherName")) Distinct
                                           Order By name).ToList()

        Dim TotalsTable As New DataTable
        TotalsTable.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", GetType(String))
        TotalsTable.Columns.Add("Γρ.", GetType(Integer))
        TotalsTable.BeginLoadData()
        For Each teacher In teachers
            Dim row = TotalsTable.NewRow()
            row("ΟΝΟΜΑΤΕΠΩΝΥΜΟ") = teacher
            Dim cnt As Integer = 0
            ' On a miss, TryGetValue leaves cnt at 0, so teachers without matched students show 0.
            ExtraRoomsSupervisorsDictionary.TryGetValue(teacher, cnt)
            row("Γρ.") = cnt
            TotalsTable.Rows.Add(row)
        Next
        TotalsTable.EndLoadData()

        ' Extra-room duties on or after the start date, keeping their own Comment text.
        Dim extraRoomsEntries = (From er In extraRoomsRows
                                 Where er.Field(Of String)("ExamDate") >= startDate
                                 Select New With {
                                     .ExamRoom = Convert.ToString(er("ExamRoom")),
                                     .Supervisor = Convert.ToString(er("Supervisor")),
                                     .ExamDate = Convert.ToString(er("ExamDate")),
                                     .StartTime = Convert.ToString(er("StartTime")),
                                     .Comment = Convert.ToString(er("Comment"))
                                 }).ToList()

        ' Room supervision duties of exam students whose subject is examined on or after the start
        ' date. Each carries the fixed comment Επιτήρηση, so ExtraSup can count it like any other
        ' comment.
        Dim supervisionEntries = (From es In examStudentsRows
                                  Join ett In timeTableRows
                                  On es("ExamsSubject") Equals ett("ExamsSubject")
                                  Where ett.Field(Of String)("ExamDate") >= startDate
                                  Select New With {
                                      .ExamRoom = Convert.ToString(es("ExamRoom")),
                                      .Supervisor = Convert.ToString(es("Supervisor")),
                                      .ExamDate = Convert.ToString(ett("ExamDate")),
                                      .StartTime = Convert.ToString(ett("StartTime")),
                                      .Comment = "Επιτήρηση"
                                  }).ToList()

        Dim allEntries = extraRoomsEntries.Union(supervisionEntries).ToList()
        ' A lookup returns an empty sequence for an unknown supervisor, which DefaultIfEmpty below
        ' turns into one Nothing entry.
        Dim entriesBySupervisor = allEntries.ToLookup(Function(x) x.Supervisor)

        Dim detailsTable As New DataTable
        detailsTable.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", GetType(String))
        detailsTable.Columns.Add("ExamRoom", GetType(String))
        detailsTable.Columns.Add("ExamDate", GetType(String))
        detailsTable.Columns.Add("StartTime", GetType(String))
        detailsTable.Columns.Add("Comment", GetType(String))

        ' A teacher with no entries still gets one row with empty fields. Rows are sorted by name,
        ' then date, then start time, as strings.
        Dim details = (From teacherName In teachers
                       From entry In entriesBySupervisor(teacherName).DefaultIfEmpty()
                       Order By teacherName, If(entry Is Nothing, "", entry.ExamDate), If(entry Is Nothing, "", entry.StartTime)
                       Select New With {
                           .ΟΝΟΜΑΤΕΠΩΝΥΜΟ = teacherName,
                           .ExamRoom = If(entry Is Nothing, "", entry.ExamRoom),
                           .ExamDate = If(entry Is Nothing, "", entry.ExamDate),
                           .StartTime = If(entry Is Nothing, "", entry.StartTime),
                           .Comment = If(entry Is Nothing, "", entry.Comment)
                       }).Distinct().ToList()

        detailsTable.BeginLoadData()
        For Each detail In details
            Dim row = detailsTable.NewRow()
            row("ΟΝΟΜΑΤΕΠΩΝΥΜΟ") = detail.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
            row("ExamRoom") = detail.ExamRoom
            row("ExamDate") = detail.ExamDate
            row("StartTime") = detail.StartTime
            row("Comment") = detail.Comment
            detailsTable.Rows.Add(row)
        Next
        detailsTable.EndLoadData()

        ' The rows with empty Comment are the placeholders from above and are dropped. Each
        ' comment maps to distinct teacher|date|time strings, so one teacher in two rooms at the
        ' same date and time counts once.
        Dim commentGroups As Dictionary(Of String, List(Of String)) = detailsTable.AsEnumerable().
            Where(Function(r) r("Comment").ToString() <> "").
            GroupBy(Function(r) r("Comment").ToString()).
            ToDictionary(Function(g) g.Key,
                         Function(g) g.Select(Function(r) r("ΟΝΟΜΑΤΕΠΩΝΥΜΟ").ToString() & "|" & r("ExamDate").ToString() & "|" & r("StartTime").ToString()).Distinct().ToList())

        ' Without this key, Merge would append rows instead of filling the new columns on the rows
        ' with the same name.
        TotalsTable.PrimaryKey = New DataColumn() {TotalsTable.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}

        ' Each entry's key becomes the column header and its value is the Comment text counted. A
        ' comment with no entries yields a column of zeros.
        For Each kv In ExtraSup
            Dim columnName As String = kv.Key
            Dim comment As String = kv.Value
            Dim entries As List(Of String) = Nothing
            If Not commentGroups.TryGetValue(comment, entries) Then entries = New List(Of String)
            ' Counts distinct date|time slots per teacher for this comment.
            Dim counts As Dictionary(Of String, Integer) = entries.
                GroupBy(Function(s) s.Split("|"c)(0)).
                ToDictionary(Function(g) g.Key,
                             Function(g) g.Select(Function(s) s.Split("|"c)(1) & "|" & s.Split("|"c)(2)).Distinct().Count())
            Dim extraTable As New DataTable
            extraTable.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", GetType(String))
            extraTable.Columns.Add(columnName, GetType(Integer))
            extraTable.PrimaryKey = New DataColumn() {extraTable.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}
            extraTable.BeginLoadData()
            For Each teacher In teachers
                Dim row = extraTable.NewRow()
                row("ΟΝΟΜΑΤΕΠΩΝΥΜΟ") = teacher
                Dim cnt As Integer = 0
                counts.TryGetValue(teacher, cnt)
                row(columnName) = cnt
                extraTable.Rows.Add(row)
            Next
            extraTable.EndLoadData()
            ' Merge adds the missing column to TotalsTable and fills it on each row whose key
            ' matches.
            TotalsTable.Merge(extraTable)
        Next

        ' Pools the entries of all comments, so a slot that has both an extra-room and a
        ' supervision entry counts once in Συν.
        Dim allCommentEntries As List(Of String) = commentGroups.Values.SelectMany(Function(v) v).ToList()
        Dim commentCounts As Dictionary(Of String, Integer) = allCommentEntries.
            GroupBy(Function(s) s.Split("|"c)(0)).
            ToDictionary(Function(g) g.Key,
                         Function(g) g.Select(Function(s) s.Split("|"c)(1) & "|" & s.Split("|"c)(2)).Distinct().Count())

        Dim sumTable As New DataTable
        sumTable.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", GetType(String))
        sumTable.Columns.Add("Συν.", GetType(Integer))
        sumTable.PrimaryKey = New DataColumn() {sumTable.Columns("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}
        sumTable.BeginLoadData()
        For Each teacher In teachers
            Dim row = sumTable.NewRow()
            row("ΟΝΟΜΑΤΕΠΩΝΥΜΟ") = teacher
            Dim cnt As Integer = 0
            commentCounts.TryGetValue(teacher, cnt)
            row("Συν.") = cnt
            sumTable.Rows.Add(row)
        Next
        sumTable.EndLoadData()
        ' Merged last, so Συν. is the rightmost column after Γρ. and the ExtraSup columns.
        TotalsTable.Merge(sumTable)

        Return TotalsTable
    End Function
End Class
