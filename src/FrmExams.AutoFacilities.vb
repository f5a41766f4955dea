' Assigns numbers to the facilities column of tblExams_Students for the students listed in
' tblSpecialNeedsStudents. It first finds the next free numbers below 900 and from 900 upward,
' then builds sem_st, an in-memory table with one row per student and exam subject. Several passes
' then renumber sem_st rows: per subject, for students lacking entry 4 (900+ range), per teacher
' and subject for ΑΚ, and per student for ΜΕ, ΚΟ and entry-7 students. Later passes overwrite
' earlier ones, so pass order decides each final number. Only rows whose stored value is 1 are
' written back, then LoadStudentParameters runs.
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Color


Partial Public Class FrmExams
    Inherits Form

    ''' <summary>
    ''' No row of tblExams_Students changes until the final update loop, so an exception in any
    ''' numbering pass leaves the table as it was.
    ''' </summary>
    Private Sub AutoLoadDiefkolinseis()
        Dim dt As DataTable
        Dim sql As String
        Dim StartFacilities As Integer
        Dim StartFacMe As Integer
        Dim sem_st As DataTable
        Dim fac_col As List(Of Object)
        Dim diefk() As String

        'ΕΛΕΞΤΕΣ ΠΡΟΣ 2O
        '------------
        '------------
        'ΒΡΗΚΑΜΕ ΤΟ MAX ΑΡΙΘΜΟ ΔΙΕΥΚΟΛΥΝΣΗΣ ΠΟΥ ΖΗΤΑΕΙ Ο ΜΕΛΕΤΗΤΗΣ
        StartFacilities = 1
        sql = "SELECT MAX([facilities]) AS max_facilities FROM [tblExams_Students] WHERE facilities<900"
        dt = RunSqlAccessR(sql, -10, 0)
        ' MAX returns NULL when no row is below 900, so IsNumeric fails and the default 1 stays;
        ' the first new number is then 2.
        If dt.Rows.Count > 0 And IsNumeric(dt.Rows(0)("max_facilities")) Then StartFacilities = dt.Rows(0)("max_facilities")

        'ΒΡΗΚΑΜΕ ΤΟ 1O ΑΡΙΘΜΟ ΔΙΕΥΚΟΛΥΝΣΗΣ ΠΟΥ ΕΧΟΥΜΕ ΝΑ ΒΑΛΟΥΜΕ
        StartFacilities += 1

        'ΒΡΗΚΑΜΕ ΤΟ MAX ΑΡΙΘΜΟ ΔΙΕΥΚΟΛΥΝΣΗΣ ΠΟΥ ΖΗΤΑΕΙ Ο ΜΕΛΕΤΗΤΗΣ - ΔΙΕΥΚΟΛΥΝΣΕΙΣ ΣΤΝ 1Ο
        StartFacMe = 900
        sql = "SELECT MAX([facilities]) AS max_facilities FROM [tblExams_Students] WHERE facilities>=900"
        dt = RunSqlAccessR(sql, -10, 0)
        ' The 900-and-above range is counted separately, so StartFacMe starts at 901 when no such
        ' value exists yet, or at max+1 otherwise (e.g. 905 gives 906).
        If dt.Rows.Count > 0 And IsNumeric(dt.Rows(0)("max_facilities")) Then StartFacMe = dt.Rows(0)("max_facilities")

        'ΒΡΗΚΑΜΕ ΤΟ 1O ΑΡΙΘΜΟ ΔΙΕΥΚΟΛΥΝΣΗΣ ΠΟΥ ΕΧΟΥΜΕ ΝΑ ΒΑΛΟΥΜΕ  - ΔΙΕΥΚΟΛΥΝΣΕΙΣ ΣΤΝ 1Ο
        StartFacMe += 1


        sql = "SELECT [tblSpecialNeedsStudentsID],[AM],[Sex],[ID_No],[Ar_Fak]," _
            & "[problems],[diefkolynseis],[apallages],[category],[magnify],[stirixi],[homeSubjects],[comments] " _
            & "FROM [tblSpecialNeedsStudents]"
        ' dt keeps these special-needs rows for every later pass; the diefkolynseis and category
        ' columns are read from it again below.
        dt = RunSqlAccessR(sql, -10, 0)

        sem_st = New DataTable
        sem_st.Columns.Add("AM", Type.GetType("System.String"))
        sem_st.Columns.Add("Μάθημα", Type.GetType("System.String"))
        sem_st.Columns.Add("Διευκόλυνση", Type.GetType("System.Int32"))

        'BRISKOUME TA APARAITITA STOIXEIA GIA KAZOYALO VALTO ALLA DIATIREITE TA GIATI MPOREI KAPOY ALLOY NA XRISIMOPOIITHI :-)
        For Each row As DataRow In dt.Rows

            '8.3 βρίσκουμε τα τμήματα του μαθητή
            sql = "SELECT [ExamsSubject] FROM [tblExams_Students] WHERE AM='" & Replace(row("AM").ToString, "'", "''") & "'"
            ' Apostrophes in AM are doubled so the value stays inside the SQL literal; a student
            ' with no exam rows adds nothing to sem_st.
            Dim row_ex_sub As DataTable = RunSqlAccessR(sql, -10, 0)

            For Each row1 As DataRow In row_ex_sub.Rows
                Dim n As DataRow
                n = sem_st.NewRow
                n("AM") = row("AM")
                n("Μάθημα") = row1("ExamsSubject")
                n("Διευκόλυνση") = StartFacilities
                sem_st.Rows.Add(n)
            Next

        Next

        Dim q As String

        Dim SQLChecked As Boolean = False

        ' Distinct subjects across all special-needs students; each gets its own number in the
        ' loop below.
        fac_col = sem_st.AsEnumerable().Select(Function(SD) SD("Μάθημα")).Distinct().ToList() 'results as rows

        Dim last_fac As Integer = StartFacilities
        For Each fac_col_ As String In fac_col
            Dim rowsFound As DataRow()
            rowsFound = sem_st.Select("Μάθημα='" & Replace(fac_col_, "'", "''") & "'")
            For Each rowFound As DataRow In rowsFound
                rowFound("Διευκόλυνση") = last_fac
            Next

            If rowsFound.Count > 0 Then last_fac += 1 'add 1 to next reading
        Next

        ' Example: StartFacilities 5 with subjects Math and Physics gives Math rows 5, Physics
        ' rows 6, and leaves StartFacilities at 7 for the next pass.
        StartFacilities = last_fac

        '----------------------------------------------------
        '-------------- DIEFKOLYNSEIS-----------------

        Dim arr = New String() {"4"}
        '------------------------------

        Dim skt_ As String 'skt = sql kathorismos tmimatos 2 = "ΜΕ" 4= δικαίο
        For Each skt_ In arr
            Dim diefk_students As New List(Of String) 'List για να βάλει τους μαθητές με την ίδια διευκόλυνση
            For Each stud_diefk_row As DataRow In dt.Rows

                ' The field is a list separated by ", "; an empty field splits into one empty
                ' entry, which does not contain "4".
                diefk = Split(stud_diefk_row("diefkolynseis").ToString, ", ")

                For Each skt_item As String In diefk
                    ' The test does not use skt_item, so a student whose list lacks "4" is added
                    ' once per entry; the repeats do not change the later Contains checks.
                    If diefk.Contains(skt_) Then

                    Else
                        diefk_students.Add(stud_diefk_row("AM"))
                    End If
                Next
            Next

            fac_col = sem_st.AsEnumerable().Where(Function(SD) diefk_students.Contains(SD("AM"))).Select(Function(SD) SD("Μάθημα")).Distinct().ToList() 'results as rows

            Select Case skt_
                Case "4"
                    ' Numbers here come from StartFacMe, so these groups stay in the range above
                    ' the existing 900+ values.
                    StartFacMe = StartFacMe
                    For Each key As String In fac_col


                        SQLChecked = False
                        Dim rowsFound As DataRow()
                        rowsFound = sem_st.Select("Μάθημα='" & Replace(key, "'", "''") & "'")

                        For Each rowFound As DataRow In rowsFound

                            If diefk_students.Contains(rowFound("AM")) Then
                                rowFound("Διευκόλυνση") = StartFacMe
                                SQLChecked = True
                            End If
                        Next

                        If SQLChecked Then 'add 1 to next reading
                            ' One number per subject that had at least one matching student;
                            ' subjects with no match use up no number.
                            StartFacMe += 1
                            SQLChecked = False
                        End If

                    Next
            End Select


        Next


        '----------------------------------------------------------------
        '----------------------------------------------------------------
        '----------------------------------------------------------------
        '----------------------------ΚΑΤΗΓΟΡΙΕΣ----------------------------

        'astheneis/atomo Dysktine Atomikoxarakthres kathfer me oris kosh epikentrosh

        Dim categoryCodes(2) As String
        ' Codes are handled in this order, and a student with several codes keeps the number from
        ' the last matching pass.
        categoryCodes(0) = "ΑΚ"
        categoryCodes(1) = "ΜΕ"
        categoryCodes(2) = "ΚΟ"

        Dim skt As String 'skt = sql kathorismos tmimatos 2 = "ΜΕ" 4= δικαίο
        For Each skt In categoryCodes
            Dim cat_students As New List(Of String) 'List για να βάλει τους μαθητές με την ίδια κατηγορία
            For Each student_row As DataRow In dt.Rows

                Dim cats() As String = Split(student_row("category").ToString, ", ")

                For Each add As String In cats

                    ' Only exact codes match after the split, so "ΜΕ" does not match a longer code
                    ' containing it.
                    If add = skt Then cat_students.Add(student_row("AM"))

                Next
            Next

            ' The ΑΚ branch ignores fac_col and takes its subjects from the timetable query
            ' instead.
            fac_col = sem_st.AsEnumerable().Where(Function(SD) cat_students.Contains(SD("AM"))).Select(Function(SD) SD("Μάθημα")).Distinct().ToList() 'results as rows

            Select Case skt
                Case "ΑΚ"
                    ' For ΑΚ, the query below collects each ΑΚ student's AM with the teacher and
                    ' subject from TimeTable2Use, matched on the student's class or choices
                    ' through TmSynd and limited to subjects in tblExams_Students. Padding
                    ' category with ', ' makes CHARINDEX match whole codes only.
                    StartFacilities = StartFacilities
                    '-----------------------------------

                    q = "SELECT DISTINCT SetA.AM, TeacherName, Subject FROM " & TimeTable2Use & " JOIN (SELECT [AM],[Class] FROM [Students] WHERE AM IN (SELECT [AM] FROM [tblSpecialNeedsStudents] WHERE CHARINDEX(', ΑΚ, ', ', ' + category + ', ')>0) " _
                   & "UNION " _
                   & "SELECT AM, Choice FROM StudentChoices JOIN Students ON Students.StudentID=StudentChoices.StudentID WHERE AM IN (SELECT [AM] FROM [tblSpecialNeedsStudents] WHERE CHARINDEX(', ΑΚ, ', ', ' + category + ', ')>0) ) " _
                   & "AS SetA ON " & TimeTable2Use & ".TmSynd=SetA.Class JOIN tblExams_Students ON tblExams_Students.AM=SetA.AM AND tblExams_Students.ExamsSubject=" & TimeTable2Use & ".Subject"

                    Dim dt_AK As DataTable = RunSqlAccessR(q, -10, 0)
                    If dt_AK.Rows.Count > 0 Then

                        ' Key fields make Distinct compare teacher and subject by value, giving
                        ' one entry per teacher-subject pair.
                        Dim cnt = dt_AK.AsEnumerable().Select(Function(sql_AK) New With {Key .TeacherName = sql_AK("TeacherName"), Key .Subject = sql_AK("Subject")}).Distinct().ToList() 'results as rows

                        For Each sx In cnt

                            Dim sql_students = dt_AK.AsEnumerable().Where(Function(sql_AK) sql_AK("TeacherName") = sx.TeacherName AndAlso sql_AK("Subject") = sx.Subject).Select(Function(sql_AK) CStr(sql_AK("AM"))).Distinct().ToList() 'results as value
                            If sql_students.Count > 0 Then

                                Dim rowsFound As DataRow()
                                rowsFound = sem_st.Select("Μάθημα='" & Replace(sx.Subject, "'", "''") & "'")
                                SQLChecked = False

                                For Each rowFound As DataRow In rowsFound
                                    If sql_students.Contains(rowFound("AM")) Then
                                        ' All students of one teacher-subject pair share a number.
                                        ' Example: Math with teachers X and Y and StartFacilities
                                        ' 20 gives X's students 20, Y's 21.
                                        rowFound("Διευκόλυνση") = StartFacilities
                                        SQLChecked = True
                                    End If

                                Next

                                If SQLChecked Then 'add 1 to next reading
                                    StartFacilities += 1
                                    SQLChecked = False
                                End If

                            End If

                        Next

                    End If



                    '-----------------------------
                Case "ΜΕ"
                    StartFacilities = StartFacilities
                    For Each key As String In fac_col


                        SQLChecked = False
                        Dim rowsFound As DataRow()
                        rowsFound = sem_st.Select("Μάθημα='" & Replace(key, "'", "''") & "'")

                        ' The flag is reset within the same row, so each matching student gets a
                        ' separate number. Example: StartFacilities 10, Math rows A and B both ΜΕ
                        ' gives A 10 and B 11, then 13 after the extra step below.
                        For Each rowFound As DataRow In rowsFound

                            If cat_students.Contains(rowFound("AM")) Then
                                rowFound("Διευκόλυνση") = StartFacilities
                                SQLChecked = True
                            End If

                            If SQLChecked Then 'add 1 to next reading
                                StartFacilities += 1
                                SQLChecked = False
                            End If
                        Next

                        ' This step runs for every subject, so one number is left unused after
                        ' each subject.
                        StartFacilities += 1 'add 1 for one subject more (remarks)

                    Next

                Case "ΚΟ"
                    StartFacilities = StartFacilities
                    For Each key As String In fac_col


                        SQLChecked = False
                        Dim rowsFound As DataRow()
                        rowsFound = sem_st.Select("Μάθημα='" & Replace(key, "'", "''") & "'")

                        ' Same per-student numbering as ΜΕ, applied to ΚΟ students.
                        For Each rowFound As DataRow In rowsFound

                            If cat_students.Contains(rowFound("AM")) Then
                                rowFound("Διευκόλυνση") = StartFacilities
                                SQLChecked = True
                            End If

                            If SQLChecked Then 'add 1 to next reading
                                StartFacilities += 1
                                SQLChecked = False
                            End If
                        Next

                        StartFacilities += 1 'add 1 for one subject more (remarks)

                    Next

            End Select

            ' This block sits inside the category loop, so it runs once for each of the three
            ' codes. Each run renumbers the same students, so their rows keep the numbers from the
            ' last run while StartFacilities keeps advancing.
            cat_students = New List(Of String)
            For Each student_row As DataRow In dt.Rows


                Dim cats_student() As String = Split(student_row("category").ToString, ", ")

                diefk = Split(student_row("diefkolynseis").ToString, ", ")

                ' The integer 7 is compared against the string entries of the list, so the entry
                ' "7" selects the student unless the student is in category ΜΕ.
                If diefk.Contains(7) Then
                    If Not cats_student.Contains("ΜΕ") Then
                        cat_students.Add(student_row("AM"))
                    End If
                End If
            Next


            fac_col = sem_st.AsEnumerable().Where(Function(SD) cat_students.Contains(SD("AM"))).Select(Function(SD) SD("Μάθημα")).Distinct().ToList() 'results as rows

            StartFacilities = StartFacilities

            For Each key As String In fac_col


                SQLChecked = False
                Dim rowsFound As DataRow()
                rowsFound = sem_st.Select("Μάθημα='" & Replace(key, "'", "''") & "'")

                For Each rowFound As DataRow In rowsFound

                    If cat_students.Contains(rowFound("AM")) Then
                        ' Per-student numbering as in the ΜΕ branch: each matching row gets its
                        ' own number.
                        rowFound("Διευκόλυνση") = StartFacilities
                        SQLChecked = True
                    End If

                    If SQLChecked Then 'add 1 to next reading
                        StartFacilities += 1
                        SQLChecked = False
                    End If
                Next

                StartFacilities += 1 'add 1 for one subject more (remarks)

            Next
            '--------------------------------------------


        Next
        'END of ΚΑΤΗΓΟΡΙΕΣ

        '--- MOVE DATATABLE TO tblExams_Students ---

        'VRISKOUME OLA TA DBS ON DIAMERISMA TON TMIMATON/MATHIMATON
        sql = "SELECT [tblExams_StudentsID],[AM],[ExamsSubject],[facilities],[ExamRoom],[Supervisor] FROM tblExams_Students"
        ' Current stored values are reloaded so each sem_st row can be checked against what the
        ' table holds now.
        dt = RunSqlAccessR(sql, -10, 0)

        For Each row4 As DataRow In sem_st.Rows

            ' Collects the stored facilities values for this student and subject, taken from the
            ' rows reloaded just above.
            Dim sx4 = dt.AsEnumerable().Where(Function(sq) sq("AM") = row4("AM") AndAlso sq("ExamsSubject") = row4("Μάθημα")).Select(Function(sq) sq("facilities")).ToList() 'results as value


            ' Only rows whose stored value is 1 are overwritten; rows with any other value, or
            ' with no match, keep what they have.
            If sx4.FirstOrDefault = 1 Then
                ' Both AM and subject have apostrophes doubled; the new number is concatenated
                ' directly because the column holds integers.
                sql = "UPDATE tblExams_Students SET facilities = " & row4("Διευκόλυνση") & " WHERE AM='" & Replace(row4("AM").ToString, "'", "''") & "' AND ExamsSubject='" & Replace(row4("Μάθημα").ToString, "'", "''") & "'"
                RunSqlAccessR(sql, -10, 0)

            End If

        Next

        'LOAD
        LoadStudentParameters()
    End Sub

End Class
