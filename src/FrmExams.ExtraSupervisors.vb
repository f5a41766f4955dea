' Adds extra-supervisor rows for each exam slot selected in dgvRoomsPerDateTime, checking
' tblExams_ExtraRooms first so a row with the same date, start time, comment, room and subject is
' never added twice. For every room at the slot it handles special-needs students (comment keys
' "Λ" and "Μ"). It then handles language, ancient-Greek and informatics exams ("L", "Ο", "Ε").
' Finally it tops up a pool of substitute supervisors ("Α") under the room name "Αναπλήρωση".
' Every insertion goes through AutoAddSup. The in-memory copies tblExams_SubjectOfficialName_ and
' tblSpecialNeedsStudents_ must be loaded before they are read.
Imports System.Globalization

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    Private Sub AddAll()
        ' The subject-name table is copied only once, on first use, because the language and
        ' informatics steps below look up subject codes in it.
        If IsNothing(tblExams_SubjectOfficialName_) Then
            CopyTabletblExams_SubjectOfficialName_()
        End If
        For Each row As DataGridViewRow In dgvRoomsPerDateTime.SelectedRows
            ' Date and start time are held as one-element arrays because that is the form in which
            ' GetRoomsForDateTime's siblings and AutoAddSup receive them below.
            Dim date2Search As Date() = {row.Cells("Ημερομηνία").Value}
            Dim time2Search As Date() = {row.Cells("Ώρα Έναρξης").Value}
            Dim dt As DataTable = GetRoomsForDateTime(CStr(date2Search(0)), time2Search(0))
            ' The date string is parsed back with the form's format field so that the subquery
            ' below can compare ExamDate as "yyyy/MM/dd".
            Dim dateTime2Search As Date = Date.ParseExact(CStr(date2Search(0)), format, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None)
            Dim dt_tblExams_Students As DataTable
            ' Loads every student whose subject is on the timetable for this date and starts at
            ' this time. LIKE 'HH:mm%' lets "08:30" match a stored "08:30:00". The result is
            ' reused by all later steps for this slot.
            Dim sqlStm As String = "SELECT AM, ExamsSubject, ExamRoom FROM tblExams_Students WHERE ExamsSubject IN (SELECT DISTINCT(ExamsSubject) FROM tblExams_Subjects WHERE StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' AND ExamsSubject IN (SELECT ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & dateTime2Search.ToString("yyyy/MM/dd") & "')) "
            ' The second argument of RunSqlAccessR is always -10 in this method.
            dt_tblExams_Students = RunSqlAccessR(sqlStm, -10)

            For Each dr As DataRow In dt.Rows
                Dim selectedRoom = CStr(dr("Αίθουσα"))
                'Get a list of ExamsSubjects and ΑΜ for those students whose rooms are the selected one
                Dim sub_am = From sql In dt_tblExams_Students _
                            Where sql("ExamRoom") = selectedRoom _
                            Select AM = sql("AM"), ExamsSubject = sql("ExamsSubject")
                ' Rooms with no students at this slot are skipped for procedure (1) only;
                ' procedure (2) still runs and finds nothing.
                If sub_am.Count > 0 Then
                    'Διαδικασία (1): Μεταφέρω από Συντονιστή σε έξτρα κενή αίθουσα (με "Λ" το δικό του)
                    'Overwriting . Κάθε φορά το sub_am_fac παίρνει τιμές ως την τελευταία τιμή που ικανοποιεί τα φίλτρα του και δεν μεγαλώνει
                    sqlStm = "SELECT AM, Facilities, ExamsSubject FROM tblExams_Students WHERE Facilities<>1 AND Facilities<900"
                    ' Students with a Facilities value other than 1 and below 900 are the ones
                    ' that may need a "Λ" supervisor; this is reloaded for each non-empty room.
                    Dim dt_tblExams_Students_amfac As DataTable = RunSqlAccessR(sqlStm, -10)
                    For Each sub_am_fac In sub_am
                        'Όλοι οι ειδικοί απαντώμενοι (κωφοί) που έχει στο συγκεκριμένο τμήμα
                        sqlStm = "SELECT * FROM tblSpecialNeedsStudents WHERE AM = '" & SqlText(sub_am_fac.AM) & "' AND category LIKE '%ΚΟ%' AND NOT ((',' + diefkolynseis + ',') LIKE '%, 4,%' OR (',' + diefkolynseis + ',') LIKE '%,4,%')"
                        Dim dt_tblSpecialNeedsStudents As DataTable = RunSqlAccessR(sqlStm, -10)
                        'παίρνει άνισο αριθμό στοιχείων (διπλή καταχώρηση ατόμου με αναπηρία, για κωφό και για ανήλικο) Distinct no good
                        Dim list_current_am_with_fac = (From sql_nof In dt_tblSpecialNeedsStudents Select sql_nof("AM")).ToList
                        ' Because the list holds only the current student's AM, a non-empty result
                        ' means this student has at least one qualifying Facilities row.
                        Dim facilitiesDiff_sub_am = From f_sql In dt_tblExams_Students_amfac Where list_current_am_with_fac.Contains(f_sql("AM")) Select f_sql("Facilities")
                        If facilitiesDiff_sub_am.Count > 0 Then
                            ' Subjects are taken from the whole room, not just this student, and
                            ' each is then checked against the student below.
                            Dim distinct_exam_subjects As List(Of Object) = (From exsub In sub_am Select exsub.ExamsSubject).Distinct.ToList
                            For Each ex_subject In distinct_exam_subjects
                                ' A subject gets a "Λ" supervisor only if this student has a
                                ' qualifying Facilities row for that subject.
                                Dim sub_am_fac_subject = From f_sql In dt_tblExams_Students_amfac Where f_sql("AM") = sub_am_fac.AM And f_sql("ExamsSubject") = ex_subject Select f_sql("Facilities")
                                If sub_am_fac_subject.Count > 0 Then
                                    'Διαδικασία (2), διαδικασία (3) μέσα
                                    Dim strExamRoom As String = CStr(dr("Αίθουσα"))
                                    Dim com As String = ExtraSup.Item("Λ")
                                    Dim grp As Integer = 1
                                    Dim add As String = CStr(ex_subject)
                                    ' Checks whether the same extra-room row already exists, so
                                    ' running AddAll again on the same slot adds nothing new.
                                    sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(add) & "'"
                                    Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                                    If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                                        ' grp is 1, so one supervisor is requested per room and
                                        ' subject.
                                        AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, add, False)
                                    End If
                                End If
                            Next ex_subject
                            ' Once one qualifying student has been handled, every subject of the
                            ' room has been checked, so the remaining students are skipped.
                            Exit For
                        End If
                    Next sub_am_fac
                End If

                'Διαδικασία (2): Μεταφέρω από Συνοδό σε έξτρα κενή αίθουσα (με "Λ" το δικό του)
                mdCopyTablesToPublicVar.CopyTabletblSpecialNeedsStudents_()
                Dim sub_am_with_ΣΥΝΟΔΟ = From sql In dt_tblExams_Students Where sql("ExamRoom") = selectedRoom Select AM = sql("AM"), ExamsSubject = sql("ExamsSubject")
                Dim grouped_sub_am_with_ΣΥΝΟΔΟ = sub_am_with_ΣΥΝΟΔΟ.Distinct.ToList
                Dim list_am = grouped_sub_am_with_ΣΥΝΟΔΟ.AsEnumerable.Select(Function(sql) sql.AM).ToList
                'Όλοι οι ειδικοί απαντώμενοι με δυσκολίες που έχει στο συγκεκριμένο τμήμα
                Dim sub_am_spec = (From sql In tblSpecialNeedsStudents_ Where list_am.Contains(sql("AM")) Select sql("AM")).Distinct.ToList

                For Each current_am In sub_am_spec
                    ' The VB Like operator compares AM against current_am used as a pattern.
                    Dim sub_am_spec_diefkolynseis As List(Of Object) = (From sql In tblSpecialNeedsStudents_ Where sql("AM") Like current_am Select sql("diefkolynseis")).Distinct.ToList
                    Dim list_of_diefkolynseis As New List(Of String)
                    ' Only the first distinct diefkolynseis value is parsed. A student with
                    ' several records is therefore judged by whichever value comes first.
                    list_of_diefkolynseis = frmStudentSpecialNeedsAddEdit.ret_ListOfDiefkolynseis(CStr(sub_am_spec_diefkolynseis(0)))
                    ' Code 7 in the student's list calls for a "Μ" supervisor in the room.
                    If list_of_diefkolynseis.Contains(CStr(7)) Then
                        Dim strExamRoom As String = selectedRoom
                        Dim com As String = ExtraSup.Item("Μ")
                        Dim grp As Integer = 1
                        Dim EX_Subs = From sql In grouped_sub_am_with_ΣΥΝΟΔΟ.AsEnumerable Where sql.AM Like current_am Select sql.ExamsSubject
                        Dim sub_newList = EX_Subs.ToList
                        ' Only the student's first subject in this room is used, so a student
                        ' sitting several subjects there yields at most one "Μ" row.
                        If sub_newList.Count > 0 Then
                            sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(sub_newList(0)) & "'"
                            Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                            If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                                AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, CStr(sub_newList(0)), False)
                            End If
                        End If
                    End If
                Next current_am
            Next dr

            ' Greek names for English, French, German, Spanish, Italian, Russian and Turkish,
            ' matched as substrings of a user's specialty.
            Dim languages As String() = {"Αγγλικών", "Γαλλικών", "Γερμανικών", "Ισπανικών", "Ιταλικών", "Ρωσσικών", "Τουρκικών"}
            Dim sqlTimeTable As String = "SELECT * FROM " & TimeTable2Use
            Dim dt_TimeTable As DataTable = RunSqlAccessR(sqlTimeTable, -10)
            ' Teachers are traced from specialty to PMP, then to FullName, then to the timetable
            ' subjects they teach.
            Dim list_pmp_languages = (From sql In tblUsers_ Where languages.Any(Function(lang) sql("userEidikotita").ToString.Contains(lang)) Select sql("userPMP")).ToList
            Dim list_teachers_languages = (From sql In Teachers_ Where list_pmp_languages.Contains(sql("PMP")) Select sql("FullName")).ToList
            Dim list_subjects_languages = (From sql In dt_TimeTable Where list_teachers_languages.Contains(sql("TeacherName")) Select sql("Subject")).Distinct.ToList
            ' Going from subject names to codes and back widens the set to every exam subject that
            ' shares a code with a language teacher's subject.
            Dim list_codes_languages = (From so In tblExams_SubjectOfficialName_ Where list_subjects_languages.Contains(so("ExamsSubject")) Select so("SubjectCode")).ToList
            Dim list_exams_languages = (From so In tblExams_SubjectOfficialName_ Where list_codes_languages.Contains(so("SubjectCode")) Select so("ExamsSubject")).Distinct.ToList
            ' The search spans every room at this slot, not only the rooms in dt, so language
            ' rooms are found even outside the room loop.
            Dim rooms_languages = (From sql In dt_tblExams_Students Where list_exams_languages.Contains(sql("ExamsSubject")) Select ExamRoom = sql("ExamRoom"), ExamsSubject = sql("ExamsSubject")).Distinct.ToList
            If rooms_languages.Count > 0 Then
                For Each room_subject In rooms_languages
                    Dim strExamRoom As String = CStr(room_subject.ExamRoom)
                    Dim com As String = ExtraSup.Item("L")
                    Dim grp As Integer = 1
                    Dim add As String = CStr(room_subject.ExamsSubject)
                    sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(add) & "'"
                    Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                    If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                        AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, add, False)
                    End If
                Next room_subject
            End If

            Dim ancient As String = "Αρχαία"
            ' Any subject whose name contains "Αρχαία" gets an "Ο" supervisor in each room where
            ' it is sat.
            Dim rooms_ancient = (From sql In dt_tblExams_Students Where sql("ExamsSubject").ToString.Contains(ancient) Select ExamRoom = sql("ExamRoom"), ExamsSubject = sql("ExamsSubject")).Distinct.ToList
            If rooms_ancient.Count > 0 Then
                For Each room_subject In rooms_ancient
                    Dim strExamRoom As String = CStr(room_subject.ExamRoom)
                    Dim com As String = ExtraSup.Item("Ο")
                    Dim grp As Integer = 1
                    Dim add As String = CStr(room_subject.ExamsSubject)
                    sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(add) & "'"
                    Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                    If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                        AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, add, False)
                    End If
                Next room_subject
            End If

            ' The code lookup widens these three names to every subject sharing their codes.
            Dim subjects_informatics As String() = {"Εφ.Πληροφορικής κατ (Β)", "Εφ.Πληροφορικής κατ (Γ)", "Εμπορ-Marketing κατ (Β)"}
            Dim list_codes_informatics = (From so In tblExams_SubjectOfficialName_ Where subjects_informatics.Contains(so("ExamsSubject")) Select so("SubjectCode")).ToList
            Dim list_exams_informatics = (From so In tblExams_SubjectOfficialName_ Where list_codes_informatics.Contains(so("SubjectCode")) Select so("ExamsSubject")).Distinct.ToList
            Dim rooms_informatics = (From sql In dt_tblExams_Students Where list_exams_informatics.Contains(sql("ExamsSubject")) Select ExamRoom = sql("ExamRoom"), ExamsSubject = sql("ExamsSubject")).Distinct.ToList
            If rooms_informatics.Count > 0 Then
                For Each room_subject In rooms_informatics
                    Dim strExamRoom As String = CStr(room_subject.ExamRoom)
                    Dim com As String = ExtraSup.Item("Ε")
                    Dim grp As Integer = 1
                    Dim add As String = CStr(room_subject.ExamsSubject)
                    sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(add) & "'"
                    Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                    If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                        ' An informatics room and subject that already has a "Λ" or "Μ" supervisor
                        ' gets no "Ε" supervisor as well.
                        sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And (Comment='" & SqlText(ExtraSup.Item("Λ")) & "' OR Comment ='" & SqlText(ExtraSup.Item("Μ")) & "')  And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(add) & "'"
                        dt_tblExams_ExtraRooms = RunSqlAccessR(sqlStm, -10)
                        If dt_tblExams_ExtraRooms.Rows.Count = 0 Then
                            AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, add, False)
                        End If
                    End If
                Next room_subject
            End If

            Dim numberOfRooms As Integer = 0
            ' Counts distinct rooms with students at this slot; the extra rooms added below, other
            ' than the substitute pool, are counted too.
            sqlStm = "SELECT DISTINCT ExamRoom FROM [tblExams_Students] JOIN tblExams_TimeTable ON tblExams_Students.ExamsSubject=tblExams_TimeTable.ExamsSubject WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' AND StartTime Like '" & time2Search(0).ToString("HH:mm") & "%'"
            dt_tblExams_Students = RunSqlAccessR(sqlStm, -10)
            numberOfRooms += dt_tblExams_Students.Rows.Count
            sqlStm = "SELECT [ExamRoom] FROM [tblExams_ExtraRooms] WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' AND StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' AND Comment<>'Αναπλήρωση'"
            dt_tblExams_Students = RunSqlAccessR(sqlStm, -10)
            numberOfRooms += dt_tblExams_Students.Rows.Count
            ' Dividing by 4 gives a Double, which Convert.ToInt32 rounds to the nearest even
            ' number at .5. For example, 10 rooms give 2.5, which becomes 2, and 14 rooms give
            ' 3.5, which becomes 4.
            Dim numberOfSubstitutes As Integer = Convert.ToInt32(numberOfRooms / 4)
            ' The pool is clamped to 2..5 substitutes. For example, 3 rooms round to 1 and are
            ' raised to 2, and 26 rooms round to 6 and are lowered to 5.
            If numberOfSubstitutes < 2 Then numberOfSubstitutes = 2
            If numberOfSubstitutes > 5 Then numberOfSubstitutes = 5
            ' The subject with the longest duration in minutes sorts first, and the substitute
            ' rows are attached to it.
            sqlStm = "SELECT DISTINCT DATEDIFF(MINUTE, StartTime, EndTime) AS duration_in_minutes, tblExams_TimeTable.ExamsSubject FROM tblExams_TimeTable WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' AND StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' ORDER BY duration_in_minutes DESC"
            dt_tblExams_Students = RunSqlAccessR(sqlStm, -10)
            Dim longestSubject As String = ""
            If dt_tblExams_Students.Rows.Count > 0 Then longestSubject = CStr(dt_tblExams_Students.Rows(0)("ExamsSubject"))
            ' With no timetable entry at this slot, no substitutes are added.
            If longestSubject <> "" Then
                Dim strExamRoom As String = "Αναπλήρωση"
                Dim com As String = ExtraSup.Item("Α")
                Dim grp As Integer = numberOfSubstitutes
                sqlStm = "SELECT * FROM tblExams_ExtraRooms WHERE ExamDate='" & date2Search(0).ToString("yyyy/MM/dd") & "' And StartTime Like '" & time2Search(0).ToString("HH:mm") & "%' And Comment='" & SqlText(com) & "' And ExamRoom='" & SqlText(strExamRoom) & "' And ExamsSubject='" & SqlText(longestSubject) & "'"
                Dim dt_tblExams_ExtraRooms As DataTable = RunSqlAccessR(sqlStm, -10)
                ' Existing substitute rows are subtracted. For example, 4 needed with 1 already
                ' present adds 3, and a full pool adds none.
                grp = numberOfSubstitutes - dt_tblExams_ExtraRooms.Rows.Count
                If grp > 0 Then
                    AutoAddSup(strExamRoom, com, grp, date2Search, time2Search, longestSubject, False)
                End If
            End If
        Next row
    End Sub

    ''' <summary>
    ''' Doubles single quotes so that the value can sit inside a quoted SQL literal.
    ''' Convert.ToString returns an empty string for Nothing.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
