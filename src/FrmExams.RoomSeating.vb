' Seats a group of exam students into rooms and supplies the room lists and scrolling for the
' form's room grids. CreateNewRowsForThisGroup builds a working table of the group's rows, adding
' teachers and a count of "ΙΝΑ: " choices. It then packs each subject's classes into a
' room-by-seat grid sized from Room_Vacancies, carrying anyone not seated into further passes
' until nobody is left, and returns the input rows in seat order. It reads the form-level
' Students_, StudentChoices_, TimeTable2Use and Room_Vacancies. GetExcludedRooms collects room
' names already picked in dgvRooms' combo columns, and GetAvailableRooms queries every known room
' not in a given list.
Imports μ = Melvirel.MyModule

Partial Public Class FrmExams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns an array of the input DataRows in seating order: seat s of room r lands at index r *
    ''' Room_Vacancies + s, and an empty seat gives a Nothing entry unless some input row has an
    ''' empty AM. Room_Vacancies must be positive, because the room count is found by integer
    ''' division by it.
    ''' </summary>
    Private Function CreateNewRowsForThisGroup(RowsForThisGroup() As DataRow)
        ' Create a new Table to be filled
        Dim NewTable As New DataTable
        ' Every working column is text except CountPerClass, which is an Int32 so that it sorts
        ' numerically when classmates are ordered for seating.
        NewTable.Columns.Add("AM", Type.GetType("System.String"))
        NewTable.Columns.Add("Επίθετο", Type.GetType("System.String"))
        NewTable.Columns.Add("Όνομα", Type.GetType("System.String"))
        NewTable.Columns.Add("Τμήμα", Type.GetType("System.String"))
        NewTable.Columns.Add("Μάθημα", Type.GetType("System.String"))
        NewTable.Columns.Add("Ξεχωριστά", Type.GetType("System.String"))
        NewTable.Columns.Add("Διευκολύνσεις", Type.GetType("System.String"))
        NewTable.Columns.Add("Αίθουσα", Type.GetType("System.String"))
        NewTable.Columns.Add("Διδάσκων", Type.GetType("System.String"))
        NewTable.Columns.Add("CountPerClass", Type.GetType("System.Int32"))

        ' Load lesson teachers
        Dim strSql As String = "SELECT * FROM " & TimeTable2Use
        Dim FilteredTeachers As DataTable = μ.RunSqlAccessR(strSql, -10, 0)

        'In the loop below, for every new Row, get the classes and Maths that the corresponding AM
        'is enrolled and check if there are unsigned students from those classes and maths.
        For Each RowForThisGroup As DataRow In RowsForThisGroup

            Dim NewRow As DataRow
            Dim qChoices = From st In Students_
                            Join sc In StudentChoices_ On sc.Item("StudentID") Equals st.Item("StudentID")
                             Where st.Item("AM") = RowForThisGroup.Item("AM") And
                            (sc.Item("Choice") Like RowForThisGroup.Item("Μάθημα") Or
                             (sc.Item("Choice") = "Ευέλικτη Προαιρετική 1 Επιλογή" Or sc.Item("Choice") = "Ευέλικτη Προαιρετική 2 Επιλογή"))
                            Select sc.Item("Choice")
            Dim ClassChoices As List(Of Object) = qChoices.ToList
            Dim ChoicesThisRow() As String = Split(RowForThisGroup.Item("Μάθημα"), " | ")

            ' The row's Μάθημα is used as a Like pattern against each timetable Subject, so plain
            ' text matches only itself, while wildcard characters in it widen the match.
            Dim qTeachers As List(Of Object) = (From tt In FilteredTeachers Where tt.Item("Subject") Like RowForThisGroup.Item("Μάθημα") Select tt.Item("TeacherName")).Distinct.ToList
            Dim qTmSynEKProel1 As List(Of Object) = (From tt In FilteredTeachers Where tt.Item("Subject") = "Ευέλικτη Προαιρετική 1 Επιλογή" Select tt.Item("TmSynd")).Distinct.ToList
            ' Collects the distinct StudentIDs that have this AM and at least one choice beginning
            ' with "ΙΝΑ: ". The count becomes CountPerClass, so students with such choices are
            ' seated first within their class.
            Dim qImaNote As List(Of Object) = (From st In Students_
                       Join sc In StudentChoices_ On sc.Item("StudentID") Equals st.Item("StudentID")
                        Where st.Item("AM") = RowForThisGroup.Item("AM") And
                       sc.Item("Choice") Like "ΙΝΑ: *"
                                               Select st.Item("StudentID")).Distinct.ToList

            Dim CountOfDistinctIna As Integer = qImaNote.Count
            Dim Teachers As String = ""
            If qTeachers.Count > 0 Then
                For Each Teacher As String In qTeachers
                    Teachers = Teachers & Teacher & ", "
                Next
                ' Drops the trailing ", " left by the loop, e.g. "A, B, " becomes "A, B". With no
                ' teachers the text stays empty and is never cut.
                Teachers = Microsoft.VisualBasic.Left(Teachers, Teachers.Length - 2)
            End If

            NewRow = NewTable.NewRow
            NewRow.Item("AM") = RowForThisGroup.Item("AM")
            NewRow.Item("Επίθετο") = RowForThisGroup.Item("Επίθετο")
            NewRow.Item("Όνομα") = RowForThisGroup.Item("Όνομα")
            NewRow.Item("Τμήμα") = RowForThisGroup.Item("Τμήμα")
            NewRow.Item("Μάθημα") = RowForThisGroup.Item("Μάθημα")
            NewRow.Item("Ξεχωριστά") = RowForThisGroup.Item("Ξεχωριστά")
            NewRow.Item("Διευκολύνσεις") = RowForThisGroup.Item("Διευκολύνσεις")
            NewRow.Item("Αίθουσα") = RowForThisGroup.Item("Αίθουσα")
            NewRow.Item("Διδάσκων") = Teachers
            NewRow.Item("CountPerClass") = CountOfDistinctIna
            NewTable.Rows.Add(NewRow)
        Next
        ' Gives one entry per subject with its row count, largest subject first. The inner From
        ' repeats the pair once per member, and Distinct folds the repeats back to one.
        Dim qCountPerMafima = (From d In NewTable Group d By Μάθημα = d.Item("Μάθημα") Into Group
                                From g In Group
                                Select Μάθημα = g.Item("Μάθημα"), Count = Group.Count()
                                Order By Count Descending).Distinct

        Dim CountOfAllStudents As Integer = 0
        For Each MyCountPerMaf In qCountPerMafima
            CountOfAllStudents = CountOfAllStudents + MyCountPerMaf.Count
        Next

        ' Rooms needed is the ceiling of students over seats, e.g. 23 students with 10 seats gives
        ' 2 + 1 = 3 rooms, while 20 students gives exactly 2.
        Dim CountOfArraysI = CountOfAllStudents \ Room_Vacancies
        Dim CountOfArraysM As Integer
        If CountOfAllStudents Mod Room_Vacancies = 0 Then
            CountOfArraysM = 0
        Else
            CountOfArraysM = 1
        End If

        Dim CountOfArrays As Integer = CountOfArraysI + CountOfArraysM
        ' Grid of AM values, one row per room and one column per seat. Rooms fill from seat 0
        ' without gaps, so the index of the first empty seat equals the number of seats taken.
        Dim RoomsOfDistinctMaf(CountOfArrays - 1, Room_Vacancies - 1) As String

        Dim Solved As Boolean = True
        Dim cnt As Integer = NewTable.Rows.Count
        ' Each pass seats the rows still in NewTable. Solved is cleared only in the branch that
        ' also returns, so the loop ends through that Return.
        Do
            Dim DeleteCriteria() As DataRow = Nothing
            Dim ClassDeleteCriteria() As DataRow = Nothing
            For Each MyCountPerMaf In qCountPerMafima
                ' Classes of this subject left in the current NewTable, largest first. The subject
                ' list still comes from the table built before the loop, so later passes visit
                ' subjects with no leftovers, and the Count check below skips them.
                Dim DistinctClasses = (From d In NewTable
                                                Where d.Item("Μάθημα") = MyCountPerMaf.Μάθημα
                                                Group d By Τμήμα = d.Item("Τμήμα") Into Group
                                                From g In Group
                                                Select Τμήμα = g.Item("Τμήμα"), Count = Group.Count()
                                                Order By Count Descending).Distinct
                If DistinctClasses.Count > 0 Then
                    ' We have some students to add to the list
                    Dim Row = -1
                    Dim PlaceInRoom As Integer = 0
                    Dim StudentsLeft = Room_Vacancies
                    Dim RowFound As Boolean = False
                    ' Moves Row to the first room with an empty seat. StudentsLeft becomes that
                    ' room's free seats, e.g. seats 0 to 5 taken in a 10-seat room gives 10 - 6 =
                    ' 4.
                    Do Until RowFound
                        Row = Row + 1
                        For i = 0 To Room_Vacancies - 1
                            If IsNothing(RoomsOfDistinctMaf(Row, i)) Then
                                StudentsLeft = StudentsLeft - i
                                RowFound = True
                                Exit For
                            End If
                        Next
                    Loop

                    For Each DistinctClass In DistinctClasses
                        ' Apostrophes are doubled so names containing them do not break the
                        ' filter. The sort decides who is seated first: higher CountPerClass, then
                        ' class, surname, first name and AM.
                        Dim ThisClassMembers() As DataRow = NewTable.Select("Τμήμα='" & Replace(DistinctClass.Τμήμα, "'", "''") &
                                                                               "' AND Μάθημα='" & Replace(MyCountPerMaf.Μάθημα, "'", "''") &
                                                                               "'", "CountPerClass Desc, Τμήμα ASC, Επίθετο ASC, Όνομα ASC, AM ASC")
                        Dim ExitLoopFull As Boolean = False
                        ' UseExtraRow is the part of the class that must fit together in one room:
                        ' the whole class, or at most one room's worth of seats, Room_Vacancies.
                        Dim UseExtraRow As Integer
                        'FillCounter is how many students from this class will be added at a full array
                        If DistinctClass.Count >= Room_Vacancies Then
                            UseExtraRow = Room_Vacancies
                        Else
                            UseExtraRow = DistinctClass.Count
                        End If

                        Dim ExitLoopAll As Boolean = False
                        ' Searches room by room for one whose free seats can hold UseExtraRow.
                        ' Each attempt starts StudentsLeft at a full room before the seats already
                        ' taken are subtracted.
                        Do Until StudentsLeft >= UseExtraRow
                            RowFound = False
                            StudentsLeft = Room_Vacancies
                            Do Until RowFound
                                ' On reaching the last room the first time, the search wraps back
                                ' to the start once, so rooms before the starting point are also
                                ' tried.
                                If Row >= CountOfArrays - 1 And ExitLoopAll = False Then
                                    Row = -1
                                    ExitLoopAll = True
                                End If
                                'Exit Do when there are still students to be added but the last row has been examined
                                If Row = CountOfArrays - 1 Then
                                    ' When no room fits the class whole, it is spread over the
                                    ' rooms in order, filling each room's free seats from its
                                    ' first gap until UseExtraRow members are placed.
                                    ExitLoopFull = True
                                    Dim RowToFill As Integer = 0
                                    For Row = 0 To CountOfArrays - 1
                                        StudentsLeft = Room_Vacancies
                                        Dim RoomIsEmpty As Boolean = False
                                        For f = 0 To Room_Vacancies - 1
                                            If IsNothing(RoomsOfDistinctMaf(Row, f)) Then
                                                StudentsLeft = StudentsLeft - f
                                                RoomIsEmpty = True
                                                Exit For
                                            End If
                                        Next
                                        If RoomIsEmpty = False Then StudentsLeft = 0
                                        PlaceInRoom = Room_Vacancies - StudentsLeft
                                        For z = 0 To StudentsLeft - 1
                                            ' PlaceInRoom is the room's first empty seat, so
                                            ' members go right after those already seated. A full
                                            ' room has StudentsLeft 0 and takes nobody.
                                            RoomsOfDistinctMaf(Row, z + PlaceInRoom) = ThisClassMembers(RowToFill).Item("AM")
                                            RowToFill = RowToFill + 1
                                            If RowToFill = UseExtraRow Then Exit For
                                        Next
                                        ' After each room, members from RowToFill onward, not yet
                                        ' seated, are recorded once in ClassDeleteCriteria.
                                        ' Contains keeps a member from being added again on later
                                        ' rooms.
                                        For v = RowToFill To DistinctClass.Count - 1
                                            If IsNothing(ClassDeleteCriteria) = True OrElse ClassDeleteCriteria.Contains(ThisClassMembers(v)) = False Then
                                                If IsNothing(ClassDeleteCriteria) = True Then
                                                    ReDim ClassDeleteCriteria(0)
                                                Else
                                                    ReDim Preserve ClassDeleteCriteria(ClassDeleteCriteria.Length)
                                                End If
                                                ClassDeleteCriteria(ClassDeleteCriteria.Length - 1) = ThisClassMembers(v)
                                            End If
                                        Next
                                        If RowToFill = UseExtraRow Then
                                            RowFound = True
                                            ' Members past the room size were not seated. They go on with the
                                            ' ordinary leftovers to the next pass.
                                            If IsNothing(ClassDeleteCriteria) = False Then
                                                ' Members seated in later rooms were also recorded
                                                ' earlier. Only those at or past the final RowToFill
                                                ' in the sorted class list stay unseated, e.g. a
                                                ' class of 12 with 10 seats leaves members 10 and
                                                ' 11.
                                                Dim Unseated() As DataRow = ClassDeleteCriteria.Where(Function(r) Array.IndexOf(ThisClassMembers, r) >= RowToFill).ToArray
                                                If Unseated.Length > 0 Then DeleteCriteria = If(DeleteCriteria, New DataRow() {}).Concat(Unseated).ToArray
                                            End If
                                            ClassDeleteCriteria = Nothing
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Steps to the next room and measures its free seats. A full
                                    ' room leaves RowFound False, so the search goes on to the
                                    ' following room.
                                    Row = Row + 1
                                    For i = 0 To Room_Vacancies - 1
                                        If IsNothing(RoomsOfDistinctMaf(Row, i)) Then
                                            StudentsLeft = StudentsLeft - i
                                            RowFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Loop
                            If ExitLoopFull = True Then Exit Do
                        Loop
                        ' The class fits in room Row. Its free seats are recounted and the first
                        ' FillCounter members are seated, e.g. 4 free seats and a class of 3 fill
                        ' seats 6 to 8 of a 10-seat room.
                        If ExitLoopFull = False Then
                            StudentsLeft = Room_Vacancies
                            Dim RoomIsEmpty As Boolean = False
                            For g = 0 To Room_Vacancies - 1
                                If IsNothing(RoomsOfDistinctMaf(Row, g)) Then
                                    StudentsLeft = StudentsLeft - g
                                    RoomIsEmpty = True
                                    Exit For
                                End If
                            Next
                            If RoomIsEmpty = False Then StudentsLeft = 0
                            PlaceInRoom = Room_Vacancies - StudentsLeft
                            Dim FillCounter As Integer = Math.Min(StudentsLeft, UseExtraRow)
                            For a = 0 To FillCounter - 1
                                RoomsOfDistinctMaf(Row, a + PlaceInRoom) = ThisClassMembers(a).Item("AM")
                            Next
                            ' After filling a whole room, or opening an empty one, the next class
                            ' starts at the next room, wrapping to room 0 after the last.
                            If FillCounter = Room_Vacancies Or PlaceInRoom = 0 Then
                                Row = Row + 1
                                If Row > CountOfArrays - 1 Then Row = 0
                            End If

                            ' Members past FillCounter, beyond one room's worth, are not seated
                            ' this pass. They are kept, once each, as leftovers for the next pass.
                            For v = FillCounter To DistinctClass.Count - 1
                                If IsNothing(DeleteCriteria) = True OrElse DeleteCriteria.Contains(ThisClassMembers(v)) = False Then
                                    If IsNothing(DeleteCriteria) = True Then
                                        ReDim DeleteCriteria(0)
                                    Else
                                        ReDim Preserve DeleteCriteria(DeleteCriteria.Length)
                                    End If
                                    DeleteCriteria(DeleteCriteria.Length - 1) = ThisClassMembers(v)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            ' Rows left from a spread class, or else ordinary leftovers, become NewTable for the
            ' next pass. Without either, everyone is seated.
            If IsNothing(ClassDeleteCriteria) = False Then
                NewTable = ClassDeleteCriteria.CopyToDataTable
                If cnt = NewTable.Rows.Count Then
                    Dim mm = 0 ' Fatal Error
                End If
            Else
                If IsNothing(DeleteCriteria) = False Then
                    NewTable = DeleteCriteria.CopyToDataTable
                    DeleteCriteria = Nothing
                Else
                    Solved = False
                    Dim ProblematicAMs() As DataRow = Nothing
                    ' For Each walks the 2-D array room by room and seat by seat within a room,
                    ' which gives the order of the result. Each AM is looked up in a fresh copy of
                    ' the full input rows, not in the leftover table.
                    For Each xColumn In RoomsOfDistinctMaf
                        Dim AM As String = xColumn
                        NewTable = RowsForThisGroup.CopyToDataTable
                        Dim dr As DataRow = NewTable.Select("AM='" & AM & "'").FirstOrDefault
                        If IsNothing(ProblematicAMs) = True Then
                            ReDim ProblematicAMs(0)
                        Else
                            ReDim Preserve ProblematicAMs(ProblematicAMs.Length)
                        End If
                        ProblematicAMs(ProblematicAMs.Length - 1) = dr
                    Next
                    Return ProblematicAMs
                End If
            End If
        Loop While Solved
        Return 0
    End Function

    Private Sub DgvStudentsPerRoom_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvStudentsPerRoom.Scroll
        ' Only horizontal scrolling is mirrored, so dgvRooms' columns stay in line with
        ' dgvStudentsPerRoom.
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            dgvRooms.HorizontalScrollingOffset = e.NewValue
        End If
    End Sub

    Private Function GetAvailableRooms(ExcludedRooms() As String)
        Dim SafeRooms() As String = ExcludedRooms
        ' Apostrophes in room names are doubled so each name stays one quoted SQL literal.
        If SafeRooms IsNot Nothing Then SafeRooms = SafeRooms.Select(Function(RoomName) Replace(RoomName, "'", "''")).ToArray
        ' Joining with "','" and wrapping the result in quotes below yields an IN list such as
        ' ('A','B').
        Dim strList = Join(SafeRooms, "','")
        ' Unions the rooms from the timetable, from tblExtraRooms and from rooms already used in
        ' tblExams_Students, plus one blank row. UNION drops duplicates. try_cast makes R Null for
        ' non-numeric names, and the ORDER BY puts R = 0 first, numeric rooms by value, then
        ' non-numeric ones, e.g. '', '3', '12', 'Lab'.
        Dim strSQLAvRooms As String = "SELECT * FROM (SELECT DISTINCT([Room]) AS Room, try_cast(Room as int) AS R FROM " & TimeTable2Use & " WHERE Room NOT IN ('" & strList & "')" &
            " UNION SELECT DISTINCT([RoomCode]) AS Room, try_cast([RoomCode] as int) AS R " &
            " FROM tblExtraRooms WHERE [RoomCode] NOT IN ('" & strList & "')" &
            " UNION SELECT '' AS Room, 0 AS R" &
            " UNION SELECT DISTINCT ExamRoom AS Room, try_cast(ExamRoom as int) AS R " &
            " FROM tblExams_Students WHERE ExamRoom<>''" &
            " AND ExamRoom NOT IN ('" & strList & "')) AS Set1" &
            " ORDER BY CASE WHEN R = 0 THEN '-1' WHEN R IS NULL THEN '10000' ELSE R END ASC, Room"
        Dim AvailRooms As DataTable = μ.RunSqlAccessR(strSQLAvRooms, -10, 0)
        Return AvailRooms
    End Function

    Private Function GetExcludedRooms()
        Dim ExcludedRooms() As String = Nothing
        ' Only combo box columns hold chosen rooms. Every set value, including repeats, is
        ' gathered column by column and row by row.
        For Each column As DataGridViewColumn In dgvRooms.Columns
            Dim NewColumn = column.Index
            If column.CellType = GetType(DataGridViewComboBoxCell) Then
                For Each xRow As DataGridViewRow In dgvRooms.Rows
                    If IsNothing(xRow.Cells(NewColumn).Value) = False Then
                        If IsNothing(ExcludedRooms) Then
                            ReDim ExcludedRooms(0)
                        Else
                            ReDim Preserve ExcludedRooms(ExcludedRooms.Length)
                        End If
                        ExcludedRooms(ExcludedRooms.Length - 1) = xRow.Cells(NewColumn).Value
                    End If
                Next
            End If
        Next
        ' Nothing when no combo cell holds a value.
        Return ExcludedRooms
    End Function

End Class
