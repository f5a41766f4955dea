' Builds a per-teacher totals table for the exams form, with one row per teacher name in the
' active timetable. Each row holds a count of the exam students that teacher teaches, one
' supervision-slot count per ExtraSup room and an overall supervision-slot count. Data come from
' Access queries plus the in-memory Students_, StudentChoices_ and ExtraSup, limited to exams
' dated on or after dtpStartCountDate. Each count is built as a two-column table keyed on teacher
' name and merged into the result, so columns appear in merge order.
Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns columns ΟΝΟΜΑΤΕΠΩΝΥΜΟ and Γρ., then one Int32 column per ExtraSup key, then Συν.;
    ''' teachers with no matches get 0 rather than a missing value.
    ''' </summary>
    Private Function dgvTotalsPartGR_OLD() As DataTable

        Dim tmSynd$ = "SELECT * FROM " & TimeTable2Use
        Dim tm As DataTable = RunSqlAccessR(tmSynd, -10, 0)

        Dim naSynd$ = "SELECT * FROM tblExams_ExtraRooms"
        Dim na As DataTable = RunSqlAccessR(naSynd, -10, 0)

        Dim stSynd$ = "SELECT * FROM tblExams_Students"
        Dim sts As DataTable = RunSqlAccessR(stSynd, -10, 0)

        Dim ttSynd2$ = "SELECT * FROM tblExams_TimeTable"
        Dim tt2 As DataTable = RunSqlAccessR(ttSynd2, -10, 0)

        Dim eDsSynd$ = "SELECT * FROM tblExams_Subjects"
        Dim eDs As DataTable = RunSqlAccessR(eDsSynd, -10, 0)

        ' Dates are compared as "yyyy/MM/dd" strings: the format is fixed-width and puts the year
        ' first, so string order matches calendar order.
        Dim startCountDate$ = dtpStartCountDate.Value.ToString("yyyy/MM/dd")


        ' Exam subjects that have at least one registered student and an exam date inside the
        ' counting window.
        Dim AllSubjects As List(Of Object) = (From ett In tt2
                                              Join st In sts On ett!ExamsSubject Equals st!ExamsSubject
                                              Where startCountDate <= Convert.ToDateTime(ett!ExamDate).ToString("yyyy/MM/dd")
                                              Select ett!ExamsSubject
                                              Distinct).ToList


        ' AM values of exam students no longer than AM_Length; these students are also matched
        ' through their Class below.
        Dim SyndlAM_ = (From es In sts
                        Where es!AM.ToString.Length <= AM_Length
                        Select Convert.ToString(es!AM) Distinct).ToList

        ' Pairs each student's AM with each of their elective choices.
        Dim StudentSubjectsJoin = From s In Students_
                                  Join sc In StudentChoices_ On s!StudentID Equals sc!StudentID
                                  Select s!AM, sc!Choice

        ' Adds an (AM, Class) pair for each student whose AM appears among the exam registrations,
        ' so a timetable row for a whole class matches as well as one for an elective choice.
        Dim StudentSubjects = StudentSubjectsJoin.Union(From s In Students_
                                                        Where SyndlAM_.Contains(Convert.ToString(s!AM))
                                                        Select s!AM, Choice = s![Class]).ToList

        ' Links each teacher to the students of each timetable section (TmSynd) they teach,
        ' keeping only subjects examined in the window.
        Dim SyndvAMs = (From tt2u In tm
                        Join scc In StudentSubjects On tt2u!TmSynd Equals scc.Choice
                        Where AllSubjects.Contains(tt2u!Subject)
                        Select tt2u!TeacherName, scc.AM, tt2u!Subject
                        Distinct).ToList

        ' Keeps a teacher-student-subject triple only when that student is actually registered for
        ' that exam subject; AM is compared as text on both sides.
        Dim vSs = (From tss In SyndvAMs
                   Join es In sts On tss.Subject Equals es!ExamsSubject And Convert.ToString(tss.AM) Equals Convert.ToString(es!AM)
                   Select tss.TeacherName, tss.AM, tss.Subject).ToList

        ' Counts the surviving triples per teacher.
        Dim vM = (From tss In vSs
                  Group By tss.TeacherName Into Group
                  From g In Group.DefaultIfEmpty
                  Select g.TeacherName, cou = Group.Count
                  Order By TeacherName
                  Distinct).ToList

        ' Left-joins every teacher in the timetable so teachers without examined students still
        ' appear with 0. Distinct collapses the many timetable rows each teacher has into one row
        ' per teacher.
        Dim xFr = (From tt2u In tm
                   Group Join tt In vM On tt2u!TeacherName Equals tt.TeacherName
                    Into Group
                   From g In Group.DefaultIfEmpty
                   Order By tt2u!TeacherName
                   Select TeacherName = tt2u!TeacherName,
                        co = If(g Is Nothing, 0, g.cou)
                    Distinct).ToList


        Dim dtF As New DataTable
        dtF.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", Type.GetType("System.String"))
        dtF.Columns.Add("Γρ.", Type.GetType("System.Int32"))

        For Each s_ In xFr

            Dim rw As DataRow = dtF.NewRow
            rw!ΟΝΟΜΑΤΕΠΩΝΥΜΟ = s_.TeacherName
            rw("Γρ.") = s_.co
            dtF.Rows.Add(rw)

        Next

        'Φέρνει τις επιτηρήσεις των καθηγητών
        Dim dt0esU As New DataTable

        ' Supervisions recorded for extra rooms in the window; Convert.ToString turns a null
        ' Comment into an empty string.
        Dim ListSyn0e = (From er In na
                         Where startCountDate <= Convert.ToDateTime(er!ExamDate).ToString("yyyy/MM/dd")
                         Select er!ExamRoom, er!Supervisor, er!ExamDate, er!StartTime, Comment = Convert.ToString(er!Comment)).ToList

        ' Supervisions taken from the supervisor stored on each student's exam row, with the date
        ' and time from the exam timetable. Each is tagged with a fixed non-empty comment, so all
        ' of them count toward Συν. below.
        Dim ListSyn0es = (From es In sts
                          Join ett In tt2 On es!ExamsSubject Equals ett!ExamsSubject
                          Where startCountDate <= Convert.ToDateTime(ett!ExamDate).ToString("yyyy/MM/dd")
                          Select es!ExamRoom, es!Supervisor, ett!ExamDate, ett!StartTime, Comment = "Επιτήρηση").ToList

        Dim Union0e = (ListSyn0e.Union(ListSyn0es))

        ' Left join on supervisor name: teachers with no supervision get one row with empty
        ' fields, which the Συν. count later skips through its empty-comment filter.
        Dim ListSyn02es = (From tt2u In tm
                           Group Join uq3 In Union0e On tt2u!TeacherName Equals uq3.Supervisor
                           Into Group
                           From g In Group.DefaultIfEmpty
                           Select ΟΝΟΜΑΤΕΠΩΝΥΜΟ = tt2u!TeacherName,
                                  ExamRoom = If(g Is Nothing, "", g.ExamRoom),
                                  ExamDate = If(g Is Nothing, "", g.ExamDate),
                                  StartTime = If(g Is Nothing, "", g.StartTime),
                                  Comment = If(g Is Nothing, "", g.Comment)).ToList

        ' Sorts by teacher, date and start time; Distinct removes the repeats caused by the
        ' teacher appearing in several timetable rows.
        ListSyn02es = (From s_q4 In ListSyn02es
                       Order By s_q4.ΟΝΟΜΑΤΕΠΩΝΥΜΟ Ascending,
                                s_q4.ExamDate Ascending,
                                s_q4.StartTime Ascending
                       Select s_q4.ΟΝΟΜΑΤΕΠΩΝΥΜΟ, s_q4.ExamRoom, s_q4.ExamDate, s_q4.StartTime, s_q4.Comment
                       Distinct).ToList

        dt0esU = New DataTable
        dt0esU.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", Type.GetType("System.String"))
        dt0esU.Columns.Add("ExamRoom", Type.GetType("System.String"))
        dt0esU.Columns.Add("ExamDate", Type.GetType("System.String"))
        dt0esU.Columns.Add("StartTime", Type.GetType("System.String"))
        dt0esU.Columns.Add("Comment", Type.GetType("System.String"))
        For Each s_q4 In ListSyn02es
            Dim rw As DataRow = dt0esU.NewRow
            rw!ΟΝΟΜΑΤΕΠΩΝΥΜΟ = s_q4.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
            rw!ExamRoom = s_q4.ExamRoom
            rw!ExamDate = s_q4.ExamDate
            rw!StartTime = s_q4.StartTime
            rw!Comment = s_q4.Comment
            dt0esU.Rows.Add(rw)
        Next
        'Συμπερήληψη Extra REAL συν1 για την στρογγυλοποίηση για όλες τις ενδιάμεσες ώρες
        Dim dt_0es As New DataTable
        ' Each ExtraSup entry supplies a column name (Key) and a room name (Value); one count
        ' column is added per entry.
        For Each exsup In ExtraSup

            Dim Xt = exsup.Key
            Dim Value = exsup.Value

            ' Groups the teacher's rows in this room by date and start time, so several rows for
            ' the same slot count once.
            Dim syn2_ = (From sql In dt0esU
                         Where sql!ExamRoom = Value
                         Group By ΟΝΟΜΑΤΕΠΩΝΥΜΟ = sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, ExamDate = sql!ExamDate, StartTime = sql!StartTime Into Group
                         From g In Group
                         Select g!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, g!ExamDate, g!StartTime, Count = Group.Count
                         Distinct).ToList

            ' Number of distinct slots per teacher in this room. For example, two rows for one
            ' slot plus one row for another slot give 2.
            Dim Syn4 = (From t In syn2_
                        Group By t.ΟΝΟΜΑΤΕΠΩΝΥΜΟ Into Group
                        From g In Group
                        Order By g.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
                        Select g.ΟΝΟΜΑΤΕΠΩΝΥΜΟ, cou = Group.Count
                        Distinct).ToList

            ' Left join against every teacher already in dtF, filling 0 where the teacher never
            ' supervised this room.
            Dim Syn6 = (From sql In dtF
                        Group Join t1 In Syn4
                        On sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ Equals t1.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
                        Into Group
                        From g In Group.DefaultIfEmpty
                        Select ΟΝΟΜΑΤΕΠΩΝΥΜΟ = sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, X = If(g Is Nothing, 0, g.cou)).ToList

            dt_0es = New DataTable
            dt_0es.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", Type.GetType("System.String"))
            dt_0es.Columns.Add(Xt, Type.GetType("System.Int32"))
            For Each s In Syn6
                Dim rw1 As DataRow = dt_0es.NewRow
                rw1!ΟΝΟΜΑΤΕΠΩΝΥΜΟ = s.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
                rw1(Xt) = s.X
                dt_0es.Rows.Add(rw1)
            Next

            ' Merge matches rows by primary key and adds the new column; without the keys on both
            ' tables the rows would be appended instead of combined. dt_0es is a new table on each
            ' pass, so its key is set again each time.
            dtF.PrimaryKey = New DataColumn() {dtF.Columns.Item("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}
            dt_0es.PrimaryKey = New DataColumn() {dt_0es.Columns.Item("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}
            dtF.Merge(dt_0es)
            Dim re As Integer = 0
        Next

        ' All real supervisions, from both sources, grouped into distinct date and start-time
        ' slots per teacher.
        Dim ListSyn = (From sql In dt0esU
                       Where sql!Comment <> ""
                       Group By ΟΝΟΜΑΤΕΠΩΝΥΜΟ = sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, ExamDate = sql!ExamDate, StartTime = sql!StartTime Into Group
                       From g In Group
                       Select g!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, g!ExamDate, g!StartTime, Count = Group.Count
                       Distinct).ToList

        Dim Syn6a = (From t In ListSyn
                     Group By t.ΟΝΟΜΑΤΕΠΩΝΥΜΟ Into Group
                     From g In Group
                     Order By g.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
                     Select g.ΟΝΟΜΑΤΕΠΩΝΥΜΟ, cou = Group.Count
                     Distinct).ToList

        ' Left join so that every teacher gets a Συν. value, 0 when they have no supervision.
        Dim Syn7 = (From sql In dtF
                    Group Join t1 In Syn6a
                                        On sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ Equals t1.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
                    Into Group
                    From g In Group.DefaultIfEmpty
                    Select ΟΝΟΜΑΤΕΠΩΝΥΜΟ = sql!ΟΝΟΜΑΤΕΠΩΝΥΜΟ, X = If(g Is Nothing, 0, g.cou)).ToList

        'Count all teachers from exams
        dt_0es = New DataTable
        dt_0es.Columns.Add("ΟΝΟΜΑΤΕΠΩΝΥΜΟ", Type.GetType("System.String"))
        dt_0es.Columns.Add("Συν.", Type.GetType("System.Int32"))

        For Each s In Syn7

            Dim rw1 As DataRow = dt_0es.NewRow
            rw1!ΟΝΟΜΑΤΕΠΩΝΥΜΟ = s.ΟΝΟΜΑΤΕΠΩΝΥΜΟ
            rw1("Συν.") = s.X
            dt_0es.Rows.Add(rw1)

        Next

        ' The same keyed merge as in the loop, which appends Συν. as the last column.
        dtF.PrimaryKey = New DataColumn() {dtF.Columns.Item("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}
        dt_0es.PrimaryKey = New DataColumn() {dt_0es.Columns.Item("ΟΝΟΜΑΤΕΠΩΝΥΜΟ")}

        dtF.Merge(dt_0es)
        Return dtF

    End Function

End Class
