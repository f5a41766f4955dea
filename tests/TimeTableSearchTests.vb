' Tests the timetable searches by seeding a small school with direct SQL. SeedClass makes a class
' with two students: one also in a group taught on Tuesday, and a class teacher on Monday. The
' tests then open each search window, from the menu or by constructing it, and drive its combos,
' radio buttons and day list. They read the result grids by column header. Pick selects combo
' items, and DoEvents after each change lets the handlers refill the grid before it is read.
' Prints are told apart by a unique school name, exports by a timestamp taken beforehand, and
' shared rows are restored in Finally blocks.
Imports Xunit
Imports Melvirel.Tests.SubstitutesFixture

''' <summary>The searches over the timetable: a class's or student's teachers, and the contacts of a student or of a teacher.</summary>
Public Class TimeTableSearchTests
    ''' <summary>
    ''' Asserts the text is listed first, so a missing item fails here rather than through
    ''' SelectedIndex -1, which would clear the selection. DoEvents then lets the selection handlers
    ''' run.
    ''' </summary>
    Private Shared Sub Pick(cmb As ComboBox, text As String)
        Dim i = cmb.FindStringExact(text)
        Assert.NotEqual(-1, i)
        cmb.SelectedIndex = i
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A class: ΤΠ1 with two students, one of them in the group ΤΠ1-ΓΕΡ; its teacher and the
    ''' group's teacher on Monday.
    ''' </summary>
    Private Shared Sub SeedClass(cls As String, group As String, classTeacher As String, groupTeacher As String, am1 As Integer, am2 As Integer)
        ' The class teacher has the first Monday period with cls in room "Ρ-" & cls; for ΤΠ1 that
        ' room is Ρ-ΤΠ1.
        AddTeacher(classTeacher, "Δευτέρα", {cls & "/Ρ-" & cls, "", "", "", "", "", ""})
        ' The group teacher has the second Tuesday period with the group in room "Ρ-" & group, so
        ' day filters can tell the two lessons apart.
        AddTeacher(groupTeacher, "Τρίτη", {"", group & "/Ρ-" & group, "", "", "", "", ""})
        ' @p0 and @p1 are the two AMs and @p2 the class they are both placed in.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Πρώτη', N'Πηνελόπη', @p2), (@p1, N'Δεύτερος', N'Δημοσθένης', @p2)", am1, am2, cls)
        ' Only the first student joins the group; the second gets another choice below, so it
        ' shares only the Monday class lesson.
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, @p1 FROM Students WHERE AM=@p0", am1, group)
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΑΛΛΟ' FROM Students WHERE AM=@p0", am2)
        FillCaches()
    End Sub

    ''' <summary>Search > Student's teachers: the teachers and subjects of a class, and of one student; exported to Excel.</summary>
    <Fact>
    Public Sub TeachersOfAClassOrStudent_AndExport()
        LogInAdmin()
        ' Set to 4, the number of digits of the AMs seeded in this test.
        Global.Melvirel.MyModule.AM_Length = 4
        Dim classTeacher = "Ροδίτης Ραφαήλ", groupTeacher = "Σπυροπούλου Σοφία"
        SeedClass("ΤΠ1", "ΤΠ1-ΓΕΡ", classTeacher, groupTeacher, 9911, 9912)
        ' Taken before the export, so ShownWorkbook ignores earlier workbooks.
        Dim since = DateTime.Now
        Assert.True(OpenFromMain(Of Global.Melvirel.frmSearchTeacher)(Sub(m) m.msMainMenu_Search_StudentTeacher.PerformClick(),
            Sub(f)
                Pick(f.cmbClass, "ΤΠ1")
                Dim teachers = ColumnValues(f.dgvResults, "Ονοματεπώνυμο Καθηγητή")
                Assert.Contains(classTeacher, teachers)
                Assert.Contains(groupTeacher, teachers)
                ' The label counts distinct teacher names, so a teacher listed on several rows
                ' counts once.
                Assert.Equal(CStr(teachers.Distinct().Count()), f.lblTeacherCount.Text)

                ' The student without the group has the class teacher only.
                Pick(f.cmbStudent, "9912 Δεύτερος Δημοσθένης ΤΠ1")
                Assert.Equal({classTeacher}, ColumnValues(f.dgvResults, "Ονοματεπώνυμο Καθηγητή").ToArray())
                Pick(f.cmbStudent, "9911 Πρώτη Πηνελόπη ΤΠ1")
                ' Student 9911 is also in the group, so it has two rows: the class lesson and the
                ' group lesson.
                Assert.Equal(2, f.dgvResults.Rows.Count)
                f.cmdExportToExcel.PerformClick()
            End Sub))
        ' Looks for a workbook made since the export that holds the group teacher's name; Using
        ' disposes it afterwards.
        Using wb = RegistrationHost.ShownWorkbook(since, groupTeacher)
            Assert.NotNull(wb)
            ' Flattens every used cell of every sheet to text, so the check does not depend on
            ' where the export puts the name.
            Dim cells = wb.Worksheets.SelectMany(Function(ws) ws.CellsUsed()).Select(Function(c) c.GetString()).ToList()
            Assert.Contains(classTeacher, cells)
        End Using
    End Sub

    ''' <summary>
    ''' Search > Student contacts: the students sharing a lesson with a student on the ticked days,
    ''' with the guardian's mobile; unticking a day drops those met only that day; the rooms and
    ''' teachers of the student; the SMS preview opens frmSMS with those students ticked.
    ''' </summary>
    <Fact>
    Public Sub StudentContacts_ByDays_RoomsAndSmsPreview()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        Dim classTeacher = "Ταμπάκης Τίμος", groupTeacher = "Υψηλάντη Υβόννη"
        SeedClass("ΤΡ1", "ΤΡ1-ΙΣΠ", classTeacher, groupTeacher, 9921, 9922)
        ' A student of another class who meets 9921 only in the group, on Tuesday.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9923, N'Τρίτος', N'Τάσος', N'ΤΡ2')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΡ1-ΙΣΠ' FROM Students WHERE AM=9923")
        ' DefaultTel chooses which of the three numbers is shown. Here 2 picks the second,
        ' F_MobPhone 99000002, as asserted below; in the teacher test 3 picks the third,
        ' M_MobPhone.
        Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, StMobNo, F_MobPhone, M_MobPhone, DefaultTel) VALUES (9922, N'Δεύτερος', N'Δημοσθένης', N'99000001', N'99000002', N'99000003', 2)")
        ' Deleting first keeps the insert below from duplicating rows left behind by an earlier
        ' run.
        Sql("DELETE FROM tblSMSGroups WHERE ItemText=N'9922 Δεύτερος Δημοσθένης' OR ItemText=N'ΤΡ1-SMS'")
        ' The item numbers nest: "7.1." sits under "7.", so in frmSMS the student's node is the
        ' first child of the ΤΡ1-SMS node.
        Sql("INSERT INTO tblSMSGroups (ItemNumber, ItemText, Arguments) VALUES (N'7.', N'ΤΡ1-SMS', N''), (N'7.1.', N'9922 Δεύτερος Δημοσθένης', N'')")
        Try
            Assert.True(OpenFromMain(Of Global.Melvirel.frmSearchStudentContacts)(Sub(m) m.msMainMenu_Search_StudentContacts.PerformClick(),
                Sub(f)
                    Assert.True(f.cmdSMSPreview.Visible)
                    Pick(f.cmbClass, "ΤΡ1")
                    f.rbStudents.Checked = True
                    ' The student combo holds DataRowView items whose "text" field starts with the
                    ' AM, so the exact entry is found by prefix.
                    Pick(f.cmbStudent, f.cmbStudent.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("text"))).First(Function(t) t.StartsWith("9921 ")))
                    Dim ams = f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).ToList()
                    ' The student's contacts include the student, the classmate from the Monday
                    ' class and 9923 from the Tuesday group.
                    Assert.Equal({9921, 9922, 9923}, ams.OrderBy(Function(a) a).ToArray())
                    Dim second = f.dgvResults.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = 9922)
                    Assert.Equal("99000002", CStr(second.Cells("Κινητό Κηδεμόνα").Value))
                    Assert.Equal("3", f.lblSubjectCount.Text)

                    ' With Tuesday unticked only Monday's class lesson counts, so 9923, met only
                    ' in the group, drops out.
                    f.chklbDays.SetItemChecked(f.chklbDays.Items.IndexOf("Τρίτη"), False)
                    Application.DoEvents()
                    ams = f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).ToList()
                    Assert.Equal({9921, 9922}, ams.OrderBy(Function(a) a).ToArray())

                    ' Registered before cmdSMSPreview is clicked, because that click shows frmSMS.
                    WhenShown(Function(x) TypeOf x Is Global.Melvirel.frmSMS,
                        Sub(x)
                            Try
                                ' The first child of ΤΡ1-SMS is 9922's node; it must be ticked
                                ' because 9922 is among the results.
                                Dim node = DirectCast(x, Global.Melvirel.frmSMS).tvContacts.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "ΤΡ1-SMS").Nodes(0)
                                Assert.True(node.Checked)
                            Finally
                                x.Close()
                            End Try
                        End Sub)
                    f.cmdSMSPreview.PerformClick()

                    ' Tuesday is still unticked here, so the rooms show only Monday's class
                    ' lesson.
                    f.rbRooms.Checked = True
                    Application.DoEvents()
                    Dim rooms = f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Διδάσκων").Value) & " " & CStr(r.Cells("Αίθουσα").Value)).ToList()
                    Assert.Equal({classTeacher & " Ρ-ΤΡ1"}, rooms.ToArray())
                    ' Ticking Tuesday again brings back the group lesson and its room.
                    f.chklbDays.SetItemChecked(f.chklbDays.Items.IndexOf("Τρίτη"), True)
                    Application.DoEvents()
                    rooms = f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Διδάσκων").Value) & " " & CStr(r.Cells("Αίθουσα").Value)).ToList()
                    Assert.Contains(groupTeacher & " Ρ-ΤΡ1-ΙΣΠ", rooms)
                End Sub))
        Finally
            ' Removes the SMS entries even if an assertion failed, since the table is shared by
            ' other tests.
            Sql("DELETE FROM tblSMSGroups WHERE ItemText=N'9922 Δεύτερος Δημοσθένης' OR ItemText=N'ΤΡ1-SMS'")
        End Try
    End Sub

    ''' <summary>Search > Teacher contacts: a teacher's students (class and group) on the ticked days, and the teacher's rooms.</summary>
    <Fact>
    Public Sub TeacherContacts_StudentsByDays_AndRooms()
        LogInAdmin()
        Global.Melvirel.MyModule.AM_Length = 4
        Dim classTeacher = "Φωκάς Φώτης", groupTeacher = "Χαλκιά Χρυσάνθη"
        SeedClass("ΤΣ1", "ΤΣ1-ΓΑΛ", classTeacher, groupTeacher, 9931, 9932)
        Sql("INSERT INTO tblRegistration_Students (AM, LastName, FirstName, StMobNo, F_MobPhone, M_MobPhone, DefaultTel) VALUES (9931, N'Πρώτη', N'Πηνελόπη', N'99000011', N'99000012', N'99000013', 3)")
        Assert.True(OpenFromMain(Of Global.Melvirel.frmSearchTeacherContacts)(Sub(m) m.msMainMenu_Search_TeacherContacts.PerformClick(),
            Sub(f)
                ' The radio button is set before the teacher is picked, so the pick loads the
                ' students view.
                f.rbStudents.Checked = True
                Pick(f.cmbTeachers, classTeacher)
                Dim ams = f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).OrderBy(Function(a) a).ToArray()
                Assert.Equal({9931, 9932}, ams)
                Dim first = f.dgvResults.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("ΑΜ").Value) = 9931)
                Assert.Equal("99000013", CStr(first.Cells("Κινητό").Value))

                ' The group teacher teaches only 9931, on Tuesday.
                Pick(f.cmbTeachers, groupTeacher)
                ' The group teacher teaches only the grouped student, and only on Tuesday, so
                ' unticking Tuesday empties the grid.
                Assert.Equal({9931}, f.dgvResults.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("ΑΜ").Value)).ToArray())
                f.chklbDays.SetItemChecked(f.chklbDays.Items.IndexOf("Τρίτη"), False)
                Application.DoEvents()
                Assert.Equal(0, f.dgvResults.Rows.Count)

                ' Rooms mode is set before the pick, so picking the class teacher reloads the grid
                ' as rooms; the teacher's only room is Monday's.
                f.rbRooms.Checked = True
                Pick(f.cmbTeachers, classTeacher)
                Assert.Equal({"Ρ-ΤΣ1"}, ColumnValues(f.dgvResults, "Αίθουσα").ToArray())
            End Sub))
    End Sub

    ''' <summary>
    ''' frmSelectTeacher links the user's PMP to a teacher name: typing a known PMP picks its teacher,
    ''' a picked name shows that teacher's week, and closing saves the PMP on the teacher (a teacher
    ''' picked with no PMP typed keeps its own).
    ''' </summary>
    <Fact>
    Public Sub SelectTeacher_LinksThePmpToTheChosenTeacher()
        LogInAdmin()
        Dim known = "Ψαλίδας Ψάρης", chosen = "Ωραιοπούλου Ωραιοζήλη"
        AddTeacher(known, "Πέμπτη", {"ΤΥ1/ΡΥ1", "", "", "", "", "", ""})
        AddTeacher(chosen, "Πέμπτη", {"", "ΤΥ2/ΡΥ2", "", "", "", "", ""})
        ' One teacher gets a known PMP and the other an empty one, so the test can see which PMP
        ' ends up where.
        Sql("UPDATE Teachers SET PMP=N'SELT-K' WHERE FullName=@p0", known)
        Sql("UPDATE Teachers SET PMP=N'' WHERE FullName=@p0", chosen)
        FillCaches()
        ' Built directly rather than from a menu, so LoadcmbSelectTeacher must fill the combo
        ' before Show.
        Dim f As New Global.Melvirel.frmSelectTeacher
        Try
            f.LoadcmbSelectTeacher()
            f.Show()
            Application.DoEvents()
            ' Typing a PMP that a teacher holds selects that teacher in the combo.
            f.txtUserPMP.Text = "SELT-K"
            Assert.Equal(known, f.cmbSelectTeacher.Text)

            f.txtUserPMP.Text = "SELT-NEW"
            f.cmbSelectTeacher.SelectedIndex = f.cmbSelectTeacher.FindStringExact(chosen)
            Application.DoEvents()
            ' Rows(1) is the second period; the chosen teacher teaches ΤΥ2 then on Thursday.
            Assert.Equal("ΤΥ2", f.DataGridView1.Rows(1).Cells("Πέμπτη").Value)
            f.cmdSave.PerformClick()
            ' The typed PMP is saved on the picked teacher. The known teacher keeps its own, and
            ' the cached Teachers_ table matches the database.
            Assert.Equal("SELT-NEW", Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", chosen).Rows(0)(0))
            Assert.Equal("SELT-K", Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", known).Rows(0)(0))
            Assert.Equal("SELT-NEW", Global.Melvirel.mdCopyTablesToPublicVar.Teachers_.Select("FullName='" & chosen & "'")(0)("PMP"))

            ' A teacher picked with no number typed keeps its own.
            Dim f2 As New Global.Melvirel.frmSelectTeacher
            f2.LoadcmbSelectTeacher()
            f2.Show()
            ' No PMP is typed this time, so saving leaves the known teacher's PMP as it was.
            f2.cmbSelectTeacher.SelectedIndex = f2.cmbSelectTeacher.FindStringExact(known)
            Application.DoEvents()
            f2.cmdSave.PerformClick()
            Assert.Equal("SELT-K", Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", known).Rows(0)(0))
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' frmSelectTeacher, with the user linked to a teacher: a typed PMP of another listed teacher,
    ''' given to the teacher then picked, moves to that teacher alone, and the week shown is the
    ''' picked teacher's.
    ''' </summary>
    <Fact>
    Public Sub SelectTeacher_MovesATypedPmpToThePickedTeacher()
        LogInAdmin()
        Dim mine = "Ξανθοπούλου Ξένια", known = "Ονουφρίου Όθων", chosen = "Υψηλάντη Υβόννη"
        AddTeacher(mine, "Πέμπτη", {"ΤΣ1/ΡΣ1", "", "", "", "", "", ""})
        AddTeacher(known, "Πέμπτη", {"", "", "", "", "", "", ""})
        AddTeacher(chosen, "Πέμπτη", {"", "ΤΣ2/ΡΣ2", "", "", "", "", ""})
        ' The teacher "mine" holds PMP SUB0; the Finally below clears any teacher holding it
        ' afterwards.
        Sql("UPDATE Teachers SET PMP=N'SUB0' WHERE FullName=@p0", mine)
        Sql("UPDATE Teachers SET PMP=N'SELT-O' WHERE FullName=@p0", known)
        FillCaches()
        Dim f As New Global.Melvirel.frmSelectTeacher
        Try
            f.LoadcmbSelectTeacher()
            f.Show()
            ' Typing SELT-O first selects the teacher who holds it; picking another teacher then
            ' moves the PMP on save.
            f.txtUserPMP.Text = "SELT-O"
            Assert.Equal(known, f.cmbSelectTeacher.Text)
            f.cmbSelectTeacher.SelectedIndex = f.cmbSelectTeacher.FindStringExact(chosen)
            Application.DoEvents()
            Assert.Equal("ΤΣ2", f.DataGridView1.Rows(1).Cells("Πέμπτη").Value)
            f.cmdSave.PerformClick()
            Assert.Equal("SELT-O", Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", chosen).Rows(0)(0))
            ' After the move SELT-O sits on the picked teacher alone: it is cleared from its
            ' previous holder in both the database and the cache.
            Assert.Equal("", Sql("SELECT PMP FROM Teachers WHERE FullName=@p0", known).Rows(0)(0))
            Assert.Equal("", Global.Melvirel.mdCopyTablesToPublicVar.Teachers_.Select("FullName='" & known & "'")(0)("PMP"))
        Finally
            f.Dispose()
            Sql("UPDATE Teachers SET PMP=N'' WHERE PMP=N'SUB0'")
        End Try
    End Sub

    ''' <summary>
    ''' frmSelectStudent: the students of a class are ticked into the list; a class with no approved
    ''' ΒΔ teacher (duty 3) is refused.
    ''' </summary>
    <Fact>
    Public Sub SelectStudent_TicksStudentsOfAClassWithItsDutyTeacher()
        LogInAdmin()
        Dim t = "Αλεξανδρής Άλκης"
        AddTeacher(t, "Παρασκευή", {"ΤΦ1/ΡΦ1", "ΤΦ2/ΡΦ2", "", "", "", "", ""})
        ' Two students are in ΤΦ1 and one in ΤΦ2; only ΤΦ1 is given an approved duty 3 below.
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9951, N'Βασιλάκη', N'Βέρα', N'ΤΦ1'), (9952, N'Γρηγορίου', N'Γιάννης', N'ΤΦ1'), (9953, N'Δρόσου', N'Δάφνη', N'ΤΦ2')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΦ-ΟΜΑΔΑ' FROM Students WHERE AM IN (9951, 9952, 9953)")
        Sql("INSERT INTO tblExtraDuties (dtTeacherName, dtType, dtClass, dtApproved) VALUES (@p0, 3, N'ΤΦ1', 1)", t)
        FillCaches()
        Dim f As New Global.Melvirel.frmSelectStudent
        Try
            f.Show()
            Application.DoEvents()
            ' Only my classes by default: the administrator teaches none of them.
            f.rbClasses.Checked = True
            Application.DoEvents()
            ' While the only-mine filter is on, ΤΦ1 is not listed at all.
            Assert.Equal(-1, GridRow(f.dgvClassesSynd, 0, "ΤΦ1"))
            f.chkOnlyMe.Checked = False
            Application.DoEvents()
            Dim row = GridRow(f.dgvClassesSynd, 0, "ΤΦ1")
            Assert.NotEqual(-1, row)
            f.dgvClassesSynd.CurrentCell = f.dgvClassesSynd.Item(0, row)
            Application.DoEvents()
            Dim items = f.chklbStudents.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList()
            ' Each item reads "AM class last first", and only ΤΦ1's students are listed.
            Assert.Equal({"9951 ΤΦ1 Βασιλάκη Βέρα", "9952 ΤΦ1 Γρηγορίου Γιάννης"}, items.ToArray())
            For Each i In {0, 1}
                ' Each item is selected before it is ticked, as a user's click on it would do.
                f.chklbStudents.SelectedIndex = i
                f.chklbStudents.SetItemChecked(i, True)
            Next
            ' Ticked students are joined with ", " into the text box, and the label counts them.
            Assert.Equal("9951 ΤΦ1 Βασιλάκη Βέρα, 9952 ΤΦ1 Γρηγορίου Γιάννης", f.txtOffenders.Text)
            Assert.Equal("2", f.lblCount.Text)
            f.chklbStudents.SelectedIndex = 0
            f.chklbStudents.SetItemChecked(0, False)
            Assert.Equal("9952 ΤΦ1 Γρηγορίου Γιάννης", f.txtOffenders.Text)

            row = GridRow(f.dgvClassesSynd, 0, "ΤΦ2")
            f.dgvClassesSynd.CurrentCell = f.dgvClassesSynd.Item(0, row)
            Application.DoEvents()
            f.chklbStudents.SelectedIndex = 0
            f.chklbStudents.SetItemChecked(0, True)
            ' ΤΦ2 has no approved duty 3, so the tick is refused: the item stays unticked, a
            ' message names the class, and the text still lists the ΤΦ1 student.
            Assert.False(f.chklbStudents.GetItemChecked(0))
            Assert.Contains(Messages, Function(m) m.StartsWith("Υπεύθυνος ΒΔ τμήματος: Δεν έχει οριστεί υπεύθυνος ΒΔ για το τμήμα ΤΦ2."))
            Assert.Equal("9952 ΤΦ1 Γρηγορίου Γιάννης", f.txtOffenders.Text)
            ' Closing with OK leaves DialogResult.OK on the form.
            f.cmdOK.PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' frmSelectStudent opened on a class of the user's timetable (as a short leave opens it) that is
    ''' no co-taught group shows that class and its students.
    ''' </summary>
    <Fact>
    Public Sub SelectStudent_OpensOnTheGivenClass()
        LogInAdmin()
        Dim t = "Θεοχάρους Θέμης"
        AddTeacher(t, "Τετάρτη", {"ΤΘ1/ΡΘ1", "", "", "", "", "", ""})
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (9981, N'Ιωάννου', N'Ίρις', N'ΤΘ1')")
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΘ-ΑΛΛΟ' FROM Students WHERE AM=9981")
        FillCaches()
        ' Makes the seeded teacher the user, so ΤΘ1 is a class of the user's timetable.
        Global.Melvirel.MyModule.TeacherName = t
        Dim f As New Global.Melvirel.frmSelectStudent("ΤΘ1")
        Try
            f.Show()
            Application.DoEvents()
            ' Opened with a class, the window starts in class mode with that class current and its
            ' students listed.
            Assert.True(f.rbClasses.Checked)
            Assert.Equal("ΤΘ1", f.dgvClassesSynd.CurrentRow.Cells(0).Value)
            Assert.Equal({"9981 ΤΘ1 Ιωάννου Ίρις"}, f.chklbStudents.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToArray())
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>Print > Photo catalogue: a class's students with their photos, printed to PDF.</summary>
    <Fact>
    Public Sub PhotoCatalogue_OfAClass_ToPdf()
        LogInAdmin()
        AddTeacher("Ζαφειρίου Ζωή", "Τετάρτη", {"ΤΧ1/ΡΧ1", "", "", "", "", "", ""})
        Dim photo As Byte()
        ' Builds a small solid PNG in memory to store as the student's photo.
        Using bmp As New Drawing.Bitmap(60, 80), ms As New IO.MemoryStream
            Using g = Drawing.Graphics.FromImage(bmp)
                g.Clear(Drawing.Color.SteelBlue)
            End Using
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Png)
            photo = ms.ToArray()
        End Using
        Sql("INSERT INTO Students (AM, LastName, FirstName, Class, Photo) VALUES (9961, N'Ευαγγέλου', N'Ερμής', N'ΤΧ1', @p0)", photo)
        Sql("INSERT INTO StudentChoices (StudentID, Choice) SELECT StudentID, N'ΤΧ1-ΟΜΑΔΑ' FROM Students WHERE AM=9961")
        FillCaches()
        ' A unique school name marks this print so WaitForPdf finds its PDF; the Finally restores
        ' the name and recopies the settings.
        Const School As String = "PRINTPHOTOS5"
        Sql("UPDATE Settings SET SchoolName=@p0", School)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Try
            Dim since = DateTime.Now
            Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintClassPhotoCatalog)(Sub(m) m.msMainMenu_Print_PhotoCatalog.PerformClick(),
                Sub(f)
                    f.rbClass.Checked = True
                    Pick(f.cbClass, "ΤΧ1")
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub))
            Assert.NotNull(RegistrationHost.WaitForPdf(since, School))
        Finally
            Sql("UPDATE Settings SET SchoolName=N'Σχολείο'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try
    End Sub

    ''' <summary>
    ''' The photo catalogue of a class of 28: three rows of nine cards fill the first page, and the
    ''' 28th student goes on a second.
    ''' </summary>
    <Fact>
    Public Sub PhotoCatalogue_OfALargeClass_RunsOnToASecondPage()
        LogInAdmin()
        ' 9731 to 9758 inclusive is 28 students, one more than the 27 cards the summary puts on
        ' the first page.
        For am = 9731 To 9758
            Sql("INSERT INTO Students (AM, LastName, FirstName, Class) VALUES (@p0, N'Πολυμελής', N'Πάρις', N'ΤΧ8')", am)
        Next
        FillCaches()
        Const School As String = "PRINTPHOTOS6"
        Sql("UPDATE Settings SET SchoolName=@p0", School)
        Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        Try
            Dim since = DateTime.Now
            Assert.True(OpenFromMain(Of Global.Melvirel.frmPrintClassPhotoCatalog)(Sub(m) m.msMainMenu_Print_PhotoCatalog.PerformClick(),
                Sub(f)
                    Pick(f.cbClass, "ΤΧ8")
                    OkThePrintDialog()
                    f.cmdPrint.PerformClick()
                End Sub))
            ' 28 cards at 27 per page need two pages.
            Assert.Equal(2, RegistrationHost.PdfPages(RegistrationHost.WaitForPdf(since, School)))
        Finally
            Sql("UPDATE Settings SET SchoolName=N'Σχολείο'")
            Global.Melvirel.mdCopyTablesToPublicVar.CopyTableSettings_()
        End Try
    End Sub
End Class
