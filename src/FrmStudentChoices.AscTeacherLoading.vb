' Imports an ASC timetable export into the TimeTable and Teachers tables, and builds a sheet of
' seminar assignments per student. The single method sets up in-memory tables and passes them to
' ReadXML. It then may drop one term's cards and resolves each card's ids to names, emitting
' batched INSERT statements through RunSqlStudentChoices. While it walks the cards it gathers
' student rows for seminar lessons, later pivots them to one row per student number, and may pass
' them to ExportDTtoExcel. Teachers is rebuilt last, carrying PMP, TotSub, TPforSub, TPforSub2 and
' NoSubs over by name from the Teachers_ rows before the table is cleared.
Imports VB = Microsoft.VisualBasic

Partial Public Class FrmStudentChoices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the import in a fixed order: read, term filter, TimeTable rewrite, student pivot and
    ''' export, days8 update, Teachers rewrite. Each later step reads tables that the earlier steps
    ''' produced.
    ''' </summary>
    Private Sub LoadTeachersIntoDatabaseFromAsc()
        Dim dtDays As New DataTable
        dtDays.Columns.Add("days", Type.GetType("System.String"))
        dtDays.Columns.Add("name", Type.GetType("System.String"))
        Dim dtTerms As New DataTable
        dtTerms.Columns.Add("terms", Type.GetType("System.String"))
        dtTerms.Columns.Add("name", Type.GetType("System.String"))
        Dim dtSubjects As New DataTable
        dtSubjects.Columns.Add("subject id", Type.GetType("System.String"))
        dtSubjects.Columns.Add("name", Type.GetType("System.String"))
        ' dtTeachers and dtClasses are not declared here, unlike the other tables, so their
        ' columns are added to instances held by the form rather than to fresh locals.
        dtTeachers.Columns.Add("teacher id", Type.GetType("System.String"))
        dtTeachers.Columns.Add("name", Type.GetType("System.String"))
        Dim dtClassrooms As New DataTable
        dtClassrooms.Columns.Add("classroom id", Type.GetType("System.String"))
        dtClassrooms.Columns.Add("name", Type.GetType("System.String"))
        dtClasses.Columns.Add("class id", Type.GetType("System.String"))
        dtClasses.Columns.Add("name", Type.GetType("System.String"))
        dtClasses.Columns.Add("teacherid", Type.GetType("System.String"))
        Dim dtGroups As New DataTable
        dtGroups.Columns.Add("group id", Type.GetType("System.String"))
        dtGroups.Columns.Add("name", Type.GetType("System.String"))
        dtGroups.Columns.Add("entireclass", Type.GetType("System.Boolean"))
        Dim dtLessons As New DataTable
        dtLessons.Columns.Add("lesson id", Type.GetType("System.String"))
        dtLessons.Columns.Add("classids", Type.GetType("System.String"))
        dtLessons.Columns.Add("subjectid", Type.GetType("System.String"))
        dtLessons.Columns.Add("teacherids", Type.GetType("System.String"))
        dtLessons.Columns.Add("classroomids", Type.GetType("System.String"))
        dtLessons.Columns.Add("groupids", Type.GetType("System.String"))
        dtLessons.Columns.Add("seminargroup", Type.GetType("System.String"))
        Dim dtcards As New DataTable
        dtcards.Columns.Add("card lessonid", Type.GetType("System.String"))
        dtcards.Columns.Add("classroomids", Type.GetType("System.String"))
        dtcards.Columns.Add("period", Type.GetType("System.Int32"))
        dtcards.Columns.Add("terms", Type.GetType("System.String"))
        dtcards.Columns.Add("days", Type.GetType("System.String"))
        Dim dtStudents As New DataTable
        dtStudents.Columns.Add("student_id", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_firstname", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_lastname", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_name", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_classid", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_email", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_mobile", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_number", Type.GetType("System.String"))
        dtStudents.Columns.Add("student_partner_id", Type.GetType("System.String"))
        Dim dtStudentSubject As New DataTable
        dtStudentSubject.Columns.Add("subjectid", Type.GetType("System.String"))
        dtStudentSubject.Columns.Add("studentid", Type.GetType("System.String"))
        dtStudentSubject.Columns.Add("seminargroup", Type.GetType("System.String"))
        dtStudentSubject.Columns.Add("importance", Type.GetType("System.String"))
        dtStudentSubject.Columns.Add("alternatefor", Type.GetType("System.String"))

        ' Every lookup below matches on the id and name columns defined above, so these column
        ' names are what the rest of the method depends on.
        ReadXML(dtDays, dtTerms, dtSubjects, dtTeachers, dtClassrooms, dtClasses, dtGroups, dtLessons, dtcards,
                dtStudents, dtStudentSubject)

        'Αν αποτυπώνεται το πρόγραμμα για όλο το έτος επιλέγουμε ποιο τετράμηνο να κρατηθεί
        Dim r() = dtTerms.Select("terms='10' OR terms='01'")
        ' The term choice runs only when term code '10' or '01' is present, and the prompt appears
        ' only when both are present; otherwise every card is kept.
        If r.Count > 0 Then
            ' Any exception in this block is swallowed, for example from a SchoolYear value
            ' without a dash, and the import continues with every card.
            Try
                Dim r1() = dtTerms.Select("terms='10'")
                Dim r2() = dtTerms.Select("terms='01'")
                If r1.Count > 0 And r2.Count > 0 Then
                    Dim t1, t2 As String
                    t1 = r1(0)("name")
                    t2 = r2(0)("name")
                    Dim year_ = (From Settings In Settings_ Select Settings.Item("SchoolYear")).ElementAtOrDefault(0)
                    ' The default answer comes from the SchoolYear setting. A value "A - B" loses
                    ' its spaces and splits on the dash into A and B, so the window runs from
                    ' A/8/1 to B/1/15.
                    Dim years_ = Split(Replace(year_, " ", ""), "-")
                    Dim startyear As Date = years_(0) & "/8/1"
                    Dim endyear As Date = years_(1) & "/1/15"
                    ' The current time comes from the SQL Server, not the local machine.
                    Dim now As Date = GetDateTimeFromSQLServer()
                    Dim suggest As Integer = 1
                    ' Inside the window the suggested answer is 1, outside it 2; the user can
                    ' still type either.
                    If now >= startyear And now <= endyear Then
                        suggest = 1
                    Else
                        suggest = 2
                    End If
                    Dim suggested As String = suggest
                    Dim t As String = suggest
                    ' The prompt repeats until the text is exactly "1" or "2"; Cancel or an empty
                    ' answer returns an empty string, so the box is shown again.
                    Do
                        suggested = InputBox("Πληκτρολογήστε 1 για '" & t1 & "' και 2 για " & "'" & t2 & "'", "Επιλέξτε τετράμηνο", suggest)
                    Loop Until suggested = "1" Or suggested = "2"

                    ' Answer 1 is shown beside the name of term '10' and sets t to '01'. The '01'
                    ' cards are then removed and the '10' cards remain; answer 2 does the
                    ' opposite.
                    If suggested = 1 Then
                        t = "01"
                    Else
                        t = "10"
                    End If

                    'Αφαιρούμε τα μαθήματα του τετραμήνου που δε χρειαζόμαστε

                    Dim rr() = dtcards.Select("terms='" & t & "'")
                    ' The rows are collected by Select first, so the loop never removes from the
                    ' collection it is iterating.
                    For Each d As DataRow In rr
                        dtcards.Rows.Remove(d)
                    Next
                End If
            Catch ex As Exception
            End Try
        End If

        ' TimeTable is emptied and its identity counter reset before any insert, so each import
        ' fully replaces the previous timetable.
        Dim SQL As String = "DELETE FROM TimeTable;"
        RunSqlStudentChoices(SQL, 0, 0)
        SQL = "DBCC CHECKIDENT(TimeTable, RESEED, 0);"
        RunSqlStudentChoices(SQL, 0, 0)
        ' Each card appends a "(...), " tuple to this header; cnt counts the tuples in the current
        ' batch.
        SQL = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "

        Dim cnt As Integer = 0
        ' Collects, separated by ";", the names of days that have an eighth-period lesson.
        Dim DaysWeHaveLessons8 As String = ""
        Dim DaysWeHaveLessons8flag As Boolean = False

        ' Holds one row per student and seminar lesson. Only ΟΝΟΜΑ, ΑΡ.ΜΗΤ., Νέο Τμήμα and the J
        ' to Z columns receive values; the others get empty strings.
        Dim dtInstancies As New DataTable
        dtInstancies.Columns.Add("ΟΝΟΜΑ", Type.GetType("System.String"))
        dtInstancies.Columns.Add("ΑΡ.ΜΗΤ.", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Κατεύθυνση", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Είδίκευση", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Νέο Τμήμα", Type.GetType("System.String"))
        dtInstancies.Columns.Add("F", Type.GetType("System.String"))
        dtInstancies.Columns.Add("G", Type.GetType("System.String"))
        dtInstancies.Columns.Add("H", Type.GetType("System.String"))
        dtInstancies.Columns.Add("I", Type.GetType("System.String"))
        dtInstancies.Columns.Add("J", Type.GetType("System.String"))
        dtInstancies.Columns.Add("K", Type.GetType("System.String"))
        dtInstancies.Columns.Add("L", Type.GetType("System.String"))
        dtInstancies.Columns.Add("M", Type.GetType("System.String"))
        dtInstancies.Columns.Add("N", Type.GetType("System.String"))
        dtInstancies.Columns.Add("O", Type.GetType("System.String"))
        dtInstancies.Columns.Add("P", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Q", Type.GetType("System.String"))
        dtInstancies.Columns.Add("R", Type.GetType("System.String"))
        dtInstancies.Columns.Add("S", Type.GetType("System.String"))
        dtInstancies.Columns.Add("T", Type.GetType("System.String"))
        dtInstancies.Columns.Add("U", Type.GetType("System.String"))
        dtInstancies.Columns.Add("V", Type.GetType("System.String"))
        dtInstancies.Columns.Add("W", Type.GetType("System.String"))
        dtInstancies.Columns.Add("X", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Y", Type.GetType("System.String"))
        dtInstancies.Columns.Add("Z", Type.GetType("System.String"))

        ' Each card places a lesson at a day and period, and its ids are resolved through the
        ' other tables. Every lookup takes the first match with ElementAtOrDefault(0), which
        ' yields Nothing when no row matches.
        For Each rw As DataRow In dtcards.Rows
            ' The lesson's whole teacherids value is compared against a single teacher id.
            Dim teacherids As String = (From Lesson In dtLessons Where Lesson.Item("lesson id") = rw("card lessonid") Select Lesson.Item("teacherids")).ElementAtOrDefault(0)
            Dim teacher_name As String = (From Teacher In dtTeachers Where Teacher.Item("teacher id") = teacherids Select Teacher.Item("name")).ElementAtOrDefault(0)
            Dim day_ As String = rw("days")
            Dim day As String = (From Days In dtDays Where Days.Item("days") = day_ Select Days.Item("name")).ElementAtOrDefault(0)
            Dim period As Integer = rw("period")
            Dim subject_id As String = (From Lesson In dtLessons Where Lesson("lesson id") = rw("card lessonid") Select Lesson("subjectid")).ElementAtOrDefault(0)
            Dim subject_name As String = (From Subjects In dtSubjects Where Subjects.Item("subject id") = subject_id Select Subjects.Item("name")).ElementAtOrDefault(0)
            ' The room name comes from the card's own classroomids, not from the lesson.
            Dim classroomids As String = (From ClassRooms In dtClassrooms Where ClassRooms.Item("classroom id") = rw("classroomids") Select ClassRooms.Item("name")).ElementAtOrDefault(0)
            Dim classids As String = (From Lessons In dtLessons Where Lessons.Item("lesson id") = rw("card lessonid") Select Lessons.Item("classids")).ElementAtOrDefault(0)
            ' Class names are joined with a trailing comma that Left then strips, so ids "c1,c2"
            ' give "NameA,NameB," and then "NameA,NameB". An empty classids splits into one empty
            ' id, giving "," and finally "".
            Dim classes_class_ids() As String = Split(classids, ",")
            Dim classNames As String = ""
            For Each classes_class_id As String In classes_class_ids
                Dim classes_name As String = (From Classes In dtClasses Where Classes.Item("class id") = classes_class_id Select Classes.Item("name")).ElementAtOrDefault(0)
                classNames &= classes_name & ","
            Next
            classNames = VB.Left(classNames, classNames.Length - 1)

            Dim groupids As String = (From Lessons In dtLessons Where Lessons.Item("lesson id") = rw("card lessonid") Select Lessons.Item("groupids")).ElementAtOrDefault(0)
            Dim group_ids() As String = Split(groupids, ",")
            ' entireclass is looked up with the whole groupids string; when no group has that id
            ' the result is Nothing, which becomes False.
            Dim tolerance As Boolean = (From Groups In dtGroups Where Groups.Item("group id") = groupids Select Groups.Item("entireclass")).ElementAtOrDefault(0)
            Dim tolerance_ As String = ""
            ' Group names are joined and trimmed the same way as class names.
            For Each group_id As String In group_ids
                Dim tolerance_name As String = (From Groups In dtGroups Where Groups.Item("group id") = group_id Select Groups.Item("name")).ElementAtOrDefault(0)
                tolerance_ &= tolerance_name & ","
            Next
            tolerance_ = VB.Left(tolerance_, tolerance_.Length - 1)

            Dim tmsynd As String
            ' A whole-class lesson is labelled with the class names alone; otherwise an underscore
            ' and the group names follow, for example "NameA_Group1".
            If tolerance = True Then
                tmsynd = classNames
            Else
                tmsynd = classNames & "_" & tolerance_
            End If

            ' This branch runs only when no group name was resolved and the group is not marked
            ' entireclass, so at this point tmsynd is the class names followed by "_".
            If tolerance = False And tolerance_ = "" Then 'Πρόκειται για τμήμα με μαθητές; Εισαγωγή στους μαθητές και στα Instancies
                Dim seminarGroup As String = (From Lessons In dtLessons Where Lessons.Item("lesson id") = rw("card lessonid") Select Lessons.Item("seminargroup")).ElementAtOrDefault(0)
                'Για κάθε μαθητή με seminarGroup που λαμβάνει το μάθημα του δίνουμε το ΤμΣυνδ
                Dim studentids = From StudentSubject In dtStudentSubject Where StudentSubject("seminargroup") = seminarGroup Select StudentSubject("studentid")
                ' A copy is kept because tmsynd is overwritten for each student below.
                Dim tmsyndBase As String = tmsynd
                ' Students are matched through dtStudentSubject by seminar group alone, not by
                ' subject.
                For Each studentid As String In studentids
                    Dim studentname = From Students In dtStudents Where Students("student_id") = studentid Select Students("student_name")
                    Dim classId As Object = (From Students In dtStudents Where Students("student_id") = studentid Select Students("student_classid")).ElementAtOrDefault(0)
                    Dim classId2 As Object = (From Classes In dtClasses Where Classes.Item("class id") = classId Select Classes.Item("name")).ElementAtOrDefault(0)
                    Dim studentnumber As Object = (From Students In dtStudents Where Students("student_id") = studentid Select Students("student_number")).ElementAtOrDefault(0)

                    ' studentname holds every dtStudents row with this id, so each duplicate of a
                    ' student yields its own candidate row.
                    For Each studentname_ As String In studentname
                        Dim r1 = dtInstancies.NewRow
                        r1("ΟΝΟΜΑ") = studentname_
                        r1("ΑΡ.ΜΗΤ.") = studentnumber
                        r1("Κατεύθυνση") = ""
                        r1("Είδίκευση") = ""
                        r1("Νέο Τμήμα") = classId2
                        r1("F") = ""
                        r1("G") = ""
                        r1("H") = ""
                        r1("I") = ""
                        Dim s As String = ""
                        ' Iterating a String yields its characters. For seminarGroup "x" and
                        ' subject "Math", s becomes "Math_x", so J reads like "NameA_Math_x".
                        For Each s1 As String In seminarGroup
                            s &= subject_name & "_" & s1
                        Next
                        r1("J") = tmsyndBase & s
                        r1("K") = ""
                        r1("L") = ""
                        r1("M") = ""
                        r1("N") = ""
                        r1("O") = ""
                        r1("P") = ""
                        r1("Q") = ""
                        r1("R") = ""
                        r1("S") = ""
                        r1("T") = ""
                        r1("U") = ""
                        r1("V") = ""
                        r1("W") = ""
                        r1("X") = ""
                        r1("Y") = ""
                        r1("Z") = ""
                        ' Each pair of student number and J is added only once, so the same
                        ' seminar lesson on several cards gives a single row.
                        Dim found As Boolean = (From dtsc In dtInstancies Where dtsc("ΑΡ.ΜΗΤ.") = studentnumber And dtsc("J") = r1("J")
                                                Select dtsc).Count > 0
                        If Not found Then
                            dtInstancies.Rows.Add(r1)
                        End If
                        ' tmsynd takes the last student's J value, and that is what this card's
                        ' TimeTable row stores. With no matching students it keeps the
                        ' class-and-group label.
                        tmsynd = r1.Item("J")
                    Next

                Next
            End If
            ' Text values have their single quotes doubled before they go into the statement;
            ' period is numeric and is inserted as is.
            SQL &= "('" & Replace(teacher_name, "'", "''") & "', '" & Replace(day, "'", "''") & "', " & period & ", '" & Replace(subject_name, "'", "''") & "', '" & Replace(tmsynd, "'", "''") & "', '" & Replace(classroomids, "'", "''") & "'), "
            cnt += 1

            ' Statements are flushed every 1000 tuples by cutting the trailing ", " and adding
            ' ";". With 2500 cards, two batches run here and the last 500 run after the loop.
            If cnt = 1000 Then
                SQL = VB.Left(SQL, SQL.Length - 2)
                SQL &= ";"
                RunSqlStudentChoices(SQL, 0, 0)
                SQL = "INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES "
                cnt = 0
            End If
            ' Only cards with a non-empty label count, and each day is added once; the membership
            ' test is a substring check on the ";" list.
            If period = 8 And tmsynd <> "" Then ' Έλεγχος για την καταχώριση σε αρχείο παραμέτρων, στο πεδίο days των ημερών που έχουν ωρολόγιο στην 8η ώρα
                If DaysWeHaveLessons8.Contains(day) = False Then
                    DaysWeHaveLessons8 &= day & ";"
                    DaysWeHaveLessons8flag = True
                End If
            End If
        Next

        ' Pivots dtInstancies to one row per student number. The J values of all that student's
        ' rows go into J, K, L and onward of the first row, and the other rows are deleted. A
        ' student with rows J1, J2 and J3 ends with J=J1, K=J2 and L=J3.
        If dtInstancies.Rows.Count > 0 Then
            ' The copy serves as a work queue, so dtInstancies can be edited while the students
            ' are walked.
            Dim dtCopy As DataTable = dtInstancies.Copy
            Dim rw As String = ""
            ' "j" finds column J because DataTable column lookup falls back to a case-insensitive
            ' match. The array gives room for 17 values per student.
            Dim columns() As String = {"j", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"}
            While dtCopy.Rows.Count > 0
                Dim ra As DataRow = dtCopy.Rows(0)
                ' rw is a String, so the student number keeps any leading zeros.
                rw = ra.Item("ΑΡ.ΜΗΤ.")
                ' ra2 and ra3 hold the same student's rows in the original and in the copy, in
                ' matching order; ra2(0) is the row that is kept.
                Dim ra2() As DataRow = dtInstancies.Select("[ΑΡ.ΜΗΤ.]='" & rw & "'")
                Dim ra3() As DataRow = dtCopy.Select("[ΑΡ.ΜΗΤ.]='" & rw & "'")
                Dim c As Integer = 0
                For Each rb As DataRow In ra3
                    Dim pp As String = rb.Item("J")
                    ' Removing each processed row from the copy moves the While loop on to the
                    ' next student.
                    dtCopy.Rows.Remove(rb)
                    ra2(0).Item(columns(c)) = pp
                    c += 1
                Next
                ' The loop starts at 1 so that the first row, which now holds every J value,
                ' stays.
                For i As Integer = 1 To ra2.Count - 1
                    dtInstancies.Rows.Remove(ra2(i))
                Next
            End While
            ' Export is skipped only when both rbAsc and chkStudentNamesClassesChoices are
            ' checked.
            If Not (rbAsc.Checked And chkStudentNamesClassesChoices.Checked) Then
                ExportDTtoExcel(dtInstancies, False)
            End If

        End If

        ' The last partial batch is trimmed and run only if it holds tuples. When the card count
        ' is a multiple of 1000, the string is just the header and is not sent.
        SQL = VB.Left(SQL, SQL.Length - 2)
        SQL &= ";"
        If cnt > 0 Then
            RunSqlStudentChoices(SQL, 0, 0)
        End If

        If DaysWeHaveLessons8flag = True Then ' Υπάρχουν μάθήματα στην 8η ώρα; Αν ναι, να ενημερώσουμε τον Ωρολόγιο
            ' Drops the final ";" so that days8 receives a list like "Day1;Day2".
            DaysWeHaveLessons8 = VB.Left(DaysWeHaveLessons8, DaysWeHaveLessons8.Length - 1)
            SQL = "UPDATE Settings SET days8 = '" & Replace(DaysWeHaveLessons8, "'", "''") & "';"
            RunSqlStudentChoices(SQL, 0, 0)
        End If

        'Διαγράφουμε τους καθηγητές που υπάρχουν ήδη στον πίνακα θέτοντας xreostisPmp, xreostis από αυτούς
        Dim xreostis As New Dictionary(Of String, String)
        ' Current values from Teachers_ are captured by FullName before Teachers is deleted, so
        ' they can be written back onto the reimported names.
        Dim TotSub As New Dictionary(Of String, Integer)
        Dim TPforSub As New Dictionary(Of String, Integer)
        Dim TPforSub2 As New Dictionary(Of String, Integer)
        Dim NoSubs As New Dictionary(Of String, Boolean)
        For Each r1 As DataRow In Teachers_.Rows
            ' PMP is stored only when non-empty, so a teacher without PMP gets "" below.
            If r1.Item("PMP").ToString.Length > 0 Then
                xreostis.Add(r1.Item("FullName"), r1.Item("PMP"))
            End If
            TotSub.Add(r1.Item("FullName"), r1.Item("TotSub"))
            TPforSub.Add(r1.Item("FullName"), r1.Item("TPforSub"))
            TPforSub2.Add(r1.Item("FullName"), r1.Item("TPforSub2"))
            NoSubs.Add(r1.Item("FullName"), r1.Item("NoSubs"))
        Next

        SQL = "INSERT INTO Teachers (PMP, FullName, TotSub,TPforSub, NoSubs, TPforSub2) VALUES "

        ' Sorting the default view and taking ToTable(True, "name") gives distinct names in
        ' ascending order; duplicate names from the timetable become one teacher row.
        dtTeachers.DefaultView.Sort = "name ASC"
        Dim dtTeachers_NoDuplicates As New DataTable
        dtTeachers_NoDuplicates = dtTeachers.DefaultView.ToTable(True, "name")
        For Each r1 As DataRow In dtTeachers_NoDuplicates.Rows
            ' Names are concatenated into the INSERT without escaping. An apostrophe would break
            ' the statement, so the program stops here, before Teachers is deleted below.
            If r1.Item("Name").ToString.Contains("'") Then
                MsgBox("Το όνομα: " & r1.Item("Name").ToString & " περιέχει το χαρακτήρα ""'"" που δεν είναι αποδεκτός. Παρακαλώ διορθώστε." & vbNewLine & "Η εφαρμογή δεν μπορεί να συνεχίσει και θα τερματιστεί. Η εισαγωγή των δεδομένων δεν έχει ολοκληρωθεί.", MsgBoxStyle.Critical, "Κρίσιμο σφάλμα")
                End
            End If
            ' Names missing from Teachers_ get defaults: empty PMP, TotSub 7, TPforSub and
            ' TPforSub2 0, and NoSubs 0.
            Dim xreostisPmp As String = If(xreostis.ContainsKey(r1.Item("name")), xreostis(r1.Item("name")), "")
            Dim teacherTotSub As Integer = If(TotSub.ContainsKey(r1.Item("name")), TotSub(r1.Item("name")), 7)
            Dim teacherTPforSub As Integer = If(TPforSub.ContainsKey(r1.Item("name")), TPforSub(r1.Item("name")), 0)
            Dim teacherTPforSub2 As Integer = If(TPforSub2.ContainsKey(r1.Item("name")), TPforSub2(r1.Item("name")), 0)
            ' NoSubs is held as a Boolean and written as 1 or 0.
            Dim teacherNoSubs As Integer = If(If(NoSubs.ContainsKey(r1.Item("name")), NoSubs(r1.Item("name")), False), 1, 0)
            SQL &= "('" & Replace(xreostisPmp, "'", "''") & "', '" & r1.Item("name") & "', " & teacherTotSub & ", " & teacherTPforSub & ", " & teacherNoSubs & ", " & teacherTPforSub2 & "), "
        Next
        ' Trims the trailing ", " of the last tuple.
        SQL = VB.Left(SQL, SQL.Length - 2)
        SQL &= ";"
        ' The delete, identity reset and insert run only after the whole statement is built from
        ' the in-memory dictionaries, so the old values are read before the table is cleared.
        RunSqlStudentChoices("DELETE FROM Teachers;", 0, 0)
        RunSqlStudentChoices("DBCC CHECKIDENT(Teachers, RESEED, 0);", 0, 0)
        RunSqlStudentChoices(SQL, 0, 0)
    End Sub

End Class
