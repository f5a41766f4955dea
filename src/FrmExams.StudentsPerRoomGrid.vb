' Builds the seat-by-room grid for one exam date and start time and shows it in
' dgvStudentsPerRoom. If any saved room holds more students than Room_Vacancies, it first clears
' the saved rooms and supervisors for that slot. It then reads the students of that slot's
' subjects, queries subjects that share students as separate SELECTs joined by UNION, and
' collapses each student to one row that lists all their subjects. If saved rooms exist and few
' enough students lack one, the grid is rebuilt from the saved rooms and LoadRoomFromSaved runs.
' Otherwise students are split into rooms by their Ξεχωριστά and Διευκολύνσεις values and
' AutoAssignRooms runs, with the shared Room_Vacancies field changed per group and restored at the
' end.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Drawing.Printing
Partial Public Class FrmExams
    Inherits Form

    ''' <summary>
    ''' DtTm(0) is the exam date and DtTm(1) the start time; both are only pasted into SQL text and
    ''' never parsed.
    ''' </summary>
    Private Sub FilldgvStudentsPerRoomPerDate(ByVal DtTm() As String)
        Dim dtStudentsOrdered As New DataTable
        Dim dtStudentsPerSubject As DataTable

        ' MaxRows keeps the value Room_Vacancies had on entry, because the auto path overwrites
        ' Room_Vacancies for each group and must put it back.
        Dim MaxRows As Integer = Room_Vacancies
        ' Doubling single quotes keeps each value inside its SQL string literal.
        Dim examDate As String = Replace(DtTm(0), "'", "''")
        Dim startTime As String = Replace(DtTm(1), "'", "''")
        Dim str As String

        ' Counts distinct students in each saved room for this slot and takes the largest count;
        ' ISNULL gives 0 when no room has been saved, so the check below never sees NULL.
        str = "SELECT isnull(MAX(Q1.cnt),0) AS MAX_ROOM
FROM
(SELECT COUNT(DISTINCT AM) AS cnt
      
  FROM [tblExams_Students]
  JOIN [tblExams_TimeTable] ON [tblExams_Students].[ExamsSubject]=[tblExams_TimeTable].[ExamsSubject]
  WHERE ExamRoom<>'' AND ExamDate='" & examDate & "' AND StartTime='" & startTime & "'
  GROUP BY [ExamRoom], [ExamDate],[StartTime]) AS Q1"

        dtStudentsPerSubject = RunSqlAccessR(str, -10, 0)
        If dtStudentsPerSubject.Rows.Count > 0 Then
            ' With Room_Vacancies 25 and a saved room holding 27 students, the user is warned and
            ' the UPDATE empties ExamRoom and Supervisor for every student in that slot, so the
            ' saved-room test further down then sends this call to the automatic path.
            If dtStudentsPerSubject.Rows(0).Item("MAX_ROOM") > Room_Vacancies Then
                MessageBox.Show("Παρουσιάστηκε σφάλμα με τον αριθμό μαθητών ανά αίθουσα. Οι αναθέσεις αιθουσών για τη συγκεκριμένη μέρα και ώρα θα διαγραφούν.", "Σφάλμα", MessageBoxButtons.OK, MessageBoxIcon.Information)


                str = "  UPDATE [tblExams_Students] 
  SET ExamRoom='', Supervisor=''
  WHERE tblExams_StudentsID IN (SELECT [tblExams_StudentsID]
  FROM [tblExams_Students] JOIN [tblExams_TimeTable]
  ON [tblExams_Students].ExamsSubject = [tblExams_TimeTable].ExamsSubject
  Where ExamDate='" & examDate & "' AND StartTime='" & startTime & "')"

                RunSqlAccessR(str, -10, 0)
            End If
        End If


        ' Student rows, with their Separate and facilities values and saved room, for subjects
        ' timetabled on this date and start time, ordered by subject, class, surname, first name,
        ' AM.
        str = "SELECT DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject IN (SELECT DISTINCT(ExamsSubject) AS Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND StartTime='" & startTime & "'  ORDER BY ExamsSubject, Class, LastName, FirstName, AM"
        dtStudentsPerSubject = RunSqlAccessR(str, -10, 0)

        Dim dtStart As DataTable

        Dim arLen As String


        Dim arr() As String = Nothing

        ' Distinct subjects in the order they first appear, which follows the subject ordering of
        ' the query.
        Dim dtExamsSubject = (From q In dtStudentsPerSubject
                  Select q!ExamsSubject).Distinct.ToList



        ' Compares every pair of subjects once (k before n) and collects in arr each subject that
        ' shares at least one student with another.
        For k As Integer = 0 To dtExamsSubject.Count - 2
            For n As Integer = k + 1 To dtExamsSubject.Count - 1
                ' Counts the students enrolled in subject k who are also enrolled in subject n.
                str = "SELECT COUNT(*) AS cnt FROM tblExams_Students WHERE ExamsSubject='" & Replace(dtExamsSubject(k).ToString, "'", "''") & "' AND AM IN (SELECT AM FROM tblExams_Students WHERE ExamsSubject='" & Replace(dtExamsSubject(n).ToString, "'", "''") & "')"


                dtStart = RunSqlAccessR(str, -10, 0)
                If dtStart.Rows(0).Item("cnt") > 0 Then
                    ' arr is seeded with subject n of the first overlapping pair, so arr(0) is
                    ' that subject. With subjects A, B, C where A–C and B–C share students, arr
                    ' becomes C, A and then C, A, B.
                    If IsNothing(arr) Then
                        ReDim arr(0)
                        arr(0) = dtExamsSubject(n)
                    End If
                    If Not arr.Contains(dtExamsSubject(k)) Then
                        ReDim Preserve arr(arr.Length)
                        arr(arr.Length - 1) = dtExamsSubject(k)
                    End If
                    If Not arr.Contains(dtExamsSubject(n)) Then
                        ReDim Preserve arr(arr.Length)
                        arr(arr.Length - 1) = dtExamsSubject(n)
                    End If
                End If

            Next
        Next
        ' arr stays Nothing when no two subjects share a student, and the first query's result is
        ' then used unchanged.
        If Not IsNothing(arr) AndAlso arr.Length > 1 Then
            Dim quotedSubjects As String = Join((From a In arr Select Replace(a, "'", "''")).ToArray, "', '")

            str = "SELECT DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject IN (SELECT DISTINCT(tblExams_TimeTable.ExamsSubject) AS Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND tblExams_Students.ExamsSubject NOT IN ('" & quotedSubjects & "') AND tblExams_Students.ExamsSubject ='" & Replace(arr(0), "'", "''") & "' AND StartTime='" & startTime & "'  ORDER BY ExamsSubject, Class, LastName, FirstName, AM"


            Dim unionSelects As String = ""
            For Each subj In arr
                unionSelects &= " UNION "
                unionSelects &= " Select DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students On Students.AM=tblExams_Students.AM JOIN tblExams_Subjects On tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject In (Select DISTINCT(tblExams_TimeTable.ExamsSubject) As Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND tblExams_Students.ExamsSubject ='" & Replace(subj, "'", "''") & "'  AND StartTime='" & startTime & "' "
            Next
            unionSelects &= " ORDER BY ExamsSubject, Class, LastName, FirstName, AM"


            str = "SELECT DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject IN (SELECT DISTINCT(tblExams_TimeTable.ExamsSubject) AS Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND tblExams_Students.ExamsSubject NOT IN ('" & quotedSubjects & "') AND StartTime='" & startTime & "' 
UNION
SELECT DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject IN (SELECT DISTINCT(tblExams_TimeTable.ExamsSubject) AS Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND tblExams_Students.ExamsSubject ='" & Replace(arr(0), "'", "''") & "'  AND StartTime='" & startTime & "'  ORDER BY ExamsSubject, Class, LastName, FirstName, AM"

            ' This query is the one that runs. Subjects outside arr come from one SELECT, and each
            ' subject in arr gets its own SELECT joined by UNION, which also drops identical rows.
            ' The single ORDER BY sorts the combined result.
            str = "SELECT DISTINCT Students.AM, Students.LastName, Students.FirstName, Students.Class, tblExams_Students.ExamsSubject, Separate, facilities, ExamRoom FROM tblExams_Students JOIN Students ON Students.AM=tblExams_Students.AM JOIN tblExams_Subjects ON tblExams_Students.ExamsSubject=tblExams_Subjects.ExamsSubject WHERE tblExams_Students.ExamsSubject IN (SELECT DISTINCT(tblExams_TimeTable.ExamsSubject) AS Μάθημα FROM tblExams_TimeTable WHERE ExamDate='" & examDate & "') AND tblExams_Students.ExamsSubject NOT IN ('" & quotedSubjects & "') AND StartTime='" & startTime & "' " & unionSelects

            dtStudentsPerSubject = RunSqlAccessR(str, -10, 0)
        End If

        ' One row per student. The six-column blocks built later show AM, surname, first name,
        ' class and subject.
        dtStudentsOrdered.Columns.Add("AM", Type.GetType("System.String"))
        dtStudentsOrdered.Columns.Add("Επίθετο", Type.GetType("System.String"))
        dtStudentsOrdered.Columns.Add("Όνομα", Type.GetType("System.String"))
        dtStudentsOrdered.Columns.Add("Τμήμα", Type.GetType("System.String"))
        dtStudentsOrdered.Columns.Add("Μάθημα", Type.GetType("System.String"))
        dtStudentsOrdered.Columns.Add("Ξεχωριστά", Type.GetType("System.Int32"))
        dtStudentsOrdered.Columns.Add("Διευκολύνσεις", Type.GetType("System.Int32"))
        dtStudentsOrdered.Columns.Add("Αίθουσα", Type.GetType("System.String"))
        ' Merges the rows of a student with several subjects. The first row for an AM keeps its
        ' other fields, and each new subject is appended with " | ", for example "Maths |
        ' Physics". The split check stops a subject from being listed twice.
        For Each ROW As DataRow In dtStudentsPerSubject.Rows
            Dim datarowsArr() As DataRow
            Dim otherAddedSubject As Boolean = False
            If dtStudentsOrdered.Rows.Count > 0 Then
                datarowsArr = dtStudentsOrdered.Select("AM='" & ROW("AM") & "'")
                If datarowsArr.Count > 0 Then
                    If Not datarowsArr(0)("Μάθημα").ToString.Split(New String() {" | "}, StringSplitOptions.None).Contains(ROW("ExamsSubject").ToString) Then
                        datarowsArr(0)("Μάθημα") &= " | " & ROW("ExamsSubject")
                    End If
                    otherAddedSubject = True

                End If
            End If
            If Not otherAddedSubject Then
                Dim row1 As DataRow = dtStudentsOrdered.NewRow()
                row1("AM") = ROW("AM")
                row1("Επίθετο") = ROW("LastName")
                row1("Όνομα") = ROW("FirstName")
                row1("Τμήμα") = ROW("Class")
                row1("Μάθημα") = ROW("ExamsSubject")
                row1("Ξεχωριστά") = ROW("Separate")
                row1("Διευκολύνσεις") = ROW("facilities")
                ' facilities values of 900 and above are stored as 1, so those students are
                ' grouped with the facilities-1 students below.
                If ROW("facilities") >= 900 Then row1("Διευκολύνσεις") = 1
                row1("Αίθουσα") = ROW("ExamRoom")

                dtStudentsOrdered.Rows.Add(row1)
            End If
        Next

        ' After the merge each AM occurs once, so each group has one row and the list has one
        ' entry per student with a saved room; only its Count is used.
        Dim distintSeparate = (From spr In dtStudentsOrdered.AsEnumerable
                               Where Not IsDBNull(spr("Αίθουσα")) AndAlso spr("Αίθουσα") <> ""
                               Group By AM = spr("AM")
                               Into Group
                               From g In Group
                               Select Group.Count
                  ).ToList


        ' Same as above for students with no saved room (DBNull or empty).
        Dim distinctDisabled = (From spr In dtStudentsOrdered.AsEnumerable
                                Where IsDBNull(spr("Αίθουσα")) OrElse spr("Αίθουσα") = ""
                       Group By AM = spr("AM")
                       Into Group
                       From g In Group
                       Select Group.Count
                  ).ToList



        Dim dtRooms As DataTable

        ' Uses the saved layout when at least one student has a room and the students without one
        ' could fit in a single room. For example, with 25 seats, 40 placed students and 3
        ' unplaced take this branch, while a slot with no saved rooms goes to the automatic split.
        If distintSeparate.Count > 0 And distinctDisabled.Count <= Room_Vacancies Then
            Label3.Text = "Η ανάθεση αιθουσών έγινε από αποθήκευση"

            ' Groups students by saved room. Rooms are not filtered, so unassigned students form a
            ' group too. Sorting by Val first puts "2" before "10", and the text order then ranks
            ' names that Val reads as the same number.
            Dim distinctRooms = (From spr In dtStudentsOrdered.AsEnumerable
                                 Group By Αίθουσα = spr("Αίθουσα")
                                 Into Group
                                 From g In Group
                                 Order By Val(g("Αίθουσα")), g("Αίθουσα")
                                 Select g!Αίθουσα, Group.Count).Distinct
            Dim roomsCount As Integer = distinctRooms.Count
            Label3.Text &= " (" & roomsCount & ")"


            ' Column "0" holds seat numbers 1 to Room_Vacancies. Each room then adds six columns
            ' with consecutive integer names, so 3 rooms give columns 0 to 18.
            dtRooms = New DataTable
            dtRooms.Columns.Add(0, Type.GetType("System.String"))
            For i As Integer = 1 To Room_Vacancies
                dtRooms.Rows.Add(dtRooms.NewRow)
            Next
            For i As Integer = 1 To Room_Vacancies
                dtRooms.Rows(i - 1)(0) = i
            Next

            Dim counter As Integer = 0
            For i As Integer = 1 To roomsCount
                For j As Integer = 1 To 6
                    counter += 1
                    dtRooms.Columns.Add(counter, Type.GetType("System.String"))
                Next
            Next

            Dim s As Integer = 1
            ' s is the first column of the current room's block: 1, 7, 13 and so on. The room's
            ' i-th student goes to grid row i.
            For Each t In distinctRooms
                arLen = t.Αίθουσα
                Sort_Students(dtStudentsOrdered)
                Dim dt() As DataRow = dtStudentsOrdered.Select("Αίθουσα='" & arLen & "'")
                For i As Integer = 0 To dt.Count - 1
                    dtRooms.Rows(i)(s + 0) = dt(i)("AM")
                    dtRooms.Rows(i)(s + 1) = dt(i)("Επίθετο")
                    dtRooms.Rows(i)(s + 2) = dt(i)("Όνομα")
                    dtRooms.Rows(i)(s + 3) = dt(i)("Τμήμα")
                    dtRooms.Rows(i)(s + 4) = dt(i)("Μάθημα")
                    dtRooms.Rows(i)(s + 5) = ""
                Next
                s += 6
            Next

            ' Removing column 0 as many times as there are columns clears every column before the
            ' new table is bound.
            For y As Integer = 0 To dgvStudentsPerRoom.ColumnCount - 1
                dgvStudentsPerRoom.Columns.RemoveAt(0)
            Next
            dgvStudentsPerRoom.DataSource = Nothing
            dgvStudentsPerRoom.DataSource = dtRooms
            dgvStudentsPerRoom.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            CreatedgvRooms()

            ' Called after CreatedgvRooms, once the grid is bound to dtRooms.
            LoadRoomFromSaved()

        Else
            ' TotalRooms is the number of six-column blocks the placing loop below will need.
            Dim TotalRooms As Integer = 0
            Label3.Text = "Η ανάθεση αιθουσών έγινε αυτόματα"


            ' Student counts for each (Ξεχωριστά, Διευκολύνσεις) pair. Each pair is placed as its
            ' own run of rooms.
            Dim distinctAllStudents = (From spr In dtStudentsOrdered.AsEnumerable
                                       Group By Ξεχωριστά = spr("Ξεχωριστά"), Διευκολύνσεις = spr("Διευκολύνσεις") Into Group
                                       From g In Group
                                       Select g!Ξεχωριστά, g!Διευκολύνσεις, Group.Count).Distinct.ToList()

            ' Capacity per group: facilities_Room_Vacancies when Διευκολύνσεις is between 2 and
            ' 899, otherwise MaxRows. The group needs the division rounded up. With capacity 10
            ' and 23 students, 23 \ 10 = 2 with remainder 3, so 3 rooms.
            For Each sperok In distinctAllStudents
                If sperok.Διευκολύνσεις > 1 And sperok.Διευκολύνσεις < 900 Then
                    Room_Vacancies = facilities_Room_Vacancies
                Else
                    Room_Vacancies = MaxRows
                End If


                Dim division As Integer = sperok.Count \ Room_Vacancies
                Dim remainder As Integer = sperok.Count Mod Room_Vacancies

                Dim ros As Integer = If(remainder = 0, 0, 1)
                Dim TotalNormalSplit As Integer = division + ros
                TotalRooms += TotalNormalSplit
            Next
            ' Restored so the grid rows below are sized by the entry capacity.
            Room_Vacancies = MaxRows

            Label3.Text &= " (" & TotalRooms & ")"


            Dim dtRoomsAuto As New DataTable
            dtRoomsAuto.Columns.Add(0, Type.GetType("System.String"))
            For i As Integer = 1 To Room_Vacancies
                dtRoomsAuto.Rows.Add(dtRoomsAuto.NewRow)
            Next
            For i As Integer = 1 To Room_Vacancies
                dtRoomsAuto.Rows(i - 1)(0) = i
            Next

            ' Adds six columns for each room counted above, as on the saved path.
            Dim counterAuto As Integer = 0
            For i As Integer = 1 To TotalRooms
                For j As Integer = 1 To 6
                    counterAuto += 1
                    dtRoomsAuto.Columns.Add(counterAuto, Type.GetType("System.String"))
                Next
            Next
            Dim roomColumn As Integer = 0
            Dim seatRow As Integer = 0
            For Each sperok In distinctAllStudents
                ' Same capacity rule as the counting loop, so this group's rooms break at the same
                ' size that was counted.
                If sperok.Διευκολύνσεις > 1 And sperok.Διευκολύνσεις < 900 Then
                    Room_Vacancies = facilities_Room_Vacancies
                Else
                    Room_Vacancies = MaxRows
                End If

                Dim speri As Integer = sperok.Ξεχωριστά
                ' A DBNull Διευκολύνσεις value is treated as 1.
                Dim disabl As Integer = If(Not IsDBNull(sperok.Διευκολύνσεις), sperok.Διευκολύνσεις, 1)
                Dim dtt() As DataRow = Nothing
                ' For value 1 the filter also takes rows at 900 or above. The disabl <> 900 test
                ' adds nothing once disabl = 1.
                If disabl <> 900 And disabl = 1 Then
                    dtt = dtStudentsOrdered.Select("Ξεχωριστά=" & speri & " AND (Διευκολύνσεις=" & disabl & " OR Διευκολύνσεις>=900)")
                Else
                    dtt = dtStudentsOrdered.Select("Ξεχωριστά=" & speri & " AND Διευκολύνσεις=" & disabl)
                End If
                Dim countAllStudents As Integer = 0
                Dim placedCount As Integer = 0
                ' sort_mode 0 takes the row order CreateNewRowsForThisGroup returns. Any other
                ' mode sorts a copy with Sort_Students.
                Select Case sort_mode
                    Case 0    'Unsort
                        dtt = CreateNewRowsForThisGroup(dtt)
                    Case Else '1,2,or 3
                        ' CopyToDataTable detaches the rows into a new table. Select() with no
                        ' filter returns all of its rows as the array the placing loop walks.
                        Dim dtTemp As DataTable = dtt.CopyToDataTable
                        Sort_Students(dtTemp)
                        dtt = dtTemp.Select()
                End Select
diatiro:
                Dim cntr As Boolean
                ' Each pass fills one room. placedCount counts students already placed, so a pass
                ' skips them and resumes where the last one stopped. The room ends after
                ' Room_Vacancies seats or at the group's last student. With 23 students and
                ' capacity 10, passes place 10, 10 and 3.
                Do
                    cntr = True
                    countAllStudents = 0

                    For Each spr As DataRow In dtt
                        countAllStudents += 1
                        If countAllStudents > placedCount Then
                            ' A Nothing entry leaves the seat blank but still takes a seat and
                            ' counts as placed.
                            If Not IsNothing(spr) Then
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 1) = spr("AM")
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 2) = spr("Επίθετο")
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 3) = spr("Όνομα")
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 4) = spr("Τμήμα")
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 5) = spr("Μάθημα")
                                dtRoomsAuto.Rows(seatRow)(roomColumn + 6) = ""
                            End If
                            placedCount += 1
                            seatRow += 1
                            ' Resetting seatRow and moving six columns makes every room, and every
                            ' new group, start at seat 1.
                            If seatRow >= Room_Vacancies Or countAllStudents = dtt.Count Then
                                seatRow = 0
                                roomColumn = roomColumn + 6
                                ' Ends the Do loop only after the group's last student. Otherwise
                                ' the next pass fills the next room. Either way the next group
                                ' starts a fresh room.
                                cntr = False Or countAllStudents = dtt.Count
                                Exit For
                            End If
                        End If
                    Next
                Loop Until cntr

            Next
            ' Restores the entry value whichever group ran last.
            Room_Vacancies = MaxRows


            For y As Integer = 0 To dgvStudentsPerRoom.ColumnCount - 1
                dgvStudentsPerRoom.Columns.RemoveAt(0)
            Next
            dgvStudentsPerRoom.DataSource = Nothing
            dgvStudentsPerRoom.DataSource = dtRoomsAuto
            dgvStudentsPerRoom.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            CreatedgvRooms()
            ' Runs only on the automatic path, after CreatedgvRooms has set up the grid for
            ' dtRoomsAuto.
            AutoAssignRooms()
        End If

        ' Runs on both paths, after the grid has been bound and set up.
        AddColorToFacilities()
    End Sub

End Class
