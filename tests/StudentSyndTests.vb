' Works frmEditStudentsSynd against the test database: each test seeds TimeTable lessons, pupils
' and StudentChoices under its own class prefix, calls RegistrationHost.Reload and then drives the
' grids and buttons. Picking a group in dgvSynd fills dgvSyndStudents with its members, and
' picking a class or group in dgvTmSynd fills dgvStudents with candidates. Add, remove and clear
' change pending rows in tblAddStudentsToSynd, and cmdSave turns them into StudentChoices.
' Confirmations are answered by queueing DialogResult.Yes on TestHost.Answers before the click,
' and shown messages are read from TestHost.Messages.
Imports Xunit
Imports Melvirel

''' <summary>
''' frmEditStudentsSynd: pupils are added to and removed from a co-teaching group (a pupil whose
''' timetable would clash is refused), the changes are saved into StudentChoices, and a pupil put
''' in a special class gets a special-class copy whose AM is the class code, a counter and the
''' pupil's AM padded to AM_Length.
''' </summary>
Public Class StudentSyndTests

    ''' <summary>
    ''' Makes the first row whose cell text equals value the current cell, as a click would, then
    ''' pumps DoEvents so the grids that depend on the selection are refilled before the test reads
    ''' them.
    ''' </summary>
    Private Shared Sub Pick(grid As DataGridView, column As String, value As Object)
        Dim row = grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(column).Value.ToString() = value.ToString())
        grid.CurrentCell = row.Cells(column)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' AM values of every row in ascending order, so the checks ignore the grid's row order.
    ''' </summary>
    Private Shared Function AMs(grid As DataGridView) As Integer()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("AM").Value)).OrderBy(Function(a) a).ToArray()
    End Function

    ''' <summary>
    ''' A pupil's saved choices, found by AM through the StudentID join and sorted; pending rows in
    ''' tblAddStudentsToSynd do not show here.
    ''' </summary>
    Private Shared Function Choices(am As Integer) As String()
        Return TestHost.Sql("SELECT Choice FROM StudentChoices JOIN Students ON Students.StudentID=StudentChoices.StudentID WHERE AM=@p0 ORDER BY Choice", am).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub CoTeachingGroups_AddRemoveSaveAndSpecialClass()
        RegistrationHost.Seed()
        ' Pending changes and every row this test creates are removed first; AM LIKE '%8802' also
        ' catches the special-class copy 108802 that a previous run saved.
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd LIKE N'Γ88%'")
        TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE Class LIKE N'Γ88%' OR AM IN (8801, 8802, 8803) OR AM LIKE '%8802')")
        TestHost.Sql("DELETE FROM Students WHERE Class LIKE N'Γ88%' OR AM IN (8801, 8802, 8803) OR AM LIKE '%8802'")
        ' Γ88_ΦΥΣ and Γ88_ΧΗΜ share Δευτέρα period 1, so a pupil in one clashes with the other;
        ' Γ88 is the plain class, and Γ88_ΣΤΗΡ on Τρίτη is the lesson used for the special class.
        For Each t In {({"Δευτέρα", "1", "Φυσική", "Γ88_ΦΥΣ"}), ({"Δευτέρα", "1", "Χημεία", "Γ88_ΧΗΜ"}), ({"Δευτέρα", "2", "Αγγλικά", "Γ88"}), ({"Τρίτη", "1", "Στήριξη", "Γ88_ΣΤΗΡ"})}
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, N'')", RegistrationHost.TeacherFullName, t(0), CInt(t(1)), t(2), t(3))
        Next
        ' 8801 is already in Γ88_ΦΥΣ, 8803 holds the clashing Γ88_ΧΗΜ and 8802 has no choice; only
        ' 8802 has a Guardian, so the copy check can see it carried over.
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (8801, N'Αλεξάνδρου', N'Ραφαήλ', N'', N'Γ88', N''), (8802, N'Βαρνάβα', N'Ιωάννα', N'Γονέας', N'Γ88', N''), (8803, N'Γεωργίου', N'Σάββας', N'', N'Γ88', N'')")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ88_ΦΥΣ' FROM Students WHERE AM=8801")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ88_ΧΗΜ' FROM Students WHERE AM=8803")
        RegistrationHost.Reload()

        Dim f As New frmEditStudentsSynd
        f.Show()
        Application.DoEvents()
        Assert.DoesNotContain(f.dgvSynd.Rows.Cast(Of DataGridViewRow), Function(r) CStr(r.Cells("Συνδιδασκαλία").Value) = "Γ88")
        Pick(f.dgvSynd, "Συνδιδασκαλία", "Γ88_ΦΥΣ")
        Assert.Equal({8801}, AMs(f.dgvSyndStudents))
        Pick(f.dgvTmSynd, "Τμήμα", "Γ88")
        ' Only 8802 and 8803 are candidates from class Γ88, since 8801 is already a member.
        Assert.Equal({8802, 8803}, AMs(f.dgvStudents))
        Dim red = f.dgvStudents.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("AM").Value) = 8803)
        ' 8803 stays listed, but its second cell is red, flagging the clash before any add is
        ' tried.
        Assert.Equal(Drawing.Color.Red, red.Cells(1).Style.BackColor)

        ' Added; the clashing pupil is refused with the clash.
        Pick(f.dgvStudents, "AM", 8802)
        f.cmdAdd1.PerformClick()
        Assert.Equal({8801, 8802}, AMs(f.dgvSyndStudents))
        Pick(f.dgvStudents, "AM", 8803)
        f.cmdAdd1.PerformClick()
        Application.DoEvents()
        ' The refusal names the clashing lesson as day, period and group, here Δευτέρα 1 Γ88_ΧΗΜ,
        ' and the members stay unchanged.
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Σύγκρουση στο Πρόγραμμα") AndAlso m.Contains("Δευτέρα 1 Γ88_ΧΗΜ"))
        Assert.Equal({8801, 8802}, AMs(f.dgvSyndStudents))
        ' Removed.
        Pick(f.dgvSyndStudents, "AM", 8801)
        f.cmdRemove1.PerformClick()
        Assert.Equal({8802}, AMs(f.dgvSyndStudents))
        ' The removal is not yet saved: StudentChoices still holds 8801's choice until the save.
        Assert.Equal({"Γ88_ΦΥΣ"}, Choices(8801))

        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdSave.PerformClick()
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.Contains("Οι αλλαγές στις συνδιδασκαλίες των μαθητών αποθηκεύτηκαν με επιτυχία"))
        ' After the save 8801 has lost Γ88_ΦΥΣ, 8802 has gained it, and the refused 8803 keeps
        ' only its own Γ88_ΧΗΜ.
        Assert.Empty(Choices(8801))
        Assert.Equal({"Γ88_ΦΥΣ"}, Choices(8802))
        Assert.Equal({"Γ88_ΧΗΜ"}, Choices(8803))

        ' A special class (code 1, Στήριξη): the pupil gets a copy with AM 1 0 8802 in the class.
        TestHost.Messages.Clear()
        Pick(f.dgvSynd, "Συνδιδασκαλία", "Γ88_ΣΤΗΡ")
        ' Special-class mode with code 1; the add is expected to record that code as stCode on the
        ' pending row.
        f.rbSpecialClasses.Checked = True
        f.cbSpecialClasses.SelectedValue = 1
        Pick(f.dgvTmSynd, "Τμήμα", "Γ88")
        Pick(f.dgvStudents, "AM", 8802)
        f.cmdAdd1.PerformClick()
        Assert.Equal(1, CInt(TestHost.Sql("SELECT stCode FROM tblAddStudentsToSynd WHERE Choice=N'Γ88_ΣΤΗΡ'").Rows(0)(0)))
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdSave.PerformClick()
        Application.DoEvents()
        Dim copy = TestHost.Sql("SELECT AM, LastName, FirstName, Guardian, Class FROM Students WHERE Class=N'Γ88_ΣΤΗΡ'").Rows.Cast(Of DataRow).Single()
        Assert.Equal(108802, CInt(copy("AM")))
        Assert.Equal("Βαρνάβα", copy("LastName"))
        Assert.Equal("Γονέας", copy("Guardian"))
        ' Saving again adds no second copy.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdSave.PerformClick()
        Application.DoEvents()
        Assert.Equal(1, TestHost.Sql("SELECT COUNT(*) FROM Students WHERE Class=N'Γ88_ΣΤΗΡ'").Rows(0)(0))
        f.Close()
        f.Dispose()
        ' The pending rows and the saved copy are removed so a rerun starts without them.
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")
        TestHost.Sql("DELETE FROM Students WHERE AM=108802")
    End Sub
    ''' <summary>
    ''' Add all puts every pupil of the class who has no clash into the group (the clashing one is
    ''' left out), Remove all takes them out again; Clear drops the pending changes of the group
    ''' and Clear all those of every group. The error lists show a pupil with two lessons at once
    ''' (with both lessons) and the pupils short of the weekly hours (with the periods missing).
    ''' </summary>
    <Fact>
    Public Sub CoTeachingGroups_AddAllRemoveAllClearAndErrorLists()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd LIKE N'Γ87%' OR TmSynd LIKE N'Β87%'")
        TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM IN (8701, 8702, 8703, 8704))")
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8701, 8702, 8703, 8704)")
        ' Γ87_ΦΥΣ and Γ87_ΧΗΜ share Δευτέρα 1, and Β87_Α and Β87_Β share Τρίτη 3; 8704 is given
        ' both Β87 groups below, so it has two lessons at once.
        For Each t In {({"Δευτέρα", "1", "Φυσική", "Γ87_ΦΥΣ"}), ({"Δευτέρα", "1", "Χημεία", "Γ87_ΧΗΜ"}), ({"Δευτέρα", "2", "Αγγλικά", "Γ87"}),
                       ({"Τρίτη", "3", "Ιστορία", "Β87_Α"}), ({"Τρίτη", "3", "Γεωγραφία", "Β87_Β"})}
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, N'')", RegistrationHost.TeacherFullName, t(0), CInt(t(1)), t(2), t(3))
        Next
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (8701, N'Ανδρέου', N'Ηλίας', N'', N'Γ87', N''), (8702, N'Βασιλείου', N'Ρένα', N'', N'Γ87', N''), (8703, N'Γρηγορίου', N'Νίκος', N'', N'Γ87', N''), (8704, N'Δαυίδ', N'Άννα', N'', N'Β87', N'')")
        ' 8701 takes Γ87_ΧΗΜ, which is what makes Add all leave it out of Γ87_ΦΥΣ.
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ87_ΧΗΜ' FROM Students WHERE AM=8701")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Β87_Α' FROM Students WHERE AM=8704")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Β87_Β' FROM Students WHERE AM=8704")
        RegistrationHost.Reload()
        Dim pending = Function() CInt(TestHost.Sql("SELECT COUNT(*) FROM tblAddStudentsToSynd WHERE Choice=N'Γ87_ΦΥΣ'").Rows(0)(0))

        Dim f As New frmEditStudentsSynd
        f.Show()
        Application.DoEvents()
        Pick(f.dgvSynd, "Συνδιδασκαλία", "Γ87_ΦΥΣ")
        Pick(f.dgvTmSynd, "Τμήμα", "Γ87")
        Assert.Equal({8701, 8702, 8703}, AMs(f.dgvStudents))
        f.cmdAddAll.PerformClick()
        ' Add all moves 8702 and 8703 into the group and leaves two pending rows, while the
        ' clashing 8701 stays among the candidates.
        Assert.Equal({8702, 8703}, AMs(f.dgvSyndStudents))
        Assert.Equal({8701}, AMs(f.dgvStudents))
        Assert.Equal(2, pending())
        f.cmdRemoveAll.PerformClick()
        Assert.Empty(AMs(f.dgvSyndStudents))
        ' After Remove all, two pending rows for the group carry AddSynd=0.
        Assert.Equal(2, CInt(TestHost.Sql("SELECT COUNT(*) FROM tblAddStudentsToSynd WHERE Choice=N'Γ87_ΦΥΣ' AND AddSynd=0").Rows(0)(0)))

        ' Clear: this group's pending changes go.
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdClear.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, pending())
        Assert.Equal({8701, 8702, 8703}, AMs(f.dgvStudents))

        ' Clear all: every group's pending changes go, and their numbering starts again.
        f.cmdAddAll.PerformClick()
        Assert.Equal(2, pending())
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdClearAll.PerformClick()
        Application.DoEvents()
        Assert.Equal(0, CInt(TestHost.Sql("SELECT COUNT(*) FROM tblAddStudentsToSynd").Rows(0)(0)))
        Assert.Empty(AMs(f.dgvSyndStudents))
        ' The restart is checked by inserting one row by hand and reading the MAX of the ID, which
        ' must be 1; the row is deleted again before the next step.
        TestHost.Sql("INSERT INTO tblAddStudentsToSynd (StudentID, Choice, AddSynd, stCode) VALUES (0, N'Γ87_ΦΥΣ', 1, 0)")
        Assert.Equal(1, CInt(TestHost.Sql("SELECT MAX(AddStudentsToSyndID) FROM tblAddStudentsToSynd").Rows(0)(0)))
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")

        ' The error lists, filled when special classes are chosen.
        TestHost.Messages.Clear()
        ' Choosing special classes fills both error lists and reports the problem pupils in one
        ' message starting with Σφάλμα, giving class, AM and names.
        f.rbSpecialClasses.Checked = True
        Application.DoEvents()
        Assert.Contains(TestHost.Messages, Function(m) m.StartsWith("Σφάλμα") AndAlso m.Contains("Γ87 8702 Βασιλείου Ρένα") AndAlso m.Contains("Β87 8704 Δαυίδ Άννα"))
        ' Each list shows the details of its current row, the first.
        Assert.Equal(8704, CInt(f.dgvMoreHours.CurrentRow.Cells("ΑΜ").Value))
        Assert.Equal("Τρίτη", f.dgvMoreHours.CurrentRow.Cells("Μέρα").Value)
        Assert.Equal({"Β87_Α", "Β87_Β"}, f.dgvMoreHours_Details.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells("Τμ/Συνδ").Value)).OrderBy(Function(s) s).ToArray())
        ' The short-hours list is compared in grid order, 8704 first and then the Γ87 pupils by
        ' AM; rows with an AM of 8800 or more are left out of the comparison.
        Assert.Equal({8704, 8701, 8702, 8703}, f.dgvLessHours.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).Where(Function(a) a < 8800).ToArray())
        Assert.Equal(8704, CInt(f.dgvLessHours.CurrentRow.Cells("ΑΜ").Value))
        ' 8704's missing periods include the Δευτέρα slots 1 and 2, where it has no lesson, but
        ' not Τρίτη 3, which its groups already cover.
        Dim missing = f.dgvLessHours_Details.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Cells("Μέρα").Value & " " & r.Cells("Περίοδος").Value).ToList()
        Assert.Contains("Δευτέρα 1", missing)
        Assert.Contains("Δευτέρα 2", missing)
        Assert.DoesNotContain("Τρίτη 3", missing)
        f.Close()
        f.Dispose()
    End Sub
    ''' <summary>
    ''' With "co-teaching groups" chosen instead of "classes", the right-hand list offers the
    ''' groups, and a group picked there lists its pupils who are not yet in the group being
    ''' edited; one added from it is saved into StudentChoices.
    ''' </summary>
    <Fact>
    Public Sub CoTeachingGroups_PupilsTakenFromAnotherGroup()
        RegistrationHost.Seed()
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")
        TestHost.Sql("DELETE FROM TimeTable WHERE TmSynd LIKE N'Γ89%'")
        TestHost.Sql("DELETE FROM StudentChoices WHERE StudentID IN (SELECT StudentID FROM Students WHERE AM IN (8901, 8902, 8903))")
        TestHost.Sql("DELETE FROM Students WHERE AM IN (8901, 8902, 8903)")
        ' The two groups meet at different times, so no clash can block the add.
        For Each t In {({"Δευτέρα", "3", "Βιολογία", "Γ89_ΒΙΟ"}), ({"Τρίτη", "3", "Γεωγραφία", "Γ89_ΓΕΩ"})}
            TestHost.Sql("INSERT INTO TimeTable (TeacherName, [Day], Period, Subject, TmSynd, Room) VALUES (@p0, @p1, @p2, @p3, @p4, N'')", RegistrationHost.TeacherFullName, t(0), CInt(t(1)), t(2), t(3))
        Next
        ' 8901 is in both groups, 8902 of class Β89 only in Γ89_ΓΕΩ, and 8903 in neither.
        TestHost.Sql("INSERT INTO Students (AM, LastName, FirstName, Guardian, Class, OMP) VALUES (8901, N'Δαυίδ', N'Ανδρέας', N'', N'Γ89', N''), (8902, N'Ελευθερίου', N'Μαρία', N'', N'Β89', N''), (8903, N'Ζαχαρίου', N'Πέτρος', N'', N'Γ89', N'')")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ89_ΒΙΟ' FROM Students WHERE AM=8901")
        TestHost.Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'Γ89_ΓΕΩ' FROM Students WHERE AM IN (8901, 8902)")
        RegistrationHost.Reload()

        Dim f As New frmEditStudentsSynd
        f.Show()
        Application.DoEvents()
        Pick(f.dgvSynd, "Συνδιδασκαλία", "Γ89_ΒΙΟ")
        ' In group mode dgvTmSynd is expected to list groups, under a Συνδιδασκαλία column instead
        ' of classes.
        f.rbSyndidaskalia.Checked = True
        Application.DoEvents()
        Assert.True(f.dgvTmSynd.Columns.Contains("Συνδιδασκαλία"))
        Pick(f.dgvTmSynd, "Συνδιδασκαλία", "Γ89_ΓΕΩ")
        ' Γ89_ΓΕΩ offers only 8902: 8901 is already in Γ89_ΒΙΟ, and 8903 never chose Γ89_ΓΕΩ.
        Assert.Equal({8902}, AMs(f.dgvStudents))
        Pick(f.dgvStudents, "AM", 8902)
        f.cmdAdd1.PerformClick()
        Assert.Equal({8901, 8902}, AMs(f.dgvSyndStudents))
        TestHost.Answers.Enqueue(DialogResult.Yes)
        f.cmdSave.PerformClick()
        Application.DoEvents()
        ' The save adds Γ89_ΒΙΟ to 8902 and keeps its Γ89_ΓΕΩ, so taking a pupil from another
        ' group does not drop it from that group.
        Assert.Equal({"Γ89_ΒΙΟ", "Γ89_ΓΕΩ"}, Choices(8902))
        f.Close()
        f.Dispose()
        TestHost.Sql("DELETE FROM tblAddStudentsToSynd")
    End Sub
End Class
