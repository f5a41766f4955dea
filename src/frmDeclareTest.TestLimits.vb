' Checks whether a proposed test declaration for the current TeacherName, a group (TmSynd) and a
' subject breaks scheduling limits. It uses the Access database through RunSqlAccessR and the
' in-memory table copies in mdCopyTablesToPublicVar. One function counts tests on consecutive
' earlier lessons, one checks same-day clashes among the students sharing the group plus
' per-semester repeats by test type, and one counts each affected student's tests in the working
' week of the date. The functions share no state beyond TeacherName and the data, and they compare
' dates as yyyy/MM/dd text, whose zero padding keeps text order equal to date order.
Partial Public Class frmDeclareTest
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False once the chain of earlier tests is too long, True otherwise. NoOfTests starts
    ''' at 1 to count the proposed test itself, and the same counter carries from the daily walk
    ''' into the weekly walk, so tests found day by day also count toward the second limit.
    ''' </summary>
    Private Function ContiniousTestsExist(tstTestDatedt As Date, TmSynd As String, tstSubject As String) As Boolean
        Dim tstTestDateTMP As String
        Dim StrSql As String
        Dim RT As DataTable
        Dim NoOfTests As Integer = 1
        Dim Answer As Boolean = True

        StrSql = "SELECT NoOfContiniousTestsDays, NoOfContiniousTestsDiora FROM Settings"
        RT = RunSqlAccessR(StrSql, -10, 0)

        Dim ContiniousDaysLimit As Integer
        Dim ContiniousDioraLimit As Integer

        ' Only the first Settings row is read, and a null value in either column falls back to a
        ' limit of 2.
        If IsDBNull(RT.Rows(0).Item("NoOfContiniousTestsDays")) Then
            ContiniousDaysLimit = 2
        Else
            ContiniousDaysLimit = RT.Rows(0).Item("NoOfContiniousTestsDays")
        End If

        If IsDBNull(RT.Rows(0).Item("NoOfContiniousTestsDiora")) Then
            ContiniousDioraLimit = 2
        Else
            ContiniousDioraLimit = RT.Rows(0).Item("NoOfContiniousTestsDiora")
        End If

        ' Walks back one day at a time over up to 21 days. Days with no timetable lesson for this
        ' teacher, group and subject are skipped without breaking the chain, and the first lesson
        ' day without a declared test ends the walk. Example with a limit of 2: a test on the
        ' previous lesson day makes NoOfTests 2, which is allowed, and a test on the lesson day
        ' before that makes it 3 and returns False.
        For i = 1 To 21

            ' The text must match the yyyy/MM/dd form that tstTestDate is compared against below.
            tstTestDateTMP = tstTestDatedt.AddDays(-i).ToString("yyyy/MM/dd")
            Dim Weekday As String = GetDayNameByDate(CDate(tstTestDateTMP))
            ' Replace doubles single quotes so values containing apostrophes stay inside the SQL
            ' string literals.
            StrSql = "SELECT TimeTableID FROM TimeTable WHERE TeacherName='" & Replace(TeacherName, "'", "''") & "' AND TmSynd='" & Replace(TmSynd, "'", "''") & "' AND Subject='" & Replace(tstSubject, "'", "''") & "' AND day='" & Weekday & "'"
            RT = RunSqlAccessR(StrSql, -10, 0)

            If RT.Rows.Count > 0 Then
                StrSql = "SELECT DeclareTestID FROM tblDeclareTest WHERE tstTeacher='" & Replace(TeacherName, "'", "''") & "' AND tstTestDate='" & tstTestDateTMP & "' AND tstTmSynd='" & Replace(TmSynd, "'", "''") & "' And tstSubject='" & Replace(tstSubject, "'", "''") & "'"
                RT = RunSqlAccessR(StrSql, -10, 0)
                If RT.Rows.Count > 0 Then
                    NoOfTests += 1
                    If NoOfTests > ContiniousDaysLimit Then
                        Answer = False
                        Return Answer
                    End If
                Else
                    Exit For
                End If
            End If
        Next i

        Dim Weekday2 As String
        Weekday2 = GetDayNameByDate(tstTestDatedt)
        StrSql = "SELECT TimeTableID FROM TimeTable WHERE TeacherName='" & Replace(TeacherName, "'", "''") & "' AND TmSynd='" & Replace(TmSynd, "'", "''") & "' AND Subject='" & Replace(tstSubject, "'", "''") & "' AND day='" & Weekday2 & "'"
        RT = RunSqlAccessR(StrSql, -10, 0)
        ' The weekly check runs only when the timetable holds more than one row for this weekday.
        ' It looks at the same weekday 7, 14 and 21 days back, stops at the first such date
        ' without a declared test, and compares the running count against the second limit.
        If RT.Rows.Count > 1 Then
            For i = 7 To 21 Step 7
                tstTestDateTMP = tstTestDatedt.AddDays(-i).ToString("yyyy/MM/dd")
                ' Steps of 7 days keep the weekday, so the proposed date's day name serves for
                ' each earlier date.
                Weekday2 = GetDayNameByDate(tstTestDatedt)
                StrSql = "SELECT TimeTableID FROM TimeTable WHERE TeacherName='" & Replace(TeacherName, "'", "''") & "' AND TmSynd='" & Replace(TmSynd, "'", "''") & "' AND Subject='" & Replace(tstSubject, "'", "''") & "' AND day='" & Weekday2 & "'"
                RT = RunSqlAccessR(StrSql, -10, 0)
                If RT.Rows.Count > 0 Then
                    StrSql = "SELECT DeclareTestID FROM tblDeclareTest WHERE tstTeacher='" & Replace(TeacherName, "'", "''") & "' AND tstTestDate='" & tstTestDateTMP & "' AND tstTmSynd='" & Replace(TmSynd, "'", "''") & "' And tstSubject='" & Replace(tstSubject, "'", "''") & "'"
                    RT = RunSqlAccessR(StrSql, -10, 0)
                    If RT.Rows.Count > 0 Then
                        NoOfTests += 1
                        If NoOfTests > ContiniousDioraLimit Then
                            Answer = False
                            Return Answer
                        End If
                    Else
                        Exit For
                    End If
                End If
            Next i
        End If

        Return Answer

    End Function

    ''' <summary>
    ''' Returns True when the proposed test of the given TestType clashes with another test and
    ''' False otherwise. With no As clause the result is returned as Object, and Period is not read.
    ''' Same-day checks cover every group any affected student attends, while semester checks cover
    ''' only this teacher, group and subject.
    ''' </summary>
    Private Function NoOfTestsExceededLimits(tstTestDate As Date, Tm_Synd As String, tstSubject As String, Period As Integer, TestType As Integer)

        'TestType = 1 - Γραπτό/Επαναληπτικό(Επαναληπτικές Εξετάσεις)
        'TestType = 2 - Γραπτό/Επαναληπτικό
        'TestType = 3 - Προφορικό

        Dim Answer As Boolean = False

        ' The join keeps only students that have at least one StudentChoices row, and a student
        ' passes when a choice or the class equals Tm_Synd. A student whose class matches appears
        ' once per choice row.
        Dim q = From Students In mdCopyTablesToPublicVar.Students_
                Join StudentChoices In mdCopyTablesToPublicVar.StudentChoices_ On Students("StudentID") Equals StudentChoices("StudentID")
                Where (StudentChoices("Choice") = Tm_Synd Or Students("Class") = Tm_Synd)
                Select Students("StudentID")
        Dim StudentsList As List(Of Object) = q.ToList

        'Διορθώθηκε στις 19/9/18--------------------------------------------------------
        '------------------------------------προστέθηκε η επόμενη γραμμή
        Dim qB = From t In mdCopyTablesToPublicVar.TimeTable_ Where t("Subject") = "Νέα Ελληνικά (Α)" Select t("TmSynd")
        Dim TmSyndListForDetectingBrokenDays As List(Of Object) = qB.Distinct.ToList
        '-------------------------------------------------------------------------------

        Dim qaa = From Students In mdCopyTablesToPublicVar.Students_
                  Where (Students("Class") = Tm_Synd)
                  Select Students("StudentID")
        Dim StudentsListCounter As List(Of Object) = qaa.Distinct.ToList

        ' The checks run only when some student has Tm_Synd as class; otherwise the function falls
        ' through and returns False.
        If StudentsListCounter.Count > 0 Then

            Dim qc = From Students In mdCopyTablesToPublicVar.Students_
                     Where StudentsList.Contains(Students("StudentID"))
                     Select Students("Class")
            Dim qch = From StudentChoices In mdCopyTablesToPublicVar.StudentChoices_
                      Where StudentsList.Contains(StudentChoices("StudentID"))
                      Select StudentChoices("Choice")
            ' Union merges the classes and choices of those students into every group they attend,
            ' without duplicates, so a test declared for any of those groups on the same date
            ' counts as a clash.
            Dim StudentsTmSyndList As List(Of Object) = qc.Union(qch).ToList

            ' tstTestDate is compared with the proposed date formatted as yyyy/MM/dd text.
            Dim qr = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                     Where tblDeclareTest("tstTestDate") = tstTestDate.ToString("yyyy/MM/dd") And StudentsTmSyndList.Contains(tblDeclareTest("tstTmSynd")) And
                           tblDeclareTest("tstType") = "Γραπτό/Επαναληπτικό"
                     Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForRepetitions As List(Of Object) = qr.ToList

            Dim qr2 = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                      Where tblDeclareTest("tstTestDate") = tstTestDate.ToString("yyyy/MM/dd") And StudentsTmSyndList.Contains(tblDeclareTest("tstTmSynd")) And
                            tblDeclareTest("tstType") = "Επαναληπτικές εξετάσεις"
                      Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForRepetitionEckp As List(Of Object) = qr2.ToList

            Dim qr3 = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                      Where tblDeclareTest("tstTestDate") = tstTestDate.ToString("yyyy/MM/dd") And StudentsTmSyndList.Contains(tblDeclareTest("tstTmSynd")) And
                            tblDeclareTest("tstType") = "Προφορικό"
                      Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForOralTests As List(Of Object) = qr3.ToList

            LoadNewSemestersDic()
            Dim AStartSemester As Date = CDate(SemestersDic("A_Start"))
            Dim AEndSemester As Date = CDate(SemestersDic("A_End"))
            Dim BStartSemester As Date = CDate(SemestersDic("B_Start"))
            Dim BEndSemester As Date = CDate(SemestersDic("B_End"))

            Dim SemesterStart As String = ""
            Dim SemesterEnd As String = ""
            ' A date inside the first range uses its bounds; any other date, including one outside
            ' both ranges, uses the second range.
            If tstTestDate >= AStartSemester And tstTestDate <= AEndSemester Then
                SemesterStart = AStartSemester.ToString("yyyy/MM/dd")
                SemesterEnd = AEndSemester.ToString("yyyy/MM/dd")
            Else
                SemesterStart = BStartSemester.ToString("yyyy/MM/dd")
                SemesterEnd = BEndSemester.ToString("yyyy/MM/dd")
            End If

            ' The >= and <= tests compare text, which orders correctly only because every date
            ' here is zero-padded yyyy/MM/dd.
            Dim qr4 = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                      Where tblDeclareTest("tstTeacher") = TeacherName And tblDeclareTest("tstTestDate") >= SemesterStart And tblDeclareTest("tstTestDate") <= SemesterEnd And
                            tblDeclareTest("tstTmSynd") = Tm_Synd And tblDeclareTest("tstSubject") = tstSubject And
                            tblDeclareTest("tstType") = "Επαναληπτικές εξετάσεις"
                      Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForSemesterRepetitionEckp As List(Of Object) = qr4.ToList

            Dim qr5 = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                      Where tblDeclareTest("tstTeacher") = TeacherName And tblDeclareTest("tstTestDate") >= SemesterStart And tblDeclareTest("tstTestDate") <= SemesterEnd And
                            tblDeclareTest("tstTmSynd") = Tm_Synd And tblDeclareTest("tstSubject") = tstSubject And
                            tblDeclareTest("tstType") = "Γραπτό/Επαναληπτικό"
                      Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForSemesterRepetitions As List(Of Object) = qr5.ToList

            Dim qr6 = From tblDeclareTest In mdCopyTablesToPublicVar.tblDeclareTest_
                      Where tblDeclareTest("tstTeacher") = TeacherName And tblDeclareTest("tstTestDate") >= SemesterStart And tblDeclareTest("tstTestDate") <= SemesterEnd And
                            tblDeclareTest("tstTmSynd") = Tm_Synd And tblDeclareTest("tstSubject") = tstSubject And
                            tblDeclareTest("tstType") = "Προφορικό"
                      Select tblDeclareTest("tstTmSynd")
            Dim tblDeclareTestListForSemesterOralTests As List(Of Object) = qr6.ToList

            ' For type 1, any same-day test of the three kinds in the students' groups blocks it,
            ' as does any "Επαναληπτικές εξετάσεις" declaration this semester by the same teacher
            ' for the same group and subject.
            If TestType = 1 Then
                If tblDeclareTestListForRepetitions.Count > 0 Or tblDeclareTestListForRepetitionEckp.Count > 0 Or tblDeclareTestListForOralTests.Count > 0 Then
                    Answer = True
                    Return Answer
                End If

                'Επαναληπτικές Εξετάσεις------------------------------------------------------------------
                If tblDeclareTestListForSemesterRepetitionEckp.Count > 0 Then
                    Answer = True
                    Return Answer
                End If
                '-----------------------------------------------------------------------------------------
            End If

            If TestType = 2 Then
                ' Type 2 tolerates one same-day "Επαναληπτικές εξετάσεις" entry in the students'
                ' groups (Count > 1 rather than > 0) but blocks on any other same-day test or a
                ' "Γραπτό/Επαναληπτικό" already declared this semester.
                If tblDeclareTestListForRepetitions.Count > 0 Or tblDeclareTestListForRepetitionEckp.Count > 1 Or tblDeclareTestListForOralTests.Count > 0 Then
                    Answer = True
                    Return Answer
                End If

                'Γραπτό/Επαναληπτικό-----------------------------------------------------------------------
                If tblDeclareTestListForSemesterRepetitions.Count > 0 Then
                    Answer = True
                    Return Answer
                End If
                '-----------------------------------------------------------------------------------------
            End If

            ' Type 3 uses the same same-day rule as type 1 but its semester check counts only oral
            ' tests. Any TestType other than 1, 2 or 3 skips every block and returns False.
            If TestType = 3 Then
                If tblDeclareTestListForRepetitions.Count > 0 Or tblDeclareTestListForRepetitionEckp.Count > 0 Or tblDeclareTestListForOralTests.Count > 0 Then
                    Answer = True
                    Return Answer
                End If

                'Προφορικό---------------------------------------------------------------------------------
                If tblDeclareTestListForSemesterOralTests.Count > 0 Then
                    Answer = True
                    Return Answer
                End If
                '-----------------------------------------------------------------------------------------

            End If

        End If

        Return Answer

    End Function

    ''' <summary>
    ''' Returns True as soon as one student of the group already has at least Num other tests in the
    ''' working week of the date. It returns False otherwise, including when the group has no
    ''' students.
    ''' </summary>
    Private Function NoOfTestsPerWeekExceeded(tstTestDatedt As Date, TmSynd As String, Num As Integer, tstSubject As String)
        Dim NoOfTestsExceeded As Boolean = False
        Dim SQL As String
        Dim RT As DataTable

        Dim tmp_tstTestDatedt As Date = tstTestDatedt
        ' Steps back to the day GetDayNameByDate names Δευτέρα, and the range then runs four days
        ' further, covering five days.
        Do While GetDayNameByDate(tmp_tstTestDatedt) <> "Δευτέρα"
            tmp_tstTestDatedt = tmp_tstTestDatedt.AddDays(-1)
        Loop

        Dim tmp_tstTestStartDayDate As String = tmp_tstTestDatedt.ToString("yyyy/MM/dd")
        Dim tmp_tstTestEndDayDate As String = tmp_tstTestDatedt.AddDays(4).ToString("yyyy/MM/dd")

        ' The UNION collects, without duplicates, the students who have TmSynd either as a choice
        ' or as their class.
        SQL = "SELECT StudentID FROM StudentChoices Where Choice='" & Replace(TmSynd, "'", "''") & "' UNION " &
                       "SELECT StudentID From Students Where Class='" & Replace(TmSynd, "'", "''") & "'"
        RT = RunSqlAccessR(SQL, -10, 0)
        ' For Each reads RT.Rows once before looping, so reassigning RT to each student's query
        ' result does not change which rows are visited.
        For Each row As DataRow In RT.Rows
            Dim StudentID = CInt(row.Item("StudentID"))
            ' Counts distinct group, subject, date and teacher combinations in the week across all
            ' groups the student attends. The Not clause leaves out the declaration being checked,
            ' so one already stored for this date is not counted against itself.
            SQL = "SELECT DISTINCT tstTmSynd, tstSubject, tstTestDate, tstTeacher FROM tblDeclareTest " &
                "WHERE tstTestDate>='" & tmp_tstTestStartDayDate & "' And tstTestDate<='" & tmp_tstTestEndDayDate & "' And " &
                    "tstTmSynd IN (SELECT Choice FROM StudentChoices Where StudentID=" & row.Item("StudentID") & " UNION " &
                    "SELECT Class From Students Where StudentID=" & row.Item("StudentID") & ") And Not " &
                    "(tsttmsynd='" & Replace(TmSynd, "'", "''") & "' and tstSubject='" & Replace(tstSubject, "'", "''") & "' and tstTestDate='" & tstTestDatedt.ToString("yyyy/MM/dd") & "' and tstTeacher='" & Replace(TeacherName, "'", "''") & "')"
            RT = RunSqlAccessR(SQL, -10, 0)
            ' Example with Num 3: a student with three other tests that week reaches the limit and
            ' ends the loop with True, while two would not.
            If RT.Rows.Count >= Num Then
                NoOfTestsExceeded = True
                Exit For
            End If

        Next
        Return NoOfTestsExceeded

    End Function

End Class
