Imports System.Windows.Forms
Imports Xunit

''' <summary>TabPage3: automatic seating by room capacity, accommodations and sort mode, moving students, saving and clearing the rooms.</summary>
Public Class ExamRoomsTests
    Inherits ExamFixture
    Implements IDisposable

    ''' <summary>Leaves the catalog and the settings as the exam test found them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore()
    End Sub


    ''' <summary>AM → room of the grid dgvStudentsPerRoom with dgvRooms' room names (six columns a room).</summary>
    Friend Shared Function Seating(f As Global.Melvirel.FrmExams) As List(Of Tuple(Of String, String, String))
        Dim seats As New List(Of Tuple(Of String, String, String))
        For col = 1 To f.dgvStudentsPerRoom.ColumnCount - 1 Step 6
            Dim room = CStr(f.dgvRooms(CStr(col), 0).Value)
            For r = 0 To f.dgvStudentsPerRoom.RowCount - 1
                Dim am = f.dgvStudentsPerRoom(col, r).Value
                If Not IsDBNull(am) AndAlso am IsNot Nothing AndAlso CStr(am) <> "" Then seats.Add(Tuple.Create(CStr(am), room, CStr(f.dgvStudentsPerRoom(col + 4, r).Value)))
            Next
        Next
        Return seats
    End Function

    Private Shared Function SavedRooms(subject As String) As Dictionary(Of Integer, String)
        Return Sql("SELECT AM, ExamRoom FROM tblExams_Students WHERE ExamsSubject=@p0", subject).Rows.Cast(Of DataRow).ToDictionary(Function(r) CInt(r("AM")), Function(r) CStr(r("ExamRoom")))
    End Function

    ''' <summary>Six students and two seats a room give three rooms, each with a free room of the school; Save writes them, and the next opening reads them back.</summary>
    <Fact>
    Public Sub SeatsSessionAutomaticallyAndSaves()
        Seed()
        SeedTimeTable()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Equal("Η ανάθεση αιθουσών έγινε αυτόματα (3)", f.Label3.Text)
            Dim seats = Seating(f)
            Assert.Equal(AMs.Select(Function(a) CStr(a)).OrderBy(Function(a) a), seats.Select(Function(s) s.Item1).OrderBy(Function(a) a))
            Assert.Equal(3, seats.Select(Function(s) s.Item2).Distinct().Count())
            Assert.DoesNotContain(seats, Function(s) s.Item2 = "")
            f.cmdSaveRooms.PerformClick()
            Dim saved = SavedRooms(Greek)
            Assert.Equal(seats.ToDictionary(Function(s) CInt(s.Item1), Function(s) s.Item2), saved)
            Assert.All(saved.Values.GroupBy(Function(r) r), Sub(g) Assert.True(g.Count() <= 2))
        Finally
            f.Close()
        End Try
        f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Equal("Η ανάθεση αιθουσών έγινε από αποθήκευση (3)", f.Label3.Text)
            Assert.Equal(SavedRooms(Greek), Seating(f).ToDictionary(Function(s) CInt(s.Item1), Function(s) s.Item2))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Subjects of another Separate group and students with accommodations sit in rooms of their own; sort mode 1 seats a group by surname.</summary>
    <Fact>
    Public Sub SeatsSeparateGroupsAndAccommodationsApartBySurname()
        Seed()
        SeedTimeTable()
        Sql("UPDATE Settings SET ExamsStudentSortMode=1")
        Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (N'Αγγλικά κατ (Γ)', @p0, 2, N'08:00', N'10:00')", OMP)
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (N'Αγγλικά κατ (Γ)', N'2026/06/02', N'08:00', N'10:00')")
        For Each am In {8103, 8106}
            Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (@p0, N'Αγγλικά κατ (Γ)', 1, N'', N'')", am)
        Next
        Sql("UPDATE tblExams_Students SET facilities=2 WHERE AM=8105")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            f.dgvExamDates.CurrentCell = f.dgvExamDates(0, 1)
            Pump()
            ' Μαθηματικά: three students without accommodations in two rooms, 8105 alone; Αγγλικά in a room of its own.
            Assert.Equal("Η ανάθεση αιθουσών έγινε αυτόματα (4)", f.Label3.Text)
            Dim seats = Seating(f)
            Dim rooms = seats.GroupBy(Function(s) s.Item2).ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(s) s.Item1 & " " & s.Item3).ToList())
            Assert.Equal(4, rooms.Count)
            Assert.Contains(rooms.Values, Function(r) r.SequenceEqual({"8101 " & Maths, "8102 " & Maths}))
            Assert.Contains(rooms.Values, Function(r) r.SequenceEqual({"8104 " & Maths}))
            Assert.Contains(rooms.Values, Function(r) r.SequenceEqual({"8105 " & Maths}))
            Assert.Contains(rooms.Values, Function(r) r.SequenceEqual({"8103 Αγγλικά κατ (Γ)", "8106 Αγγλικά κατ (Γ)"}))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The right-click moves: a student to a new room and another into the room with a free seat; Save writes the moves; the clear buttons empty the rooms.</summary>
    <Fact>
    Public Sub MovesStudentsBetweenRoomsAndClears()
        Seed()
        SeedTimeTable()
        Sql("UPDATE Settings SET ExamsStudentSortMode=1")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Dim before = Seating(f)
            Dim firstRoom = before(0).Item2
            ' The second student of the first room moves to a new room.
            f.dgvStudentsPerRoom.CurrentCell = f.dgvStudentsPerRoom(1, 1)
            CallPrivate(f, "DgvStudentsPerRoomContextMenu_ItemClicked", f.dgvStudentsPerRoomContextMenu, New ToolStripItemClickedEventArgs(New ToolStripMenuItem("Μετακίνηση σε Νέα Αίθουσα")))
            Dim moved = Seating(f)
            Assert.Equal(4, moved.Select(Function(s) s.Item2).Distinct().Count())
            Assert.NotEqual(firstRoom, moved.First(Function(s) s.Item1 = before(1).Item1).Item2)
            ' The first student of the second room moves into the first room's free seat.
            f.dgvStudentsPerRoom.ClearSelection()
            f.dgvStudentsPerRoom.CurrentCell = f.dgvStudentsPerRoom(7, 0)
            f.dgvStudentsPerRoom(7, 0).Selected = True
            CallPrivate(f, "DgvStudentsPerRoomContextMenu_SubItemClicked", New ToolStripMenuItem(firstRoom), EventArgs.Empty)
            moved = Seating(f)
            Assert.Equal({before(0).Item1, before(2).Item1}.OrderBy(Function(a) a), moved.Where(Function(s) s.Item2 = firstRoom).Select(Function(s) s.Item1).OrderBy(Function(a) a))
            f.cmdSaveRooms.PerformClick()
            Assert.Equal(moved.ToDictionary(Function(s) CInt(s.Item1), Function(s) s.Item2), SavedRooms(Greek))
        Finally
            f.Close()
        End Try
        ' Reopened, the session shows its four saved rooms, and the clear buttons empty them.
        f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Equal("Η ανάθεση αιθουσών έγινε από αποθήκευση (4)", f.Label3.Text)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteRooms.PerformClick()
            Assert.All(SavedRooms(Greek).Values, Sub(r) Assert.Equal("", r))
            Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-103' WHERE ExamsSubject=@p0", Maths)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteRoomAll.PerformClick()
            Assert.All(SavedRooms(Maths).Values, Sub(r) Assert.Equal("", r))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A room picked anew for a saved room column (the user's edit of dgvRooms) is saved for the room's students, who keep their supervisor.</summary>
    <Fact>
    Public Sub RenamesRoomAndKeepsSupervisor()
        Seed()
        SeedSeating()
        Sql("UPDATE tblExams_Students SET Supervisor=@p0 WHERE ExamRoom=N'ΕΞ-101' AND ExamsSubject=@p1", Teachers(2), Greek)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Equal("Η ανάθεση αιθουσών έγινε από αποθήκευση (3)", f.Label3.Text)
            Dim col = f.dgvRooms.Columns.Cast(Of DataGridViewColumn).First(Function(c) TypeOf c Is DataGridViewComboBoxColumn AndAlso CStr(f.dgvRooms(c.Index, 0).Value) = "ΕΞ-101").Index
            ' R101 is the code of a room of the school with no exam in it (tblExtraRooms).
            Dim other = "R101"
            CallPrivate(f, "dgvRooms_CellBeginEdit", f.dgvRooms, New DataGridViewCellCancelEventArgs(col, 0))
            f.dgvRooms(col, 0).Value = other
            CallPrivate(f, "dgvRooms_CellEndEdit", f.dgvRooms, New DataGridViewCellEventArgs(col, 0))
            f.cmdSaveRooms.PerformClick()
            Assert.Equal({"8101 " & other & " " & Teachers(2), "8102 " & other & " " & Teachers(2)}, Sql("SELECT AM, ExamRoom, Supervisor FROM tblExams_Students WHERE ExamsSubject=@p0 AND AM IN (8101, 8102) ORDER BY AM", Greek).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & r(2)))
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>FrmAddRoom: a save refused for a new room without a location writes none of the new rooms, so the next save adds each room once.</summary>
    <Fact>
    Public Sub AddRoom_SaveRefusedForAMissingLocation_AddsEachRoomOnce()
        Seed()
        Dim f As New Global.Melvirel.FrmAddRoom
        Try
            f.Show()
            Pump()
            Dim table = CType(f.dgvRooms.DataSource, DataTable)
            table.Rows.Add(Nothing, "ΕΞ-201", "R201", 1)
            Dim second = table.Rows.Add(Nothing, "ΕΞ-202", "R202", Nothing)
            f.btnSave.PerformClick()
            Assert.Contains(Messages, Function(m) m.Contains("Η στήλη τοποθεσία δεν μπορεί να είναι κενή"))
            second("Τοποθεσία") = 2
            f.btnSave.PerformClick()
            Assert.Equal({"ΕΞ-201", "ΕΞ-202"}, Sql("SELECT RoomName FROM tblExtraRooms WHERE RoomName IN (N'ΕΞ-201', N'ΕΞ-202') ORDER BY RoomName").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ''' <summary>A student with two subjects of one session, one name inside the other, gets one seat that lists both.</summary>
    <Fact>
    Public Sub SeatsStudentOnceForSubjectNamedInsideAnother()
        Seed()
        SeedTimeTable()
        Const Both As String = "Αρχαία και " & Greek
        Sql("INSERT INTO tblExams_Subjects (ExamsSubject, ExamsSubjectOMP, Separate, StartTime, EndTime) VALUES (@p0, @p1, 1, N'08:00', N'10:00')", Both, OMP)
        Sql("INSERT INTO tblExams_TimeTable (ExamsSubject, ExamDate, StartTime, EndTime) VALUES (@p0, N'2026/06/01', N'08:00', N'10:00')", Both)
        Sql("INSERT INTO tblExams_Students (AM, ExamsSubject, facilities, ExamRoom, Supervisor) VALUES (8101, @p0, 1, N'', N'')", Both)
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Dim seats = Seating(f).Where(Function(s) s.Item1 = "8101").ToList()
            Assert.Single(seats)
            Assert.Equal(Both & " | " & Greek, seats(0).Item3)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>The single students of the first two saved rooms move together into the third room's free seats: both emptied rooms go, and the third keeps all six students and its name.</summary>
    <Fact>
    Public Sub MovingTwoRoomsOutRemovesBothEmptyRooms()
        Seed()
        SeedTimeTable()
        Sql("UPDATE Settings SET MaxStPerRoom_Exams=6")
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-101' WHERE AM=8101")
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-102' WHERE AM=8102")
        Sql("UPDATE tblExams_Students SET ExamRoom=N'ΕΞ-103' WHERE AM IN (8103, 8104, 8105, 8106)")
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Equal("Η ανάθεση αιθουσών έγινε από αποθήκευση (3)", f.Label3.Text)
            Assert.Equal({"ΕΞ-101", "ΕΞ-102", "ΕΞ-103"}, Seating(f).Select(Function(s) s.Item2).Distinct())
            f.dgvStudentsPerRoom.ClearSelection()
            f.dgvStudentsPerRoom.CurrentCell = f.dgvStudentsPerRoom(1, 0)
            f.dgvStudentsPerRoom(1, 0).Selected = True
            f.dgvStudentsPerRoom(7, 0).Selected = True
            CallPrivate(f, "DgvStudentsPerRoomContextMenu_SubItemClicked", New ToolStripMenuItem("ΕΞ-103"), EventArgs.Empty)
            Dim seats = Seating(f)
            Assert.Equal(AMs.Select(Function(a) CStr(a)).OrderBy(Function(a) a), seats.Select(Function(s) s.Item1).OrderBy(Function(a) a))
            Assert.All(seats, Sub(s) Assert.Equal("ΕΞ-103", s.Item2))
            Assert.Equal(7, f.dgvStudentsPerRoom.ColumnCount)
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>A room whose first seat the user emptied keeps its other student when a move elsewhere looks for empty rooms.</summary>
    <Fact>
    Public Sub KeepsRoomWithEmptiedFirstSeat()
        Seed()
        SeedSeating()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            ' ΕΞ-103 takes columns 13-18; its first seat is cleared, its second keeps a student.
            Dim kept = CStr(f.dgvStudentsPerRoom(13, 1).Value)
            For c = 13 To 17
                f.dgvStudentsPerRoom(c, 0).Value = DBNull.Value
            Next
            f.dgvStudentsPerRoom.CurrentCell = f.dgvStudentsPerRoom(1, 0)
            CallPrivate(f, "DgvStudentsPerRoomContextMenu_ItemClicked", f.dgvStudentsPerRoomContextMenu, New ToolStripItemClickedEventArgs(New ToolStripMenuItem("Μετακίνηση σε Νέα Αίθουσα")))
            Assert.Contains(Seating(f), Function(s) s.Item1 = kept AndAlso s.Item2 = "ΕΞ-103")
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>Delete with no exam session listed (no timetable yet) ends with its message instead of failing.</summary>
    <Fact>
    Public Sub DeletesRoomsWithNoSessionListed()
        Seed()
        SeedExamSubjects()
        Dim f = Open()
        Try
            ShowTab(f.TabControl1, f.TabPage3)
            Assert.Null(f.dgvExamDates.CurrentRow)
            Answers.Enqueue(DialogResult.Yes)
            f.cmdDeleteRooms.PerformClick()
            Assert.Contains(Messages, Function(m) m.Contains("Η Διαγραφή ολοκληρώθηκε με επιτυχία"))
        Finally
            f.Close()
        End Try
    End Sub
End Class
